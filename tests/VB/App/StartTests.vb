Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Forms

Namespace App

    ''' <summary>The program's start: the licence dialog, which the licence server's refusal keeps shut.</summary>
    <Collection("003 screens")>
    Public Class StartTests

        <Fact>
        Public Sub StartOpensTheLicenceDialogAndReportsTheServersRefusal()
            Dim shownError As String = Nothing
            Screens.Run(Sub()
                            Screens.OnOpen(Of xCNC140010)(Sub(dialog)
                                                              dialog.ValidateLicenseXtraUserControl1.TextEdit1.Text = "ABCDEFGHI-JKLMNOPQR"
                                                              shownError = dialog.ValidateLicenseXtraUserControl1.ErrorMessage
                                                              dialog.btnAceptar.PerformClick()
                                                          End Sub)
                            Call New LORVAVEX.MINETRA.WinForms.Chk_Net.My.MyApplication().Run(New String() {})
                        End Sub)
            Assert.Contains("xCNC140010", Screens.Seen)
            Assert.Equal("Clave de la licencia inválida.", shownError)
            Assert.True(Screens.SawText("No pudo realizarse la activación"), String.Join(" | ", Screens.Seen))
            Assert.DoesNotContain("xCNC180010", Screens.Seen)
        End Sub

    End Class

End Namespace
