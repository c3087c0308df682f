' Builds DevExpress grid editors that show status codes as icons with optional captions, for three
' kinds of status: process, license and product. For each kind, an image-list builder and an
' item-array builder feed a repository-item builder. Each item holds the enum value as its edit
' value and an index into the image list, so the order in which images are added decides which
' icon each status gets. Image errors are rethrown with a message, item errors are shown in a
' message box and leave Nothing, and the repository builders pass errors up unchanged. Every call
' creates new objects, so calls share no state.
Namespace Classes

Public Class Funciones
#Region "Enumerados"
  ''' <summary>
  ''' Values start at 1, while the license items pair each value with an image index one lower:
  ''' Activated=1 shows image 0.
  ''' </summary>
  Public Enum StatusLicenseProduct
    Activated = 1
    NearExpired = 2
    Expired = 3
  End Enum
  ''' <summary>
  ''' The values 0 to 3 match the positions of the four images added in GetStatusImages, so each
  ''' value is also its own image index.
  ''' </summary>
  Public Enum StatusProcess
    Processing = 0
    Downloading = 1
    Success = 2
    Fail = 3
  End Enum
  ''' <summary>
  ''' These values are also used as image indices into GetStatusProductImages: 2 picks the completed
  ''' image and 4 picks the alert image.
  ''' </summary>
  Public Enum StatusProduct
    Updated = 2
    UpdateAvailable = 4
  End Enum
#End Region
#Region "Métodos GRID"
  ''' <summary>
  ''' The add order sets the indices: 0 processing, 1 download, 2 completed, 3 fail.
  ''' GetStatusImageComboBoxItem refers to these by number, so reordering the images changes which
  ''' icon each status shows.
  ''' </summary>
  Public Shared Function GetStatusImages() As DevExpress.Utils.ImageCollection
    Try
      Dim imgCol As New DevExpress.Utils.ImageCollection()
      imgCol.AddImage(My.Resources.ipc_status_processing)
      imgCol.AddImage(My.Resources.ipc_status_download)
      imgCol.AddImage(My.Resources.ipc_status_completed)
      imgCol.AddImage(My.Resources.ipc_status_fail)
      Return imgCol
    Catch ex As Exception
      ' A resource failure comes back as a plain Exception whose message ends with the original
      ' message in parentheses.
      Throw New Exception(String.Format("Error capturando imagenes de la lista de estado. ({0})", ex.Message))
    End Try
  End Function
  ''' <summary>
  ''' The same image collection serves as both large and small images. With ShowDescription False
  ''' the cell shows only a centered icon.
  ''' </summary>
  Public Shared Function GetStatusRepositoryItemImageComboBox(ShowDescription As Boolean) As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
    Try
      'Obteniendo las imágenes
      Dim imgCol = GetStatusImages()
      'Obteniendo el objeto de la grilla
      Dim LookUpTaskItem As New DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox() With {.AutoHeight = False, .LargeImages = imgCol, .SmallImages = imgCol}
      'Agregando los elementos al combo
      LookUpTaskItem.Items.AddRange(GetStatusImageComboBoxItem)
      'Ocultando la descripcion
      If ShowDescription = False Then
        ' Descriptions are cleared after AddRange because the loop walks the items already added.
        ' Centering keeps the single icon in the middle of the cell.
        LookUpTaskItem.GlyphAlignment = Global.DevExpress.Utils.HorzAlignment.Center
        For Each Item As DevExpress.XtraEditors.Controls.ImageComboBoxItem In LookUpTaskItem.Items
          Item.Description = String.Empty
        Next
      End If
      Return LookUpTaskItem
    Catch
      ' A bare Throw passes the original exception up with its stack trace unchanged.
      Throw
    End Try
  End Function
  ''' <summary>
  ''' Each item is (caption, edit value, image index). The editor shows the item whose value matches
  ''' the cell value.
  ''' </summary>
  Public Shared Function GetStatusImageComboBoxItem() As DevExpress.XtraEditors.Controls.ImageComboBoxItem()
    Dim res As DevExpress.XtraEditors.Controls.ImageComboBoxItem() = Nothing
    Try
      res = New DevExpress.XtraEditors.Controls.ImageComboBoxItem() {
        New DevExpress.XtraEditors.Controls.ImageComboBoxItem(My.Resources.ProcessStatus_Processing, CInt(StatusProcess.Processing), 0),
        New DevExpress.XtraEditors.Controls.ImageComboBoxItem(My.Resources.ProcessStatus_Downloading, CInt(StatusProcess.Downloading), 1),
        New DevExpress.XtraEditors.Controls.ImageComboBoxItem(My.Resources.ProcessStatus_Completed, CInt(StatusProcess.Success), 2),
        New DevExpress.XtraEditors.Controls.ImageComboBoxItem(My.Resources.ProcessStatus_Fail, CInt(StatusProcess.Fail), 3)}
    Catch ex As Exception
      ' On failure the user sees a warning, and the method returns Nothing instead of throwing.
      MessageBox.Show(String.Format("Error al obtener los datos del combo de estado.{0}", ex.Message), My.Resources.NotificationExeption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Try
    Return res
  End Function
  ''' <summary>
  ''' Indices: 0 completed, 1 alert, 2 fail.
  ''' </summary>
  Public Shared Function GetStatusLicenseImages() As DevExpress.Utils.ImageCollection
    Try
      Dim imgCol As New DevExpress.Utils.ImageCollection
      imgCol.AddImage(My.Resources.ipc_status_completed)
      imgCol.AddImage(My.Resources.ipc_status_alerta)
      imgCol.AddImage(My.Resources.ipc_status_fail)
      Return imgCol
    Catch ex As Exception
      Throw New Exception(String.Format("Error capturando imagenes de la lista de estado de licencia. ({0})", ex.Message))
    End Try
  End Function
  ''' <summary>
  ''' Builds the same kind of editor for license states. Plural also chooses plural captions.
  ''' </summary>
  Public Shared Function GetStatusLicenseRepositoryItemImageComboBox(ShowDescription As Boolean, Plural As Boolean) As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
    Try
      'Obteniendo las imágenes
      Dim imgCol = GetStatusLicenseImages()
      'Obteniendo el objeto de la grilla
      Dim LookUpTaskItem As New DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox() With {.AutoHeight = False, .LargeImages = imgCol, .SmallImages = imgCol}
      'Agregando los elementos al combo
      LookUpTaskItem.Items.AddRange(GetStatusLicenseImageComboBoxItem(Plural))
      'Ocultando la descripcion
      If ShowDescription = False Then
        LookUpTaskItem.GlyphAlignment = Global.DevExpress.Utils.HorzAlignment.Center
        For Each Item As DevExpress.XtraEditors.Controls.ImageComboBoxItem In LookUpTaskItem.Items
          Item.Description = String.Empty
        Next
      End If
      Return LookUpTaskItem
    Catch
      Throw
    End Try
  End Function
  ''' <summary>
  ''' Example: with Plural True, NearExpired gets the caption StatusLicense_NearExpiredPlural, value
  ''' 2 and image index 1, which is the alert image.
  ''' </summary>
  Public Shared Function GetStatusLicenseImageComboBoxItem(Plural As Boolean) As DevExpress.XtraEditors.Controls.ImageComboBoxItem()
    Dim res As DevExpress.XtraEditors.Controls.ImageComboBoxItem() = Nothing
    Try
      res = New DevExpress.XtraEditors.Controls.ImageComboBoxItem() {
        New DevExpress.XtraEditors.Controls.ImageComboBoxItem(If(Plural, My.Resources.StatusLicense_ActivatedPlural, My.Resources.StatusLicense_Activated), CInt(StatusLicenseProduct.Activated), 0),
        New DevExpress.XtraEditors.Controls.ImageComboBoxItem(If(Plural, My.Resources.StatusLicense_NearExpiredPlural, My.Resources.StatusLicense_NearExpired), CInt(StatusLicenseProduct.NearExpired), 1),
        New DevExpress.XtraEditors.Controls.ImageComboBoxItem(If(Plural, My.Resources.StatusLicense_ExpiredPlural, My.Resources.StatusLicense_Expired), CInt(StatusLicenseProduct.Expired), 2)}
    Catch ex As Exception
      MessageBox.Show(String.Format("Error al obtener los datos del combo de estado.{0}", ex.Message), My.Resources.NotificationExeption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Try
    Return res
  End Function
  ''' <summary>
  ''' Five images at indices 0 to 4. The product items use index 2 (completed) and index 4 (alert).
  ''' </summary>
  Public Shared Function GetStatusProductImages() As DevExpress.Utils.ImageCollection
    Try
      Dim imgCol As New DevExpress.Utils.ImageCollection
      imgCol.AddImage(My.Resources.ipc_status_update_available)
      imgCol.AddImage(My.Resources.ipc_status_processing)
      imgCol.AddImage(My.Resources.ipc_status_completed)
      imgCol.AddImage(My.Resources.ipc_status_apto)
      imgCol.AddImage(My.Resources.ipc_status_alerta)
      Return imgCol
    Catch ex As Exception
      Throw New Exception(String.Format("Error capturando imagenes de la lista de estado de licencia. ({0})", ex.Message))
    End Try
  End Function
  ''' <summary>
  ''' Builds the same kind of editor for product states, with plural captions when Plural is True.
  ''' </summary>
  Public Shared Function GetStatusProductRepositoryItemImageComboBox(ShowDescription As Boolean, Plural As Boolean) As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
    Try
      'Obteniendo las imágenes
      Dim imgCol = GetStatusProductImages()
      'Obteniendo el objeto de la grilla
      Dim LookUpTaskItem As New DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox() With {.AutoHeight = False, .LargeImages = imgCol, .SmallImages = imgCol}
      'Agregando los elementos al combo
      LookUpTaskItem.Items.AddRange(GetStatusProductImageComboBoxItem(Plural))
      'Ocultando la descripcion
      If ShowDescription = False Then
        LookUpTaskItem.GlyphAlignment = Global.DevExpress.Utils.HorzAlignment.Center
        For Each Item As DevExpress.XtraEditors.Controls.ImageComboBoxItem In LookUpTaskItem.Items
          Item.Description = String.Empty
        Next
      End If
      Return LookUpTaskItem
    Catch
      Throw
    End Try
  End Function
  ''' <summary>
  ''' Example: UpdateAvailable has value 4 and image index 4, so with Plural False it shows the
  ''' ProductStatus_UpdateAvailable caption next to the alert icon.
  ''' </summary>
  Public Shared Function GetStatusProductImageComboBoxItem(Plural As Boolean) As DevExpress.XtraEditors.Controls.ImageComboBoxItem()
    Dim res As DevExpress.XtraEditors.Controls.ImageComboBoxItem() = Nothing
    Try
      res = New DevExpress.XtraEditors.Controls.ImageComboBoxItem() {
        New DevExpress.XtraEditors.Controls.ImageComboBoxItem(If(Plural, My.Resources.ProductStatus_UpdatedPlural, My.Resources.ProductStatus_Updated), CInt(StatusProduct.Updated), 2),
        New DevExpress.XtraEditors.Controls.ImageComboBoxItem(If(Plural, My.Resources.ProductStatus_UpdateAvailablePlural, My.Resources.ProductStatus_UpdateAvailable), CInt(StatusProduct.UpdateAvailable), 4)}
    Catch ex As Exception
      MessageBox.Show(String.Format("Error al obtener los datos del combo de estado.{0}", ex.Message), My.Resources.NotificationExeption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Try
    ' This is Nothing when the exception above was reported.
    Return res
  End Function
#End Region
End Class
End Namespace
