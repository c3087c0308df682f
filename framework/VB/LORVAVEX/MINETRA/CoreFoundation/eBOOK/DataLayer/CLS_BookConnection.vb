Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

    ''' <summary>La base de libros del proyecto activo.</summary>
    Friend NotInheritable Class CLS_BookConnection

        Private Sub New()
        End Sub

        Friend Shared ReadOnly Property Current As String
            Get
                If LORVAVEX.PROCNASA.[GLOBAL].CONFIG Is Nothing Then Return String.Empty
                Return LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
            End Get
        End Property

    End Class

End Namespace
