' Dialog that takes a choice from a radio group and, when the second option is selected, needs the
' embedded serial-key control to validate before it closes with OK. LicenseServiceProxy and
' SerialKey pass straight through to that control. Load reads LimitarDemo once, so it must be set
' before the form is shown. EsValida reports failure by throwing, and Accept's catch shows that
' message.
Namespace Forms
Public Class xCNC250010

#Region " Propiedades "

    Public Property LicenseServiceProxy() As LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
        Get
            Return ValidateSatelliteSerialKeyXtraUserControl1.LicenseServiceProxy
        End Get
        Set(ByVal value As LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy)
            ValidateSatelliteSerialKeyXtraUserControl1.LicenseServiceProxy = value
        End Set
    End Property

    Public Property SerialKey() As String
        Get
            Return ValidateSatelliteSerialKeyXtraUserControl1.SerialKey
        End Get
        Set(ByVal value As String)
            ValidateSatelliteSerialKeyXtraUserControl1.SerialKey = value
        End Set
    End Property

    ''' <summary>
    ''' Read only during the first Load, so changing it afterwards does not affect the radio group.
    ''' </summary>
    Private _LimitarDemo As Boolean
    Public Property LimitarDemo() As Boolean
        Get
            Return _LimitarDemo
        End Get
        Set(ByVal value As Boolean)
            _LimitarDemo = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Index 0 disables the key control so its contents are not required, and index 1 enables it
    ''' for entry.
    ''' </summary>
    Private Sub RadioGroup1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioGroup1.SelectedIndexChanged
        Select Case RadioGroup1.SelectedIndex
            Case 0
                ValidateSatelliteSerialKeyXtraUserControl1.Enabled = False
            Case 1
                ValidateSatelliteSerialKeyXtraUserControl1.Enabled = True
        End Select
    End Sub

    ''' <summary>
    ''' The bEnableEvents guard ignores clicks made while a validation is already running, and
    ''' Finally restores it and clears the message.
    ''' </summary>
    Private Sub AcceptSimpleButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptSimpleButton.Click
        ' Si enableEvents =false retorno.
        If Not bEnableEvents Then Return
        ' Deshabilito los eventos del form
        bEnableEvents = False
        Try
            SetProgramMessage("Validando... Por favor espere.")

            ' On failure EsValida throws instead of returning False, so DialogResult stays unset
            ' and the form remains open.
            If EsValida() Then
                DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            SetProgramMessage(String.Empty)
            Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    Private Sub xCNC250010_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'Si bStart = false retorno
        If Not bStart Then Return
        bStart = False
        Cursor = Cursors.WaitCursor
        ' Inicializo el nombre del form
        FormNameBarStaticItem.Caption = Me.Name


        ' Si enableEvents =false retorno.
        If Not bEnableEvents Then Return
        ' Deshabilito los eventos del form
        bEnableEvents = False
        Try
            ' Disabling option 0 and selecting index 1 means Accept will always need a valid key.
            If LimitarDemo Then
                RadioGroup1.Properties.Items(0).Enabled = False
                RadioGroup1.SelectedIndex = 1
            End If

            SetProgramMessage("Validando... Por favor espere.")
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            SetProgramMessage(String.Empty)
            Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    ''' <summary>
    ''' Only index 1 checks the key control, and any other index, including -1 with nothing
    ''' selected, returns True.
    ''' </summary>
    Private Function EsValida() As Boolean
        Dim op As Integer = RadioGroup1.SelectedIndex
        Select Case op
            Case 1
                If Not ValidateSatelliteSerialKeyXtraUserControl1.IsValid Then
                    Throw New Exception("No ha ingresado (o se ha pasado vencida) la clave de activación válida." & vbCrLf & _
             "Para continuar deberá ingresar la clave o bien iniciar un periodo demo.")
                End If
        End Select
        Return True
    End Function

End Class
End Namespace
