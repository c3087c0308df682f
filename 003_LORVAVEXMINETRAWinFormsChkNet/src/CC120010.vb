' Lets a user type a 19-character key, looks up its license through CLS_LicenseServiceProxy and,
' when one is found, shows a grid of that license's projects with detail fields bound to the same
' list. The save button stores the focused project's Id in SelectedProject and closes the form
' with DialogResult OK. Each handler checks and clears the shared bEnableEvents flag and restores
' it, with the default cursor, in its Finally block.
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects

Public Class CC120010

#Region " Class level declarations "

    ''' <summary>
    ''' Project Value
    ''' </summary>
    ''' <remarks></remarks>
    Private intProject As Integer

#End Region

#Region " PROPERTIES "

    ''' <summary>
    ''' Selected project
    ''' </summary>
    ''' <remarks></remarks>
    Public Property SelectedProject() As Integer
        Get
            Return intProject
        End Get
        Set(ByVal value As Integer)
            ' Set only by the save handler, just before DialogResult becomes OK; if the form
            ' closes any other way, the value stays as it was, which is 0 for a new form.
            intProject = value
        End Set
    End Property

#End Region

#Region " CONTROL METHODS "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' On Activated
    ''' </summary>
    ''' <param name="e">Event Args</param>
    ''' <remarks></remarks>
    Private Sub CC120010_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Clearing bStart on the first pass makes the setup below run once, although Activated
        ' fires each time the form regains focus.
        If bStart Then
            bStart = False
            ' While bEnableEvents is False, the other handlers in this form, which all test it
            ' first, ignore events raised by changes made here.
            If Me.bEnableEvents Then
                Me.bEnableEvents = False
                Cursor = Cursors.WaitCursor
                Try 'to show the form
                    Me.StatusMinetraXtraStatusBar.FormName = Me.Name
                    Me.slkUserName.Properties.Mask.UseMaskAsDisplayFormat = True
                Catch ex As Exception
                    System.Windows.Forms.MessageBox.Show(String.Format("Error al abrir el formulario: {0}", ex.Message))
                Finally
                    'Release the screen.
                    Me.SetProgramMessage(String.Empty)
                    Me.bEnableEvents = True
                    Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

#End Region

#Region " SERVICE METHODS "

    ''' <summary>
    ''' On TextChanged
    ''' </summary>
    ''' <param name="e">Event Args.</param>
    ''' <remarks></remarks>
    Private Sub slkUsername_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles slkUserName.TextChanged
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try 'to validate the user
                ' The length is tested on the raw text, before Trim. Typing the 18th character
                ' keeps the project panel hidden, the 19th starts the lookup, and a 20th hides the
                ' panel again.
                If slkUserName.Text.Length = 19 Then
                    Me.SetProgramMessage("Validando usuario...")
                    Dim service As New CLS_LicenseServiceProxy
                    Dim license As CLS_LicenseInfo = service.GetLicense(slkUserName.Text.Trim())
                    ' If no license comes back, the panel is hidden and the grid keeps whatever
                    ' list it held before.
                    If license IsNot Nothing Then
                        Me.LayoutControlItem1.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
                        Dim list As List(Of CLS_ProjectInfo) = service.GetProjects(license.SerialKey)
                        ' The grid takes the list even when it is Nothing. The detail fields are
                        ' rebound only for a real list.
                        Me.gridControlProject.DataSource = list
                        If list IsNot Nothing Then
                            'Cuenta
                            Me.DataBindControl(Me.slkField1, "Text", list, "Address")
                            Me.DataBindControl(Me.slkField2, "Text", list, "City")
                            Me.DataBindControl(Me.slkField3, "Text", list, "Phone")
                            Me.DataBindControl(Me.slkField5, "Text", list, "Contact")
                            Me.DataBindControl(Me.slkField6, "Text", list, "OfficePhone")
                            Me.DataBindControl(Me.slkField7, "Text", list, "Fax")
                            Me.DataBindControl(Me.slkField4, "Text", list, "Mobile")
                        End If
                    Else
                        Me.LayoutControlItem1.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
                    End If
                Else
                    Me.LayoutControlItem1.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
                End If
            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show(String.Format("Error al validar el usuario: {0}", ex.Message))
            Finally
                'Release the screen.
                Me.SetProgramMessage(String.Empty)
                Me.bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' On Item clicked
    ''' </summary>
    ''' <param name="e">Event Args.</param>
    ''' <remarks></remarks>
    Private Sub btnSaveData_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnSaveData.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try 'to return the selected project
                ' Saving needs a data source, at least one row and a focused row. Otherwise
                ' nothing happens and the dialog stays open.
                If Me.gridControlProject.DataSource IsNot Nothing AndAlso Me.gridViewProject.RowCount > 0 AndAlso Me.gridViewProject.GetFocusedRow IsNot Nothing Then
                    Me.SelectedProject = TryCast(Me.gridViewProject.GetFocusedRow, CLS_ProjectInfo).Id
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    Me.Close()
                End If
            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show(String.Format("Error al guardar los cambios: {0}", ex.Message))
            Finally
                'Release the screen.
                Me.SetProgramMessage(String.Empty)
                Me.bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Data bind control
    ''' </summary>
    ''' <param name="control">Control.</param>
    ''' <param name="property">Property.</param>
    ''' <param name="source">Source.</param>
    ''' <param name="member">Member.</param>
    ''' <remarks></remarks>
    Private Sub DataBindControl(control As System.Windows.Forms.Control, ByVal [property] As String, source As Object, member As String)
        Try 'to get clean the control
            ' Bindings are cleared first because Add throws when the same property is already
            ' bound, which would happen on every repeated lookup. The Count check only skips
            ' clearing an empty collection.
            If control.DataBindings.Count > 0 Then
                control.DataBindings.Clear()
            End If
            control.DataBindings.Add([property], source, member)
        Catch ex As Exception
            ' The error is shown here rather than rethrown, so one failed binding doesn't stop the
            ' caller from binding the remaining fields.
            System.Windows.Forms.MessageBox.Show(String.Format("Error al enlazar el control: {0}", ex.Message))
        End Try
    End Sub

#End Region

End Class
