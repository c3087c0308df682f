Namespace LORVAVEX.PROCNASA.BusinessLayer

    ''' <summary>The client side of the satellites' command channel.</summary>
    Public Class CLS_ServerZeroClient

        ''' <summary>The answer to a command: whether it worked, its message and its data (XML).</summary>
        Public Class Response
            Public Property OK As Boolean
            Public Property Description As String = String.Empty
            Public Property Data As String = String.Empty
        End Class

    End Class

End Namespace
