Imports LORVAVEX.PROCNASA.BusinessLayer

Namespace Framework

    ''' <summary>PROCNASA's CLS_Config99: the connections of the project in use.</summary>
    Public Class ProcnasaConfigTests

        <Fact>
        Public Sub ProjectWithoutUserConnectsWithTheWindowsAccount()
            ' As the DbMinetra migration sets it for a project saved on Windows authentication.
            Dim Config As New CLS_Config99 With {.Server = "srv", .Username = String.Empty, .DbSystem = "Book"}

            Assert.Equal("Data Source=srv;Initial Catalog=Book;Integrated Security=True", Config.SystemConnectionString)
        End Sub

    End Class

End Namespace
