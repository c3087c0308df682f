' Gates administrator access by comparing a typed security code with the code held in the
' caller-supplied LicenseInfo, and from a link opens the xCNC170010 dialog with the same license
' objects. Each handler checks and clears bEnableEvents before working and restores it in Finally,
' so a second click during work is ignored. The caller must set LicenseInfo before showing the
' form, then reads AdminHasBeenValidated after it closes.
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer

Namespace Forms
Public Class xCNC160010
    Inherits eBookGeneralRibbonForm
#Region "Properties"
    ''' <summary>
    ''' Becomes True only after a matching code. A failed attempt sets it back to False.
    ''' </summary>
    Public Property AdminHasBeenValidated As Boolean
    Public Property LicenseInfo As CLS_LicenseInfo
    ''' <summary>
    ''' Not used by this form itself; it is only handed on to xCNC170010.
    ''' </summary>
    Public Property LicenseServiceProxy As CLS_LicenseServiceProxy
#End Region
#Region "Events"
#Region "Form Events"
    Private Sub xCNC160010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' bStart makes the setup run on the first load only.
        If bStart Then
            'One time start...
            bStart = False
            If bEnableEvents Then
                'Disable events until finished...
                bEnableEvents = False

                Me.Cursor = Cursors.WaitCursor
                FormNameBarStaticItem.Caption = Me.Name

                ' The Try is empty, so the Finally block only clears the message and restores
                ' events and the cursor.
                Try
                Finally
                    'Program is finished...
                    SetProgramMessage(String.Empty)

                    'Enable events...
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

#End Region

#Region "Button Events"

    Private Sub lnkOpen_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkOpen.LinkClicked
        If bEnableEvents Then
            'Disable events until finished...
            bEnableEvents = False

            Me.Cursor = Cursors.WaitCursor
            Try
                ' Using disposes the child form once ShowDialog returns, whether or not it threw.
                Using newform As New xCNC170010 With {.LicenseInfo = Me.LicenseInfo, .LicenseServiceProxy = LicenseServiceProxy}
                    newform.ShowDialog(Me)

                End Using
            Catch ex As Exception
                MessageBox.Show(String.Format("Error:{0}", ex.Message))
            Finally
                'Program is finished...
                SetProgramMessage(String.Empty)

                'Enable events...
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If

    End Sub
    ''' <summary>
    ''' The comparison is case-sensitive, and only the typed text is trimmed. For example, "Ab12 "
    ''' matches a stored "Ab12", but "ab12" does not. With no LicenseInfo, every attempt fails.
    ''' </summary>
    Private Sub btnLogon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLogon.Click
        If bEnableEvents Then
            'Disable events until finished...
            bEnableEvents = False

            Me.Cursor = Cursors.WaitCursor
            Try
                'Program Running...
                SetProgramMessage("Verifying Administrator Password...")
                'Validate...
                If LicenseInfo IsNot Nothing AndAlso
                     String.Compare(LicenseInfo.SecurityCode, txtPassword.Text.Trim, False) = 0 Then

                    'Worked...

                    AdminHasBeenValidated = True
                    ' Setting OK lets a modal caller see success from ShowDialog's return value.
                    Me.DialogResult = DialogResult.OK
                    Me.Close()
                Else
                    MessageBox.Show("Invalid Security Code Entered")
                    txtPassword.Focus()
                    ' The wrong entry is selected so that typing replaces it.
                    txtPassword.SelectAll()
                    AdminHasBeenValidated = False
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("An error has occurred while attempting to change the password:{0}", ex.Message))
            Finally
                'Program is finished...
                SetProgramMessage(String.Empty)

                'Enable events...
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If


    End Sub


    ''' <summary>
    ''' Wired to btnEnterLicense. It closes without changing AdminHasBeenValidated.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEnterLicense.Click
        Me.Close()
    End Sub
#End Region

#End Region

End Class
End Namespace
