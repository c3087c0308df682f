Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

    ''' <summary>La base de libros del proyecto activo.</summary>
    Friend NotInheritable Class CLS_BookConnection

        Private Sub New()
        End Sub

        Friend Shared ReadOnly Property Current As String
            Get
                Return String.Empty
            End Get
        End Property

    End Class

End Namespace
