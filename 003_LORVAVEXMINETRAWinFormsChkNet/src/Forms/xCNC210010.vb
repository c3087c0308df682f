' Copies an existing project into a new one through a hosted create-project control. Before
' showing the form, the caller sets LicenseInfo, SourceProjectInfo and LicenseServiceProxy. On
' load, a missing license or source project is reported and the copy button is disabled. Otherwise
' the control is configured and bound. One button only validates the current configuration. The
' other asks for confirmation, copies the source project, and closes the form with OK. The two
' public functions delegate to the control, so LicenseInfo must already be set before
' SuggestDatabaseNames is called.
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources

Namespace Forms
Public Class xCNC210010

#Region "Constructors"

    Public Sub New()

        Me.InitializeComponent()
    End Sub

#End Region 'Constructors

#Region "Properties"

    '''-----------------------------------------------------------------------------
    '''<summary>
    ''' Información de la licencia del producto que se está configurando.
    ''' </summary>
    '''-----------------------------------------------------------------------------
    Public Property LicenseInfo() As CLS_LicenseInfo
        Get
            Return m_LicenseInfo
        End Get
        Set(ByVal value As CLS_LicenseInfo)
            m_LicenseInfo = value
        End Set
    End Property

    '''-----------------------------------------------------------------------------
    ''' <summary>
    ''' Datos de proyecto de la entidad de negocios a ser copiada.
    ''' </summary>
    '''-----------------------------------------------------------------------------
    Public Property SourceProjectInfo() As CLS_ProjectInfo
        Get
            Return m_SourceProjectInfo
        End Get
        Set(ByVal value As CLS_ProjectInfo)
            m_SourceProjectInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Proxy: Required for the web service.
    ''' </summary>
    Public Property LicenseServiceProxy() As CLS_LicenseServiceProxy
        Get
            ' The proxy is stored only on ctrlCreateProject; this property simply passes reads and
            ' writes through to it.
            Return Me.ctrlCreateProject.LicenseServiceProxy
        End Get
        Set(ByVal value As CLS_LicenseServiceProxy)
            Me.ctrlCreateProject.LicenseServiceProxy = value
        End Set
    End Property

#End Region 'Properties

#Region "Public Methods"

    '''-----------------------------------------------------------------------------
    ''' <summary>
    ''' Determina el nombre de las bases de datos con base a los datos de negocios
    ''' establecidos.
    ''' </summary>
    '''-----------------------------------------------------------------------------
    Public Function SuggestDatabaseNames() As Boolean
        ' The license serial key is handed to the control, which works out the names. If
        ' LicenseInfo is Nothing, this member access throws. The result is True whenever no
        ' exception occurs, so it does not tell callers whether names were produced.
        Me.ctrlCreateProject.SuggestDatabaseNames(Me.LicenseInfo.SerialKey)

        Return True
    End Function

    '''-----------------------------------------------------------------------------
    ''' <summary>
    ''' Muestra un cuadro de diálogo del sistema para seleccionar una ubicación
    ''' en donde se pueda crear la base de datos que contendrá a las bases de datos
    ''' requeridas.
    ''' </summary>
    '''-----------------------------------------------------------------------------
    Public Function GetNewProjectDefaultDatabase() As Boolean
        ' Returns the control's result unchanged.
        Return Me.ctrlCreateProject.GetNewProjectDefaultDatabase
    End Function

#End Region 'Public Methods

#Region "Event Handlers"

    Private Sub FormLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Load work runs only while bStart is set, and it is cleared immediately.
        If bStart Then
            bStart = False

            ' bEnableEvents is cleared during the work so that other handlers guarded by it do
            ' nothing until Finally restores it.
            If bEnableEvents Then
                bEnableEvents = False
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

                Me.FormNameBarStaticItem.Caption = Me.Name
                Me.UserNameBarStaticItem.Caption = String.Empty

                Try
                    ' Both LicenseInfo and SourceProjectInfo must be assigned before the form is
                    ' shown. Throwing here sends a missing value to the Catch, where it is
                    ' reported.
                    If Me.LicenseInfo Is Nothing Then
                        Throw New Exception(Errors.exCNC210010_1)
                    End If
                    If Me.SourceProjectInfo Is Nothing Then
                        Throw New Exception(Errors.exCNC210010_6)
                    End If

                    ' Inicializar el control.
                    Me.ctrlCreateProject.LicenseInfo = Me.LicenseInfo
                    ' The control is left editable but does not allow choosing database creation.
                    ' These settings are made before BindControls is called.
                    Me.ctrlCreateProject.ReadOnly = False
                    Me.ctrlCreateProject.AllowSelectDatabaseCreation = False

                    Me.ctrlCreateProject.BindControls()

                Catch ex As Exception
                    MessageBox.Show(String.Format(Errors.exMessage, ex.Message))
                    ' Disabling btnCopy prevents a copy after a failed setup. The validation
                    ' button is not disabled here.
                    Me.btnCopy.Enabled = False
                Finally
                    Me.SetProgramMessage(String.Empty)

                    bEnableEvents = True
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles btnCopyDatabases. It only validates the configuration; it never copies the project
    ''' or closes the form.
    ''' </summary>
    Private Sub btnValidate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyDatabases.Click
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                ' When validation returns False, nothing is shown here; the information message
                ' appears only on success.
                If Me.ctrlCreateProject.ValidateActualConfiguration Then
                    MessageBox.Show(Msg1, strInfo, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format(Errors.exMessage, ex.Message))
            Finally
                Me.SetProgramMessage(String.Empty)

                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Handles btnCopy. This is the only path that copies the project and closes the form.
    ''' </summary>
    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopy.Click
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Dim decision As DialogResult

            Try
                ' The copy happens only on Yes. Answering No leaves the form open with nothing
                ' changed.
                decision = MessageBox.Show(Msg2, strQuestion, MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                If decision = Windows.Forms.DialogResult.Yes Then
                    ' SourceProjectInfo is the project that gets copied. If CopyProject throws,
                    ' the Catch reports the error, and the form stays open without an OK result.
                    Me.ctrlCreateProject.CopyProject(Me.SourceProjectInfo)

                    MessageBox.Show(Msg3, strInfo, MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format(Errors.exMessage, ex.Message))
            Finally
                ' The Finally block clears the status message and restores the flag and cursor on
                ' every path, including after Close.
                Me.SetProgramMessage(String.Empty)

                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

#End Region 'Event Handlers

#Region "Fields"

    ''' <summary>
    ''' These fields back LicenseInfo and SourceProjectInfo. They are read by the load checks,
    ''' SuggestDatabaseNames and the copy handler.
    ''' </summary>
    Private m_LicenseInfo As CLS_LicenseInfo
    Private m_SourceProjectInfo As CLS_ProjectInfo

#End Region 'Fields

End Class 'xCNC210010
End Namespace
