Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects

Namespace Forms
''' <summary>
''' Permite la validación del certificado de seguridad dentro del proceso de activación del software.
''' </summary>
Public Class xCNC150010

#Region " Constructor "

    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

#End Region

#Region " Propiedades "

    ''' <summary>
    '''Obtiene o establece un objeto que encapsula la información de la lizencia digital del software.
    ''' </summary>
    Public Property LicenseInfo() As CLS_LicenseInfo
        Get
            Return RclLicenseInfo
        End Get
        Set(ByVal value As CLS_LicenseInfo)
            RclLicenseInfo = value
            ' The control receives the same object as the field, so both work on one license
            ' instance.
            SecurityCodeXtraUserControl1.LicenseInfo = value
        End Set
    End Property
    Dim RclLicenseInfo As CLS_LicenseInfo

    ''' <summary>
    ''' Obtiene o establece un objeto que Representa la localización del servicio 
    '''que expone los mecanismos de control de acceso al software.
    ''' </summary>
    Public Property LicenseServiceProxy() As CLS_LicenseServiceProxy
        Get
            Return RclLicenseServiceProxy
        End Get
        Set(ByVal value As CLS_LicenseServiceProxy)
            RclLicenseServiceProxy = value
        End Set
    End Property
    Dim RclLicenseServiceProxy As CLS_LicenseServiceProxy

#End Region

#Region " Eventos "

#Region "     Carga del formulario - Load "

    ''' <summary>
    ''' Inicia el proceso de carga de la forma.
    ''' </summary>
    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Load work runs once; bStart is cleared on the first pass so later Load events leave at
        ' once.
        If Not bStart Then Exit Sub
        bStart = False

        ' bEnableEvents guards against reentry: while it is false every handler here exits, and
        ' each Finally sets it back to true.
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False

        Cursor = Cursors.WaitCursor
        FormNameBarStaticItem.Caption = Name

        Try

        Finally

            SetProgramMessage(String.Empty)
            Cursor = Cursors.Default
            bEnableEvents = True

        End Try

    End Sub

#End Region

#Region "     Carga validación de la licencia del software - wzpValidacion_PageValidating "

    ''' <summary>
    ''' Ejecuta el proceso de validación de la licencia del software.
    ''' </summary>
    ''' <remarks>Inicia el proceso de validación de la licencia digital del software.</remarks>
    Private Sub wzpValidacion_PageValidating(ByVal sender As Object, ByVal e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles wzpValidacion.PageValidating

        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor

        Try

            SetProgramMessage("Validando el código de verificación del certificado de activación del software...")
            SecurityCodeXtraUserControl1.EndCurrentEdit()
            ' The proxy reaches the control only here and before saving, so a proxy set after
            ' loading is still used.
            SecurityCodeXtraUserControl1.LicenseServiceProxy = RclLicenseServiceProxy

            ' A false result keeps the wizard on this page; if an exception is thrown, e.Valid is
            ' left unchanged.
            e.Valid = Me.SecurityCodeXtraUserControl1.DataIsValid()

        Catch ex As Exception
            MessageBox.Show(String.Format("El proceso de validación de la licencia ha generando el error siguiente:{0}.", ex.Message))

        Finally

            SetProgramMessage(String.Empty)
            bEnableEvents = True
            Cursor = Cursors.Default

        End Try

    End Sub

#End Region

#Region "     Aceptación del usuario - CompletionWizardPage1_PageCommit "

    ''' <summary>
    ''' Recibe la aprobación final para registrar los datos del certificado.
    ''' </summary>
    ''' <remarks>Almacena los datos del certificado de seguridad.</remarks>
    Private Sub CompletionWizardPage1_PageCommit(ByVal sender As Object, ByVal e As System.EventArgs) Handles wzpValidacion.PageCommit

        ' Handles the commit of wzpValidacion, which follows its accepted validation, so saving
        ' happens only after DataIsValid passed.
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor

        Try

            SetProgramMessage("Almacenado de los datos del certificado...")
            SecurityCodeXtraUserControl1.LicenseServiceProxy = RclLicenseServiceProxy
            SecurityCodeXtraUserControl1.SaveSecurityInfo()

        Catch ex As Exception
            ' The error is only shown and not rethrown, so the wizard still moves on to the
            ' completion page.
            MessageBox.Show(String.Format("El proceso de registro del certificado de activación ha generado el error siguiente: {0} ", ex.Message))

        Finally

            SetProgramMessage(String.Empty)
            bEnableEvents = True
            Cursor = Cursors.Default

        End Try

    End Sub

#End Region

#End Region

End Class
End Namespace
