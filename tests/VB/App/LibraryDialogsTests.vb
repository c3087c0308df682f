Namespace App

    ''' <summary>The library dialogs that pick a project by licence: CC120010, CC130010 and xCNC120011.</summary>
    <Collection("003 screens")>
    Public Class LibraryDialogsTests

        <Fact>
        Public Sub ProjectByLicenceKeyFindsNoProjectForARefusedKey()
            Dim bound As Object = "unset"
            Dim indicator As DevExpress.XtraLayout.Utils.LayoutVisibility
            Screens.Run(Sub()
                            Dim dialog = Screens.Show(New LORVAVEX.MINETRA.WinForms.Chk_Net.CC120010)
                            dialog.slkUserName.Text = "1234-5678-9012-3456"
                            Screens.Pump()
                            bound = dialog.gridControlProject.DataSource
                            indicator = dialog.LayoutControlItem1.Visibility
                        End Sub)
            Assert.Null(bound)
            Assert.Equal(DevExpress.XtraLayout.Utils.LayoutVisibility.Never, indicator)
        End Sub

        <Fact>
        Public Sub LibraryImportReportsThatTheLicenceServiceGivesNoCategories()
            Screens.Run(Sub() Screens.Show(New LORVAVEX.MINETRA.WinForms.Chk_Net.CC130010 With {.LicenseInfo = ProjectManagerTests.Licence}))
            Assert.True(Screens.SawText("categorías de bibliotecas"), String.Join(" | ", Screens.Seen))
        End Sub

    End Class

End Namespace
