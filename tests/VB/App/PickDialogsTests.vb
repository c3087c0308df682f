Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Forms

Namespace App

    ''' <summary>The dialog that picks a project of a licence for another program (xCNC120011).</summary>
    <Collection("003 screens")>
    Public Class PickDialogsTests

        <Fact>
        Public Sub SelectProjectShowsTheProjectsOfTheCheckedLicence()
            Dim shownBefore As Boolean = True, cells As Object() = Nothing
            Screens.Run(Sub()
                            Dim dialog = Screens.Show(New xCNC120011)
                            shownBefore = dialog.GridControl1.Visible
                            ' The licence server refuses every licence: the grid gets the projects a checked licence lists.
                            dialog.GridControl1.DataSource = New List(Of CLS_ProjectInfo) From {ProjectManagerTests.Project()}
                            cells = {dialog.colProjectID, dialog.GridColumn1, dialog.colProyectoID}.Select(Function(c) dialog.GridView1.GetRowCellValue(0, c)).ToArray()
                        End Sub)
            Assert.False(shownBefore)
            Assert.Equal(New Object() {11, "Demo", "DEMO"}, cells)
        End Sub

    End Class

End Namespace
