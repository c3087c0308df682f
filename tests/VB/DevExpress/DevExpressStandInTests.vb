Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraWizard

Namespace DevExpressStandIn

    ''' <summary>
    ''' The DevExpress stand-in (stubs/DevExpress) drives the program's screens: a grid shows its rows and reports the
    ''' focused one, a wizard moves only past a valid page, a ribbon item raises ItemClick. Run under Xvfb.
    ''' </summary>
    Public Class DevExpressStandInTests

        Private Shared Iterator Function AllControls(parent As Control) As IEnumerable(Of Control)
            For Each c As Control In parent.Controls
                Yield c
                For Each d In AllControls(c)
                    Yield d
                Next
            Next
        End Function

        <Fact>
        Public Sub Grid_ShowsTheRowsInSortOrder_AndReportsTheFocusedRow()
            Dim table As New DataTable
            table.Columns.Add("Code", GetType(String))
            table.Columns.Add("Name", GetType(String))
            table.Rows.Add("C", "Third")
            table.Rows.Add("A", "First")
            table.Rows.Add("B", "Second")
            Dim grid As New GridControl With {.Dock = DockStyle.Fill}
            Dim view As New GridView
            Dim code As New GridColumn With {.FieldName = "Code", .Caption = "Código", .Visible = True, .VisibleIndex = 0}
            Dim name As New GridColumn With {.FieldName = "Name", .Visible = True, .VisibleIndex = 1}
            view.Columns.AddRange(New GridColumn() {code, name})
            view.SortInfo.Add(New GridColumnSortInfo(code, DevExpress.Data.ColumnSortOrder.Ascending))
            grid.MainView = view
            Using form As New Form
                form.Controls.Add(grid)
                grid.DataSource = table
                form.Show()
                Application.DoEvents()

                Dim shown = AllControls(grid).OfType(Of DataGridView).Single()
                Assert.Equal(3, shown.RowCount)
                Assert.Equal("First", shown.Rows(0).Cells(1).FormattedValue)
                Assert.Equal("Código", shown.Columns(0).HeaderText)

                view.FocusedRowHandle = 2
                Assert.Equal("Third", view.GetFocusedRowCellValue(name))
                Assert.Same(table.Rows(0), view.GetDataRow(view.FocusedRowHandle))
                Assert.Equal(0, view.GetFocusedDataSourceRowIndex())

                shown.CurrentCell = shown.Rows(1).Cells(0)
                Assert.Equal(1, view.FocusedRowHandle)
                view.SetRowCellValue(1, name, "Segundo")
                Assert.Equal("Segundo", table.Rows(2)("Name"))
            End Using
        End Sub

        <Fact>
        Public Sub Wizard_Next_ValidatesThePage_AndMovesOnlyWhenValid()
            Dim wizard As New WizardControl With {.Dock = DockStyle.Fill}
            Dim welcome As New WelcomeWizardPage With {.Text = "Bienvenido"}
            Dim page As New WizardPage With {.Text = "Datos"}
            Dim done As New CompletionWizardPage With {.Text = "Fin"}
            wizard.Controls.AddRange(New Control() {welcome, page, done})
            wizard.Pages.AddRange(New BaseWizardPage() {welcome, page, done})
            Dim valid = False
            Dim seen As New List(Of String)
            AddHandler welcome.PageValidating, Sub(s, e)
                                                   seen.Add("validating " & e.Direction.ToString())
                                                   e.Valid = valid
                                               End Sub
            AddHandler welcome.PageCommit, Sub() seen.Add("commit")
            AddHandler wizard.SelectedPageChanging, Sub(s, e) seen.Add("changing to " & e.Page.Text)
            AddHandler page.PageInit, Sub() seen.Add("init")
            Using form As New Form
                form.Controls.Add(wizard)
                form.Show()
                Application.DoEvents()
                Dim nextButton = AllControls(wizard).OfType(Of Button).Single(Function(b) b.Text = wizard.NextText)

                nextButton.PerformClick()
                Assert.Same(welcome, wizard.SelectedPage)
                Assert.Equal({"validating Forward"}, seen)

                valid = True
                nextButton.PerformClick()
                Assert.Same(page, wizard.SelectedPage)
                Assert.True(page.Visible)
                Assert.False(welcome.Visible)
                Assert.Equal({"validating Forward", "validating Forward", "commit", "changing to Datos", "init"}, seen)
            End Using
        End Sub

        <Fact>
        Public Sub Ribbon_ItemClick_IsRaisedWithTheItem_AndShowsItsState()
            Dim ribbon As New RibbonControl
            Dim item As New BarButtonItem With {.Caption = "Crear Nuevo", .Name = "ODCrearNueva"}
            Dim group As New RibbonPageGroup With {.Text = "Opciones"}
            Dim page As New RibbonPage With {.Text = "Herramientas"}
            ribbon.BeginInit()
            ribbon.Items.Add(item)
            ribbon.Pages.Add(page)
            page.Groups.Add(group)
            group.ItemLinks.Add(item)
            ribbon.EndInit()
            Dim clicked As BarItem = Nothing
            AddHandler item.ItemClick, Sub(s, e) clicked = e.Item
            Using form As New Form
                form.Controls.Add(ribbon)
                form.Show()
                Application.DoEvents()
                Dim link = DirectCast(ribbon, ToolStrip).Items.Cast(Of ToolStripItem).Single(Function(i) i.Name = "ODCrearNueva")

                link.PerformClick()
                Assert.Same(item, clicked)

                item.Enabled = False
                item.Caption = "Nuevo"
                Assert.False(link.Enabled)
                Assert.Equal("Nuevo", link.Text)
            End Using
        End Sub
    End Class
End Namespace
