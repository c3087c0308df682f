' A ribbon form that puts the selected project's configuration name in its title and passes the
' project and license proxy through to an embedded satellite-install user control. A one-time
' setup runs on activation, and a toolbar button opens a modal products dialog and then asks the
' hosting form to close. Both handlers clear the shared bEnableEvents flag to block re-entry, show
' a wait cursor, and restore both in Finally.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.Common
Imports DevExpress.XtraBars
Imports DevExpress.Utils
Imports DevExpress.XtraBars.Ribbon

Namespace Forms
''' <summary>
'''  Form to manage the products of the selected project
''' </summary>
Partial Public Class xCNC100013
Inherits eBookGeneralRibbonForm

#Region "Private variables"

    Private m_oGridCheckMarksSelection As GridCheckMarksSelection

    ''' <summary>
    ''' Selected project from parent
    ''' </summary>
    Private m_oProject As CLS_ProjectInfo

#End Region

#Region "Public properties"

    ''' <summary>
    ''' Gets or sets the selected project to run
    ''' </summary>
    Public Property Project() As CLS_ProjectInfo
        Get
            Return m_oProject
        End Get
        Set(ByVal value As CLS_ProjectInfo)
            ' Assigning here also pushes the project to the embedded control so the two stay in
            ' step, but the getter reads only this field.
            m_oProject = value
            ' Para actualizar el proyecto
            Me.InstallSatellitesXtraUserControl1.Project = value
        End Set
    End Property

    ''' <summary>
    ''' There is no backing field, so reads and writes go straight to the embedded control.
    ''' </summary>
    Public Property LicenseServiceProxy As CLS_LicenseServiceProxy
        Get
            Return Me.InstallSatellitesXtraUserControl1.LicenseServiceProxy
        End Get
        Set(value As CLS_LicenseServiceProxy)
            Me.InstallSatellitesXtraUserControl1.LicenseServiceProxy = value
        End Set
    End Property


#End Region

#Region "Constructor"

#End Region

#Region "Public events"

#End Region

#Region "Individual WorkOrder functions"

#Region "Form functions"

    ''' <summary>
    ''' Executed when this frm is loaded
    ''' </summary>
    ''' <param name="sender">reference to object that invokes this function</param>
    ''' <param name="e">Event arguments</param>
    Private Sub xCNC100013_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        ' Activated fires whenever the form regains focus, and bStart limits the setup to the
        ' first activation. It is cleared before bEnableEvents is tested, so if events are
        ' disabled at that moment the setup is skipped and never retried.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                Try
                    ' Set the form name
                    Me.Text = cModulo

                    'Set the program and user name
                    Me.FormNameBarStaticItem.Caption = Me.Name
                    Me.UserNameBarStaticItem.Caption = String.Empty

                    ' With no project assigned, the title stays as cModulo alone.
                    If Project IsNot Nothing Then
                        Me.Text &= String.Format(" - Proyecto: {0}", Project.ConfigurationName)
                    End If

                Catch oError As Exception
                    ' A failure is logged and shown, but the form stays open.
                    Dim sMessage As String = String.Format("xCNC100013 form could not be loaded." + vbNewLine + vbNewLine + "The following error ocurred." + vbNewLine + "{0}", oError.Message)
                    CLS_EventLog.WriteToEventLog(sMessage, EVENT_SOURCE, EventLogEntryType.Error, EVENT_LOGNAME)
                    MessageBox.Show(sMessage)
                Finally
                    'Clean The program message
                    Me.SetProgramMessage(String.Empty)
                    ' This runs even after an error, so later events are not left blocked.
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If

    End Sub


#End Region

#Region "Toolbar Buttons"

    Private Sub BarButtonItem1_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem1.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Using disposes the dialog once ShowDialog returns.
                Using frm = New xProducts()
                    frm.EstuderMainForm = Me.FindForm()
                    frm.ShowDialog(Me.FindForm())
                    Try
                        ' Late binding through CObj lets any host with a CloseForm method be
                        ' closed. It runs whatever result the dialog returns, and if the host has
                        ' no such method, the empty Catch ignores the error.
                        CObj(Me.FindForm()).CloseForm()
                    Catch

                    End Try
                End Using
            Catch oError As Exception
                MessageBox.Show(String.Format("no to refresh could not be completed." & vbNewLine & vbNewLine & "The following error ocurred:" & vbNewLine & "{0}", oError.Message))
            Finally
                Me.SetProgramMessage(String.Empty)
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

#End Region

#End Region

End Class
End Namespace
