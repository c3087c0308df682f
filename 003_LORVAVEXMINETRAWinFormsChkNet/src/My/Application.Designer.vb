' The start of Chk_Net (My.Application, MyType WindowsForms): the licence activation dialog first; when it is accepted,
' the administrator's security-code dialog if the licence has a security code; then the project manager window.
Namespace My

    Partial Friend Class MyApplication

        Private Licencia As Forms.xCNC140010

        Protected Overrides Function OnInitialize(ByVal commandLineArgs As System.Collections.ObjectModel.ReadOnlyCollection(Of String)) As Boolean
            Licencia = New Forms.xCNC140010
            Return MyBase.OnInitialize(commandLineArgs) AndAlso Licencia.ShowDialog() = DialogResult.OK
        End Function

        Protected Overrides Sub OnCreateMainForm()
            Dim Admin As New Forms.xCNC160010 With {.LicenseInfo = Licencia.LicenseInfo, .LicenseServiceProxy = Licencia.LicenseServiceProxy}
            If Not String.IsNullOrEmpty(Licencia.LicenseInfo.SecurityCode) Then Admin.ShowDialog()
            ' With no DbMinetra connection yet (ConfigCorp.xml, which the wizard writes), the administrator first runs the DbMinetra
            ' setup wizard; the project manager opens after it.
            If IO.File.Exists(LORVAVEX.PROCNASA.GLOBAL.CONFIG_CORP.FileName) Then LORVAVEX.PROCNASA.GLOBAL.CONFIG_CORP.Read()
            If Admin.AdminHasBeenValidated AndAlso String.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG_CORP.DbMinetraServer) Then
                Call New Forms.xCNC300010 With {.LicenseInfo = Licencia.LicenseInfo, .LicenseServiceProxy = Licencia.LicenseServiceProxy}.ShowDialog()
            End If
            Me.MainForm = New Forms.xCNC180010 With {.LicenseInfo = Licencia.LicenseInfo, .UserLogin = Licencia.UserLogin,
                                                     .LicenseServiceProxy = Licencia.LicenseServiceProxy, .AdminMode = Admin.AdminHasBeenValidated}
        End Sub

    End Class

End Namespace
