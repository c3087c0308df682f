' Shows a form where security information for a product license is entered through a hosted
' security-code control and saved. The caller supplies the license info and the web-service proxy
' before showing the form. The license info is kept in a field and also pushed into the control,
' while the proxy lives only on the control. Accept asks the control to save. Only a successful
' save closes the form with an OK result.
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources

Namespace Forms
Public Class xCNC200010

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

            ' The value is forwarded on every set, so a later assignment also reaches the control.
            Me.SecurityCodeXtraUserControl1.LicenseInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Proxy: Required for the web service.
    ''' </summary>
    Public Property LicenseServiceProxy() As CLS_LicenseServiceProxy
        Get
            ' There is no backing field here; reads and writes go straight to the control's own
            ' property.
            Return Me.SecurityCodeXtraUserControl1.LicenseServiceProxy
        End Get
        Set(ByVal value As CLS_LicenseServiceProxy)
            Me.SecurityCodeXtraUserControl1.LicenseServiceProxy = value
        End Set
    End Property

#End Region 'Properties

#Region "Event Handlers"

    Private Sub FormLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Load work runs only while bStart is set, and it is cleared immediately.
        If bStart Then
            bStart = False

            ' bEnableEvents acts as a busy flag. It is cleared while work runs and restored in
            ' Finally, so a handler that fires meanwhile does nothing.
            If bEnableEvents Then
                bEnableEvents = False
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

                Me.FormNameBarStaticItem.Caption = Me.Name
                Me.UserNameBarStaticItem.Caption = String.Empty

                Try

                Finally
                    ' The Finally block clears the status message and restores the flag and cursor
                    ' on every path.
                    Me.SetProgramMessage(String.Empty)

                    bEnableEvents = True
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                End Try
            End If
        End If
    End Sub

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                Me.SetProgramMessage(Msg1)

                ' If SaveSecurityInfo returns False, the form stays open and DialogResult is left
                ' unchanged, so the user can retry.
                If Me.SecurityCodeXtraUserControl1.SaveSecurityInfo() Then
                    MessageBox.Show(Msg2, strInfo, MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                End If

            Catch ex As Exception
                ' An exception is reported through the formatted message and leaves the form open.
                MessageBox.Show(String.Format(Errors.exMessage, ex.Message))
            Finally
                Me.SetProgramMessage(String.Empty)

                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

#End Region 'Event Handlers

#Region "Fields"

    Private m_LicenseInfo As CLS_LicenseInfo

#End Region 'Fields

End Class 'xCNC200010
End Namespace
