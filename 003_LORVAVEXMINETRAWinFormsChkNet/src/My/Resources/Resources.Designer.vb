Option Strict On
Option Explicit On


Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("ChkNet.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property _64Bit() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("64Bit", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Please Install Microsoft .NET Framework 4.7.2 or higher.
        '''</summary>
        Friend ReadOnly Property Framework47() As String
            Get
                Return ResourceManager.GetString("Framework47", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property FromDate() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FromDate", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property ImportExport() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ImportExport", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Info() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Info", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property License() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("License", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Message() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Message", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Messages() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Messages", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property New_() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("New_", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Sales() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Sales", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Status() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Status", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property ToDate() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ToDate", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property ToDay() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ToDay", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Transfers() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Transfers", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Admin() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("admin", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Back() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("back", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Bank() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("bank", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property ChangePassword() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("changepassword", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Chart() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("chart", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Close() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("close", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property CloseServer() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("closeServer", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Community() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("community", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Confirm() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("confirm", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Delete() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("delete", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Actualizar24() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Actualizar24", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ApplyToolStripButton_Image() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ApplyToolStripButton_Image", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Archive_Close() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Archive_Close", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Archive_SetPassword() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Archive_SetPassword", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Auditoria32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Auditoria32x32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Auditoria_24x24() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Auditoria_24x24", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Cancel() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Cancel", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Cerrar() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Cerrar", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ChkList32BarButtonItemImage() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ChkList32BarButtonItemImage", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ChkList32BarButtonItemLargeImage() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ChkList32BarButtonItemLargeImage", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Fondo_Derecho() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Fondo_Derecho", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GrayLoading() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GrayLoading", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Jellyfish() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Jellyfish", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Ok() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Ok", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Open_16x16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Open_16x16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Process() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Process", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SAT_Portada() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SAT_Portada", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Save() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Save", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TaskComplete() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TaskComplete", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property WebCancelAlt() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("WebCancelAlt", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property fecha24() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("fecha24", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property image_delete_24x24() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("image_delete_24x24", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property no_16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("no_16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property synchronize24() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("synchronize24", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tick() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tick", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property yes_16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("yes_16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ipc_status_alerta() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ipc_status_alerta", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ipc_status_apto() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ipc_status_apto", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ipc_status_completed() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ipc_status_completed", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ipc_status_download() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ipc_status_download", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ipc_status_fail() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ipc_status_fail", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ipc_status_processing() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ipc_status_processing", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ipc_status_update_available() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ipc_status_update_available", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property LogonImage() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("LogonImage", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CancelImage() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CancelImage", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property asistente_lateral() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("asistente_lateral", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property logo_minetra_nuevo1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("logo_minetra_nuevo1", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FORM_NAME_100014() As String
            Get
                Return ResourceManager.GetString("FORM_NAME_100014", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Frm_CandS_ActualizarTexto100014() As String
            Get
                Return ResourceManager.GetString("Frm_CandS_ActualizarTexto100014", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Frm_CandS_ErrorGenerico100014() As String
            Get
                Return ResourceManager.GetString("Frm_CandS_ErrorGenerico100014", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Frm_CandS_ErrorCargarInit100010() As String
            Get
                Return ResourceManager.GetString("Frm_CandS_ErrorCargarInit100010", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Frm_CandS_ErrorCargarCab100001() As String
            Get
                Return ResourceManager.GetString("Frm_CandS_ErrorCargarCab100001", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Frm_CandS_ErrorHandleNotification100014() As String
            Get
                Return ResourceManager.GetString("Frm_CandS_ErrorHandleNotification100014", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Frm_CandS_NoLicencia100014() As String
            Get
                Return ResourceManager.GetString("Frm_CandS_NoLicencia100014", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Frm_ChkNet_TareaInternet100012() As String
            Get
                Return ResourceManager.GetString("Frm_ChkNet_TareaInternet100012", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Frm_ChkNet_TareaInternetDet100012() As String
            Get
                Return ResourceManager.GetString("Frm_ChkNet_TareaInternetDet100012", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Frm_ChkNet_NoIdentificaInternet100012() As String
            Get
                Return ResourceManager.GetString("Frm_ChkNet_NoIdentificaInternet100012", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Frm_ChkNet_ErrorTareaInternet100012() As String
            Get
                Return ResourceManager.GetString("Frm_ChkNet_ErrorTareaInternet100012", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Frm_ChkNet_ErrorTareaInternet100012VerSim() As String
            Get
                Return ResourceManager.GetString("Frm_ChkNet_ErrorTareaInternet100012VerSim", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Frm_NuevoProyecto100015() As String
            Get
                Return ResourceManager.GetString("Frm_NuevoProyecto100015", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NotificationExeption() As String
            Get
                Return ResourceManager.GetString("NotificationExeption", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProcessStatus_Processing() As String
            Get
                Return ResourceManager.GetString("ProcessStatus_Processing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProcessStatus_Downloading() As String
            Get
                Return ResourceManager.GetString("ProcessStatus_Downloading", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProcessStatus_Completed() As String
            Get
                Return ResourceManager.GetString("ProcessStatus_Completed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProcessStatus_Fail() As String
            Get
                Return ResourceManager.GetString("ProcessStatus_Fail", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProductStatus_Updated() As String
            Get
                Return ResourceManager.GetString("ProductStatus_Updated", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProductStatus_UpdatedPlural() As String
            Get
                Return ResourceManager.GetString("ProductStatus_UpdatedPlural", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProductStatus_UpdateAvailable() As String
            Get
                Return ResourceManager.GetString("ProductStatus_UpdateAvailable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProductStatus_UpdateAvailablePlural() As String
            Get
                Return ResourceManager.GetString("ProductStatus_UpdateAvailablePlural", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property StatusLicense_Activated() As String
            Get
                Return ResourceManager.GetString("StatusLicense_Activated", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property StatusLicense_ActivatedPlural() As String
            Get
                Return ResourceManager.GetString("StatusLicense_ActivatedPlural", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property StatusLicense_NearExpired() As String
            Get
                Return ResourceManager.GetString("StatusLicense_NearExpired", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property StatusLicense_NearExpiredPlural() As String
            Get
                Return ResourceManager.GetString("StatusLicense_NearExpiredPlural", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property StatusLicense_Expired() As String
            Get
                Return ResourceManager.GetString("StatusLicense_Expired", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property StatusLicense_ExpiredPlural() As String
            Get
                Return ResourceManager.GetString("StatusLicense_ExpiredPlural", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Msg_Continuar() As String
            Get
                Return ResourceManager.GetString("Msg_Continuar", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Msg_LoadingData() As String
            Get
                Return ResourceManager.GetString("Msg_LoadingData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Title_Msg_LoadingData() As String
            Get
                Return ResourceManager.GetString("Title_Msg_LoadingData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Process_Cancel() As String
            Get
                Return ResourceManager.GetString("Process_Cancel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_SucessService_DbMinetra() As String
            Get
                Return ResourceManager.GetString("Text_SucessService_DbMinetra", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_NoFound_Project_Service() As String
            Get
                Return ResourceManager.GetString("Text_NoFound_Project_Service", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_ConfirmationRequired() As String
            Get
                Return ResourceManager.GetString("Text_ConfirmationRequired", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_ErrorLoadData() As String
            Get
                Return ResourceManager.GetString("Text_ErrorLoadData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_ErrorExecuteProcess() As String
            Get
                Return ResourceManager.GetString("Text_ErrorExecuteProcess", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_Msg_ProjectsToMigrate() As String
            Get
                Return ResourceManager.GetString("Text_Msg_ProjectsToMigrate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_Msg_ProjectsImportToService() As String
            Get
                Return ResourceManager.GetString("Text_Msg_ProjectsImportToService", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_Msg_ProjectSelectToMigrate() As String
            Get
                Return ResourceManager.GetString("Text_Msg_ProjectSelectToMigrate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_Msg_LoadServiceData() As String
            Get
                Return ResourceManager.GetString("Text_Msg_LoadServiceData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_Error_LoadProjectBackground() As String
            Get
                Return ResourceManager.GetString("Text_Error_LoadProjectBackground", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_Msg_LoadProject() As String
            Get
                Return ResourceManager.GetString("Text_Msg_LoadProject", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_Msg_LoadProjectCancel() As String
            Get
                Return ResourceManager.GetString("Text_Msg_LoadProjectCancel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_Msg_CanDownload_Projects() As String
            Get
                Return ResourceManager.GetString("Text_Msg_CanDownload_Projects", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_Msg_ErrorLoadingProjectInfo() As String
            Get
                Return ResourceManager.GetString("Text_Msg_ErrorLoadingProjectInfo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_Msg_ErrorGetSatelliteManager() As String
            Get
                Return ResourceManager.GetString("Text_Msg_ErrorGetSatelliteManager", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_Error_ImportProject() As String
            Get
                Return ResourceManager.GetString("Text_Error_ImportProject", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_StatusImportRelations() As String
            Get
                Return ResourceManager.GetString("Text_StatusImportRelations", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_Msg_ImportProjectCancel() As String
            Get
                Return ResourceManager.GetString("Text_Msg_ImportProjectCancel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_StatusImportProject() As String
            Get
                Return ResourceManager.GetString("Text_StatusImportProject", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_Msg_Error_LoadImportBackground() As String
            Get
                Return ResourceManager.GetString("Text_Msg_Error_LoadImportBackground", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_ImportFinishProcess() As String
            Get
                Return ResourceManager.GetString("Text_ImportFinishProcess", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_Error_ImportProjects() As String
            Get
                Return ResourceManager.GetString("Text_Error_ImportProjects", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_Msg_ProjectsNoFound() As String
            Get
                Return ResourceManager.GetString("Text_Msg_ProjectsNoFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_Msg_LoadImportRelation() As String
            Get
                Return ResourceManager.GetString("Text_Msg_LoadImportRelation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_ImportProjectNoFound() As String
            Get
                Return ResourceManager.GetString("Text_ImportProjectNoFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_StatusImportProductRelation() As String
            Get
                Return ResourceManager.GetString("Text_StatusImportProductRelation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_RelationsMigrateUserStatus() As String
            Get
                Return ResourceManager.GetString("Text_RelationsMigrateUserStatus", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_ProcessCompleteSaveRelations() As String
            Get
                Return ResourceManager.GetString("Text_ProcessCompleteSaveRelations", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_ProcessMigrationFinishProductFile() As String
            Get
                Return ResourceManager.GetString("Text_ProcessMigrationFinishProductFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_Error_ImportProductRelations() As String
            Get
                Return ResourceManager.GetString("Text_Error_ImportProductRelations", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_Error_ClearObjects() As String
            Get
                Return ResourceManager.GetString("Text_Error_ClearObjects", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_ConverToDataTableError() As String
            Get
                Return ResourceManager.GetString("Text_ConverToDataTableError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_Error_LoadProductsDataTable() As String
            Get
                Return ResourceManager.GetString("Text_Error_LoadProductsDataTable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_Error_LoadUsers() As String
            Get
                Return ResourceManager.GetString("Text_Error_LoadUsers", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_HostNoAvailable() As String
            Get
                Return ResourceManager.GetString("Text_HostNoAvailable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_NoFound() As String
            Get
                Return ResourceManager.GetString("Text_NoFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_ProjectAlreadyMigrated() As String
            Get
                Return ResourceManager.GetString("Text_ProjectAlreadyMigrated", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_Status_OnlyRef() As String
            Get
                Return ResourceManager.GetString("Text_Status_OnlyRef", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_ProjectUnExpiredContains() As String
            Get
                Return ResourceManager.GetString("Text_ProjectUnExpiredContains", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_ProjectContains() As String
            Get
                Return ResourceManager.GetString("Text_ProjectContains", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_ProjectSegContains() As String
            Get
                Return ResourceManager.GetString("Text_ProjectSegContains", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_ProjectId() As String
            Get
                Return ResourceManager.GetString("Text_ProjectId", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_RelationUserAdd() As String
            Get
                Return ResourceManager.GetString("Text_RelationUserAdd", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_GroupNameSegUser() As String
            Get
                Return ResourceManager.GetString("Text_GroupNameSegUser", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_PuestoUsersSegDbMinetra() As String
            Get
                Return ResourceManager.GetString("Text_PuestoUsersSegDbMinetra", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_GroupIdentify() As String
            Get
                Return ResourceManager.GetString("Text_GroupIdentify", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_PuestoIdentify() As String
            Get
                Return ResourceManager.GetString("Text_PuestoIdentify", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_UserContains() As String
            Get
                Return ResourceManager.GetString("Text_UserContains", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_GroupReserved() As String
            Get
                Return ResourceManager.GetString("Text_GroupReserved", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_PuestoReserved() As String
            Get
                Return ResourceManager.GetString("Text_PuestoReserved", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_UserAdmin() As String
            Get
                Return ResourceManager.GetString("Text_UserAdmin", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Text_UserSystem() As String
            Get
                Return ResourceManager.GetString("Text_UserSystem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Msg1() As String
            Get
                Return ResourceManager.GetString("Msg1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Msg2() As String
            Get
                Return ResourceManager.GetString("Msg2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Msg3() As String
            Get
                Return ResourceManager.GetString("Msg3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strInfo() As String
            Get
                Return ResourceManager.GetString("strInfo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property strQuestion() As String
            Get
                Return ResourceManager.GetString("strQuestion", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
