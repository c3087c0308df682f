Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Forms

Namespace App

    ''' <summary>The DbMinetra setup wizard (xCNC300010) that the start runs before the project manager.</summary>
    <Collection("003 screens")>
    Public Class DbMinetraSetupTests

        <Fact>
        Public Sub SetupStaysOnTheConnectionPageWhenTheDatabaseServerCannotBeReached()
            Dim pageAfter As Object = Nothing, wanted As Object = Nothing
            Screens.Run(Sub()
                            Dim wizard = Screens.Show(New xCNC300010 With {.LicenseInfo = ProjectManagerTests.Licence, .LicenseServiceProxy = New CLS_LicenseServiceProxy})
                            Screens.ClickNext(wizard.WizardControl1)
                            Screens.ClickNext(wizard.WizardControl1)
                            wizard.TextEditServidor.Text = "127.0.0.1"
                            wizard.TextEditDatabase.Text = "DbMinetra"
                            wizard.TextEditUsuario.Text = "sa"
                            wizard.TextEditPassword.Text = "clave"
                            Screens.ClickNext(wizard.WizardControl1)
                            Screens.PumpUntil(Function() Screens.SawText("Ocurrió ua Falla"), 150)
                            Screens.Pump()
                            pageAfter = wizard.WizardControl1.SelectedPage
                            wanted = wizard.WizardPage1
                        End Sub)
            Assert.True(Screens.SawText("Ingrese PassWord"), String.Join(" | ", Screens.Seen))
            Assert.True(Screens.SawText("Ocurrió ua Falla"), String.Join(" | ", Screens.Seen))
            Assert.Same(wanted, pageAfter)
        End Sub

    End Class

End Namespace
