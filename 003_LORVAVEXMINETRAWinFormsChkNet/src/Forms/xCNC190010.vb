' Hosts a project information user control in a ribbon form, forwarding the license, project,
' read-only and database-creation settings to it, and exposes its validation and creation actions
' through three buttons. Callers set LicenseInfo, ProjectInfo and the flags before the form loads.
' The Load handler then copies the license and project into the control and either binds it or
' clears its server fields. Every button handler follows the same pattern: it runs only while
' bEnableEvents is True and clears it during the work, shows a wait cursor, and reports exceptions
' in a message box. In Finally it restores the cursor, clears the status message and re-enables
' events.
Namespace Forms
Public Class xCNC190010
    Inherits eBookGeneralRibbonForm

    ''' <summary>
    ''' Stored here and handed to the control only during Load, so assigning it after the form has
    ''' loaded does not reach ucProjectInfo; SuggestDatabaseNames also reads its SerialKey.
    ''' </summary>
    Private _LicenseInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_LicenseInfo
    Private _ProjectInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo

    Private _ReadOnly As Boolean
    Private _CreateDatabases As Boolean

    Public Property LicenseInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_LicenseInfo
        Get
            Return _LicenseInfo
        End Get
        Set(value As CoreFoundation.CHK_NET.EntityObjects.CLS_LicenseInfo)
            _LicenseInfo = value
        End Set
    End Property

    Public Property ProjectInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
        Get
            Return _ProjectInfo
        End Get
        Set(value As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo)
            _ProjectInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Switches the buttons between two modes: True shows the list-databases button and hides
    ''' test-config and create-project, while False does the opposite, so only one of the two groups
    ''' is visible at a time.
    ''' </summary>
    Public Property [ReadOnly] As Boolean
        Get
            Return _ReadOnly
        End Get
        Set(value As Boolean)
            _ReadOnly = value
            Me.ucProjectInfo.ReadOnly = value
            Me.cmdListDatabaseLayoutControlItem.Visibility = IIf(value = False, DevExpress.XtraLayout.Utils.LayoutVisibility.Never, DevExpress.XtraLayout.Utils.LayoutVisibility.Always)
            Me.cmdTestConfigLayoutControlItem.Visibility = IIf(value = True, DevExpress.XtraLayout.Utils.LayoutVisibility.Never, DevExpress.XtraLayout.Utils.LayoutVisibility.Always)
            Me.cmdCreateProjectLayoutControlItem.Visibility = IIf(value = True, DevExpress.XtraLayout.Utils.LayoutVisibility.Never, DevExpress.XtraLayout.Utils.LayoutVisibility.Always)
        End Set
    End Property

    ''' <summary>
    ''' Unlike LicenseInfo and ProjectInfo, this flag is pushed to the control as soon as it is
    ''' assigned.
    ''' </summary>
    Public Property CreateDatabases As Boolean
        Get
            Return _CreateDatabases
        End Get
        Set(value As Boolean)
            _CreateDatabases = value
            Me.ucProjectInfo.CreateDatabases = value
        End Set
    End Property

    ''' <summary>
    ''' No backing field: the proxy lives only on the control, so reading it returns whatever the
    ''' control currently holds.
    ''' </summary>
    Public Property LicenseServiceProxy As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
        Get
            Return Me.ucProjectInfo.LicenseServiceProxy
        End Get
        Set(value As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy)
            Me.ucProjectInfo.LicenseServiceProxy = value
        End Set
    End Property

    Private Sub xCNC190010_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' bStart limits the setup to the first Load. It is reset before the bEnableEvents check,
        ' so if events were disabled at that moment the setup is skipped and never retried.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                Me.FormNameBarStaticItem.Caption = Me.Name
                Me.UserNameBarStaticItem.Caption = String.Empty
                Try
                    ' A null LicenseInfo leaves the control's own value untouched.
                    If (Not Me.LicenseInfo Is Nothing) Then
                        Me.ucProjectInfo.LicenseInfo = Me.LicenseInfo
                    End If

                    ' With a project, the control is filled from it and bound; without one, the
                    ' control's server information is cleared instead.
                    If (Not Me.ProjectInfo Is Nothing) Then
                        Me.ucProjectInfo.ProjectInfo = Me.ProjectInfo
                        Me.ucProjectInfo.BindControls()
                    Else
                        Me.ucProjectInfo.ClearServerInfo()
                    End If
                Catch ex As Exception
                    MessageBox.Show(String.Format("Program not configure properly. a problem arise when loading the project information. {0}", ex.Message))
                Finally
                    Me.SetProgramMessage(String.Empty)
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    Private Sub cmdListDatabase_Click(sender As Object, e As EventArgs) Handles cmdListDatabase.Click
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Me.SetProgramMessage("Listing actual server databases. Please wait ...")
                ' ValidateExistingProject returns True when it finds the project or similar ones,
                ' and the message points to the log for details; a False result shows nothing from
                ' this form.
                If (Me.ucProjectInfo.ValidateExistingProject(Me.ProjectInfo)) Then
                    MessageBox.Show("The project already exist and/or there exist similar projects. Refer to the log file for more information.", "Project Validations", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("Project information not loaded. a problem arise when loading the similar project information. {0}", ex.Message))
            Finally
                Me.SetProgramMessage(String.Empty)
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub cmdTestConfig_Click(sender As Object, e As EventArgs) Handles cmdTestConfig.Click
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Only success is reported here; a False result shows no message from this form.
                If (Me.ucProjectInfo.ValidateActualConfiguration() = True) Then
                    MessageBox.Show("Configuration is ok.", "Project Validations", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("Configuration not verified, a problem arise when loading the similar project information. {0}", ex.Message))
            Finally
                Me.SetProgramMessage(String.Empty)
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub cmdCreateProject_Click(sender As Object, e As EventArgs) Handles cmdCreateProject.Click
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                If (Me.ucProjectInfo.CreateProject()) Then
                    MessageBox.Show("Project created successfully.", "Project Creation", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Setting DialogResult to OK tells a caller that the project was created. On
                    ' False or an exception, the form stays open so the user can retry.
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("Project not created, a problem arise when saving the project information. {0}", ex.Message))
            Finally
                Me.SetProgramMessage(String.Empty)
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Always returns True. LicenseInfo must be set first, otherwise reading SerialKey raises a
    ''' NullReferenceException.
    ''' </summary>
    Public Function SuggestDatabaseNames() As Boolean
        Me.ucProjectInfo.SuggestDatabaseNames(Me.LicenseInfo.SerialKey)
        Return True
    End Function

    ''' <summary>
    ''' Passes the control's result through unchanged.
    ''' </summary>
    Public Function GetNewProjectDefaultDatabase() As Boolean
        Return Me.ucProjectInfo.GetNewProjectDefaultDatabase()
    End Function

End Class
End Namespace
