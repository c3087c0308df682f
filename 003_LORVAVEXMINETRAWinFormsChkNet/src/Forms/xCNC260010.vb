' Runs a two-page wizard on a ribbon form. The first page restores the project databases through
' RestoreProjectDatabaseXtraUserControl1. The second page copies that page's connection and
' database-name fields into CreateProjectXtraUserControl, which then validates the configuration
' and creates the project. The license proxy and license info set on the form are passed on to
' CreateProjectXtraUserControl. The handlers share the bEnableEvents flag: each one clears it
' while it works and sets it back in Finally.
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects

Namespace Forms
Public Class xCNC260010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm


    ''' <summary>
    ''' The setter keeps its own copy and also pushes the value into CreateProjectXtraUserControl,
    ''' which must therefore already exist when this property is assigned.
    ''' </summary>
    Public Property LicenseServiceProxy As CLS_LicenseServiceProxy
        Get
            Return _LicenseServiceProxy
        End Get
        Set(value As CLS_LicenseServiceProxy)
            _LicenseServiceProxy = value
            Me.CreateProjectXtraUserControl.LicenseServiceProxy = value
        End Set
    End Property
    Private _LicenseServiceProxy As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy

    ''' <summary>
    ''' Like LicenseServiceProxy, the value is stored here and also handed to
    ''' CreateProjectXtraUserControl, so both always hold the same license info after assignment.
    ''' </summary>
    Public Property LicenseInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_LicenseInfo
        Get
            Return _LicenseInfo
        End Get
        Set(value As CoreFoundation.CHK_NET.EntityObjects.CLS_LicenseInfo)
            _LicenseInfo = value
            Me.CreateProjectXtraUserControl.LicenseInfo = value
        End Set
    End Property
    Private _LicenseInfo As CLS_LicenseInfo

    Private Sub RequestBackupDatabaseForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' bStart is set to False on the first pass, so this setup runs only on the first Load.
        If Me.bStart Then
            Me.bStart = False
            Me.Cursor = Cursors.WaitCursor
            Me.FormNameBarStaticItem.Caption = Me.Name
            ' The Finally block clears the status message, restores the cursor and sets
            ' bEnableEvents back to True, even if an exception is raised.
            If Me.bEnableEvents Then
                Me.bEnableEvents = False
                Try
                Finally
                    Me.SetProgramMessage(String.Empty)
                    Me.Cursor = Cursors.Default
                    Me.bEnableEvents = True
                End Try
            End If
        End If
    End Sub

    Private Sub SelectDatabasesWizardPage_PageValidating(sender As Object, e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles SelectDatabasesWizardPage.PageValidating
        ' Only moving forward triggers the restore, so pressing Back leaves this page without
        ' touching the databases.
        If e.Direction = DevExpress.XtraWizard.Direction.Forward Then
            If Me.bEnableEvents Then
                ' Clearing bEnableEvents means that another validation raised while the restore
                ' runs finds the flag False and skips its work.
                Me.bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                Try
                    Me.SetProgramMessage("Recuperando Base de Datos del Proyecto")
                    ' Next, Back and Cancel stay disabled until Finally, so the user cannot leave
                    ' the page during the restore.
                    Me.SelectDatabasesWizardPage.AllowNext = False
                    Me.SelectDatabasesWizardPage.AllowBack = False
                    Me.SelectDatabasesWizardPage.AllowCancel = False
                    ' A True result lets the wizard advance. A False result blocks it without
                    ' setting ErrorText, so any explanation has to come from the restore control.
                    If Me.RestoreProjectDatabaseXtraUserControl1.RestoreProjectDatabases Then
                        e.Valid = True
                        MessageBox.Show("Bases de Datos configuradas satisfactoriamente", "Proceso Completado", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        e.Valid = False
                    End If
                Catch ex As Exception
                    ' An exception does not escape the handler. It becomes the page's error text,
                    ' prefixed with "Error inesperado", and the wizard stays on this page.
                    e.ErrorText = String.Format("Error inesperado: {0}", ex.Message)
                    e.Valid = False
                Finally
                    Me.SelectDatabasesWizardPage.AllowNext = True
                    Me.SelectDatabasesWizardPage.AllowBack = True
                    Me.SelectDatabasesWizardPage.AllowCancel = True
                    Me.SetProgramMessage(String.Empty)
                    Me.bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try

            End If
        End If
    End Sub

    Private Sub CreateProjectWizardPage_PageValidating(sender As Object, e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles CreateDatabasesWizardPage.PageValidating
        If e.Direction = DevExpress.XtraWizard.Direction.Forward Then
            If Me.bEnableEvents Then
                Me.bEnableEvents = False
                Try
                    Me.SetProgramMessage("Creando Base de datos del Proyecto")
                    Me.CreateDatabasesWizardPage.AllowNext = False
                    Me.CreateDatabasesWizardPage.AllowBack = False
                    Me.CreateDatabasesWizardPage.AllowCancel = False
                    ' Two steps run in order. If validation fails, creation is never tried and no
                    ' ErrorText is set. If creation returns False, a fixed message is set.
                    If Me.CreateProjectXtraUserControl.ValidateActualConfiguration Then
                        'create the project
                        Me.SetProgramMessage("Creando Proyecto")
                        If Me.CreateProjectXtraUserControl.CreateProject Then
                            MessageBox.Show("El Proyecto ha sido creado satisfactoriamente.", "Proceso Completado", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            e.Valid = True
                        Else
                            e.ErrorText = "El Proyecto no ha sido creado."
                            e.Valid = False
                        End If
                    Else
                        e.Valid = False
                    End If
                Catch ex As Exception
                    ' Here the raw exception message is used as the error text, with no prefix.
                    e.ErrorText = ex.Message
                    e.Valid = False
                Finally
                    Me.CreateDatabasesWizardPage.AllowNext = True
                    Me.CreateDatabasesWizardPage.AllowBack = True
                    Me.CreateDatabasesWizardPage.AllowCancel = True
                    Me.SetProgramMessage(String.Empty)
                    Me.Cursor = Cursors.Default
                    Me.bEnableEvents = True
                End Try

            End If
        End If
    End Sub

    Private Sub CreateDatabasesWizardPage_VisibleChanged(sender As Object, e As EventArgs) Handles CreateDatabasesWizardPage.VisibleChanged
        'when this page change to visible take the information for createproject
        If Me.CreateProjectXtraUserControl.Visible Then
            Me.CreateProjectXtraUserControl.Show()
            Me.CreateProjectXtraUserControl.ServerTextEdit.Text = Me.RestoreProjectDatabaseXtraUserControl1.ServerTextEdit.Text
            Me.CreateProjectXtraUserControl.UserNameTextEdit.Text = Me.RestoreProjectDatabaseXtraUserControl1.UserNameTextEdit.Text
            Me.CreateProjectXtraUserControl.PasswordTextEdit.Text = Me.RestoreProjectDatabaseXtraUserControl1.PasswordTextEdit.Text
            Me.CreateProjectXtraUserControl.PassDatabaseTextEdit.Text = Me.RestoreProjectDatabaseXtraUserControl1.PassDatabaseNameTextEdit.Text
            Me.CreateProjectXtraUserControl.EstuderDatabaseTextEdit.Text = Me.RestoreProjectDatabaseXtraUserControl1.EstuderDatabaseNameTextEdit.Text
            Me.CreateProjectXtraUserControl.eBookDatabaseTextEdit.Text = Me.RestoreProjectDatabaseXtraUserControl1.eBookDatabaseNameTextEdit.Text
            Me.CreateProjectXtraUserControl.CreateDatabases = False
        End If
    End Sub
End Class

End Namespace
