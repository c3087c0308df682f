' Shows the release bulletins of one product between two versions in a vertical property grid. The
' caller sets SatelliteName, OldVersion and NewVersion before the form loads, and the Load handler
' then calls LoadData. LoadData fetches the version records, reverses their order and adds one
' category per version. Each category gets a read-only date row, a read-only memo row from
' ObtenerFilaMemo and a link row from ObtenerFilaHyperLink, all built through OpcionaEitorRow.
' Errors from these helpers are rewrapped with a Spanish message and shown in a message box by the
' Load handler.
Imports System.ComponentModel
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Classes
Imports DevExpress.XtraVerticalGrid.Rows
Imports DevExpress.XtraVerticalGrid
Imports DevExpress.XtraEditors.Repository
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.ProductsService
Imports System.Text.RegularExpressions

Namespace Forms
Public Class xCNC290010

    ''' <summary>
    ''' These three values are passed to GetVersiones unchanged, so they must be set before the form
    ''' is shown.
    ''' </summary>
    Public Property SatelliteName As String
    Public Property OldVersion As String
    Public Property NewVersion As String

#Region " Metodos "

    ''' <summary>
    ''' Builds a bare row from a caption, an initial value and an edit flag. The other row builders
    ''' start from it and then attach their own editor.
    ''' </summary>
    Private Function OpcionaEitorRow(bAllowEdit As Boolean, sCaption As String, oValue As Object) As EditorRow
        Try
            Dim oEtitorRow As New EditorRow()
            oEtitorRow.Properties.Caption = sCaption
            oEtitorRow.Properties.Value = oValue
            oEtitorRow.Properties.AllowEdit = bAllowEdit
            Return oEtitorRow
        Catch ex As Exception
            Throw New Exception(String.Format("Ocurrio un error al asignar nuevo campo a la tabla, Error: {0}", ex.Message))
        End Try
    End Function

    Private Function ObtenerFilaMemo(oValue) As EditorRow
        Try
            ' Removes every tag with a non-greedy pattern, so "<b>Hola</b>" becomes "Hola". Only
            ' the accented-letter entities and the right single quote listed below are turned back
            ' into characters; any other entity stays as written.
            oValue = Regex.Replace(oValue, "<.*?>", String.Empty)
            Dim sValue As String = oValue.ToString().Replace("&Aacute;", "Á").Replace("&aacute;", "á").Replace("&rsquo;", ChrW(&H2019))
            sValue = sValue.Replace("&Eacute;", "É").Replace("&eacute;", "é")
            sValue = sValue.Replace("&Iacute;", "Í").Replace("&iacute;", "í")
            sValue = sValue.Replace("&Oacute;", "Ó").Replace("&oacute;", "ó")
            sValue = sValue.Replace("&Uacute;", "Ú").Replace("&uacute;", "ú")
            sValue = sValue.Replace("&Ntilde;", "Ñ").Replace("&ntilde;", "ñ")
            sValue = sValue.Replace("&Uuml;", "Ü").Replace("&uuml;", "ü")
            Dim oEtitorRow As EditorRow = OpcionaEitorRow(False, "Boletin", sValue)
            ' Each call adds a new memo repository item to the grid, so every bulletin row gets
            ' its own editor instance.
            Dim oMemoEdit As RepositoryItemMemoEdit = grdDatos.RepositoryItems.Add("MemoEdit")
            oMemoEdit.AllowHtmlDraw = DevExpress.Utils.DefaultBoolean.True
            oMemoEdit.WordWrap = True
            oMemoEdit.ReadOnly = True
            oMemoEdit.AutoHeight = True
            oMemoEdit.Appearance.TextOptions.WordWrap = CType(-1, DevExpress.Utils.WordWrap)
            oEtitorRow.Properties.RowEdit = oMemoEdit

            Return oEtitorRow
        Catch ex As Exception
            Throw New Exception(String.Format("Ocurrio un error al asignar nuevo campo a la tabla, Error: {0}", ex.Message))
        End Try
    End Function

    Private Function ObtenerFilaHyperLink(oValue) As EditorRow
        Try
            ' Unlike the date and bulletin rows, this row allows editing, which lets the hyperlink
            ' editor respond to the user.
            Dim oEtitorRow As EditorRow = OpcionaEitorRow(True, "URL_Boletin", oValue)
            Dim oHyperLinkEdit As RepositoryItemHyperLinkEdit = grdDatos.RepositoryItems.Add("HyperLinkEdit")
            oHyperLinkEdit.AutoHeight = True
            oEtitorRow.Properties.RowEdit = oHyperLinkEdit

            Return oEtitorRow

        Catch ex As Exception
            Throw New Exception(String.Format("Ocurrio un error al asignar nuevo campo a la tabla, Error: {0}", ex.Message))
        End Try
    End Function

    Public Sub LoadData()
        Try
            Dim aoVersiones As CLS_VersionBoletinInfo() = CLS_ProductsProcess.GetVersiones(SatelliteName, OldVersion, NewVersion)
            ' Reversing the fetched array flips the order in which versions appear in the grid.
            aoVersiones = aoVersiones.Reverse.ToArray
            ' When no versions come back, no rows are added and the grid keeps its designer layout
            ' and size.
            If (aoVersiones.Length > 0) Then
                For Each oItem In aoVersiones
                    Dim oCategoryRow As New CategoryRow("Versión del Producto: " & oItem.Version)

                    ' Fecha
                    oCategoryRow.ChildRows.Add(OpcionaEitorRow(False, "Fecha", oItem.Fecha.ToString("yyyy-MM-dd")))
                    ' Boletin
                    oCategoryRow.ChildRows.Add(ObtenerFilaMemo(oItem.Boletin))
                    ' URL_Boletin
                    oCategoryRow.ChildRows.Add(ObtenerFilaHyperLink(oItem.URLBoletin))

                    grdDatos.Rows.Add(oCategoryRow)
                Next

                ' Sizing runs once, after all rows are added, so BestFit measures every row. The
                ' fixed record width is applied after BestFit.
                grdDatos.Dock = DockStyle.Fill
                grdDatos.BestFit()
                grdDatos.RecordWidth = 620
            End If
        Catch ex As Exception
            Throw New Exception($"Ocurrio un error al cargar la información de Versiones, Error: {ex.Message}")
        End Try
    End Sub

    Private Sub OnLoad(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The flag keeps the handler from running again while it is working. It is set back in
        ' Finally, even when loading fails, so the form is not left locked.
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                FormNameBarStaticItem.Caption = Name
                LoadData()
            Catch ex As Exception
                MessageBox.Show(String.Format("Error Cargando: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub
#End Region
End Class
End Namespace
