Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports DevExpress.XtraSplashScreen
Imports Microsoft.SqlServer.Management.Smo

Namespace Controls
Partial Public Class CreateProjectXtraUserControl

  ''' <summary>
  ''' Holds the business object that ValidateExistingProject delegates to; it stays Nothing until
  ''' the Load handler creates it, so that method can only be used after the control has loaded.
  ''' </summary>
  Private _ReadOnly As Boolean = True
  Private objLicense As LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_License
  Private objProject As LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
  ''' <summary>
  ''' Set only by AskReferenceSerialKey, and only after the user confirms a valid key in its dialog.
  ''' CreateProject reads it afterwards to decide whether to register an extra satellite serial key.
  ''' It is reset to empty at the start of every AskReferenceSerialKey call.
  ''' </summary>
  Private AdditionalSerialKey As String = String.Empty
  ''' <summary>
  ''' Raised only by FindAndInstallingSQLExpress, after the installer has run from either the
  ''' existing file or the downloaded one. It is not raised when the user declines the installation
  ''' or when an existing server is found.
  ''' </summary>
  Public Event ActionComplited(ByVal Sender As Object, ByVal e As EventArgs)
  ''' <summary>
  ''' The setter enables or disables all three database-creation check boxes together. The getter
  ''' reads only the Pass check box, so it reports the shared state only while the three are kept in
  ''' step through this property.
  ''' </summary>
  Public Property AllowSelectDatabaseCreation() As Boolean
    Get
      Return Me.CreatePassDatabaseCheckEdit.Enabled
    End Get
    Set(ByVal Value As Boolean)
      Me.CreatePassDatabaseCheckEdit.Enabled = Value
      Me.CreateEstuderDatabaseCheckEdit.Enabled = Value
      Me.CreateeBookDatabaseCheckEdit.Enabled = Value
    End Set
  End Property
  ''' <summary>
  ''' Same pattern as AllowSelectDatabaseCreation: writing sets all three check boxes, reading
  ''' reports only the Pass one. CreateProject and the validation read each box separately, so
  ''' setting one box directly leaves this getter out of step.
  ''' </summary>
  Public Property CreateDatabases() As Boolean
    Get
      Return Me.CreatePassDatabaseCheckEdit.Checked
    End Get
    Set(ByVal Value As Boolean)
      Me.CreatePassDatabaseCheckEdit.Checked = Value
      Me.CreateEstuderDatabaseCheckEdit.Checked = Value
      Me.CreateeBookDatabaseCheckEdit.Checked = Value
    End Set
  End Property
  ''' <summary>
  ''' Must be assigned before validation or project creation. SerialKey is used to list existing
  ''' projects and to name databases, and Id must be greater than zero for
  ''' GetProjectConfigurationObject to build a configuration. On load, the fields are bound only
  ''' when a serial key is present.
  ''' </summary>
  Public Property LicenseInfo() As CLS_LicenseInfo

  ''' <summary>
  ''' Filled by GetProjectConfigurationObject, which reuses an existing instance rather than
  ''' replacing it. Read by BindControls to fill the fields, and by CreateProject for the Id used
  ''' when registering satellites.
  ''' </summary>
  Public Property ProjectInfo() As CLS_ProjectInfo

  ''' <summary>
  ''' Reading reports only the project name editor's state, while writing goes through SetReadOnly,
  ''' which switches every editor and check box at once.
  ''' </summary>
  Public Property [ReadOnly]() As Boolean
    Get
      Return Me.ProjectNameTextEdit.Properties.ReadOnly
    End Get
    Set(ByVal Value As Boolean)
      Me.SetReadOnly(Value)
    End Set
  End Property

  Private _LicenseServiceProxy As CLS_LicenseServiceProxy

  ''' <summary>
  ''' Service proxy used for the existing-project list, the default connection info, satellite
  ''' registration and project creation or copying. Nearly every operation here dereferences it, so
  ''' it must be set before any of them run.
  ''' </summary>
  Public Property LicenseServiceProxy() As CLS_LicenseServiceProxy
    Get
      Return _LicenseServiceProxy
    End Get
    Set(ByVal Value As CLS_LicenseServiceProxy)
      _LicenseServiceProxy = Value
    End Set
  End Property

  ''' <summary>
  ''' The getter reads Visible while the setter writes the layout Visibility. Visible can still read
  ''' False while the group is set to Always but its parent is hidden.
  ''' </summary>
  Public Property ShowProjectInfo() As Boolean
    Get
      Return Me.AsignLicenseWithProjectLayoutControlGroup.Visible
    End Get
    Set(ByVal Value As Boolean)
      If Value Then
        Me.AsignLicenseWithProjectLayoutControlGroup.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
      Else
        Me.AsignLicenseWithProjectLayoutControlGroup.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
      End If
    End Set
  End Property

  ''' <summary>
  ''' Builds the three database names as the first four characters of the serial key, then a fixed
  ''' infix, then four random digits. Example: key "ABCD-77" with digits 7,0,3,9 gives ABCDPass7039,
  ''' ABCDEstuder7039 and ABCDeBook7039. All three names share one digit suffix. A key shorter than
  ''' four characters, or Nothing, raises an exception that is shown in a message box instead of
  ''' being thrown.
  ''' </summary>
  Public Sub SuggestDatabaseNames(ByVal LicenseSerialKey As String)
    Try
      Dim DatabaseNameGenerator As String = String.Empty
      Dim DatabaseNameMaker As String
      Dim SumCharsValue As Integer = 0
      Dim Cadena() As Char = LicenseSerialKey
      For count As Integer = 0 To LicenseSerialKey.Length - 1
        SumCharsValue += Asc(Cadena(count))
      Next
      ' Seeded from the current millisecond (0 to 999), so two calls within the same millisecond
      ' value produce the same four digits.
      Dim rnd As Random = New Random(Now.Millisecond)
      ' Each draw is 0 to 9 because the upper bound of Next is exclusive, giving exactly four
      ' characters of digits.
      For count As Integer = 1 To 4
        DatabaseNameGenerator += CStr(rnd.Next(0, 10))
      Next
      Cadena = LicenseSerialKey.ToCharArray(0, 4)
      DatabaseNameMaker = LicenseSerialKey.Substring(0, 4)
      Me.PassDatabaseTextEdit.Text = [String].Format("{0}Pass{1}", _
                                                       DatabaseNameMaker, _
                                                       DatabaseNameGenerator)
      Me.EstuderDatabaseTextEdit.Text = [String].Format("{0}Estuder{1}", _
                                                       DatabaseNameMaker, _
                                                       DatabaseNameGenerator)
      Me.eBookDatabaseTextEdit.Text = [String].Format("{0}eBook{1}", _
                                                       DatabaseNameMaker, _
                                                       DatabaseNameGenerator)
    Catch ex As Exception
      MessageBox.Show([String].Format("SuggestDatabaseNames {0}", ex.Message))
    End Try
  End Sub

  ''' <summary>
  ''' Copies the server, user and password returned by the proxy into the editors. A Nothing result
  ''' leaves the editors unchanged and still returns True. Any exception is swallowed and the
  ''' function falls through, returning the Boolean default False.
  ''' </summary>
  Public Function GetNewProjectDefaultDatabase() As Boolean
    Try
      Dim ConnectionInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo = Me.LicenseServiceProxy.GetMinetraConnectionInfo()
      If Not ConnectionInfo Is Nothing Then
        Me.ServerTextEdit.Text = ConnectionInfo.Server
        Me.UserNameTextEdit.Text = ConnectionInfo.UserName
        Me.PasswordTextEdit.Text = ConnectionInfo.Password
      End If

      Return True
    Catch ex As Exception

    End Try
  End Function

  ''' <summary>
  ''' The service returns encrypted connection values, and each is passed through
  ''' CLS_Encryption.Decrypt before display. The Using block disposes the client even when a call
  ''' fails. Exceptions are not caught and propagate to the caller.
  ''' </summary>
  Public Function GetZalrevikConnectionInfo() As Boolean
    Using Svc As New ZalrevikService.ServiceClient
      Dim cnxInfo As ZalrevikService.ConnectionInfo = Svc.GetZalrevikConnectionInfo
      Me.ServerTextEdit.Text = CLS_Encryption.Decrypt(cnxInfo.Server)
      Me.UserNameTextEdit.Text = CLS_Encryption.Decrypt(cnxInfo.Login)
      Me.PasswordTextEdit.Text = CLS_Encryption.Decrypt(cnxInfo.Password)
    End Using
    Return True
  End Function

  ''' <summary>
  ''' Fills fixed connection values for a local named SQL Express instance with SQL authentication.
  ''' It is used as the default on load and when the selector falls to its default case.
  ''' </summary>
  Public Function GetSQLExpressConnectionInfo() As Boolean
    Me.ServerTextEdit.Text = "(LOCAL)\SQLEXPRESS"
    Me.UserNameTextEdit.Text = "sa"
    Me.PasswordTextEdit.Text = "cons"
    Return True
  End Function

  ''' <summary>
  ''' Hides the three connection rows together with their spacer item so the layout collapses
  ''' cleanly. ShowConnectionControls reverses exactly these four items.
  ''' </summary>
  Public Function HideConnectionControls() As Boolean
    Me.ServerTextEdit_LayoutItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
    Me.UserNameTextEdit_LayoutItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
    Me.PasswordTextEdit_LayoutItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
    Me.EmptySpaceItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
    Return True
  End Function

  Public Function ShowConnectionControls() As Boolean
    Me.ServerTextEdit_LayoutItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
    Me.UserNameTextEdit_LayoutItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
    Me.PasswordTextEdit_LayoutItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
    Me.EmptySpaceItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
    Return True
  End Function

  ''' <summary>
  ''' Empties the connection editors so that values from a previous source do not linger when the
  ''' selector switches source.
  ''' </summary>
  Public Function ClearServerInfo() As Boolean
    Me.ServerTextEdit.Text = String.Empty
    Me.UserNameTextEdit.Text = String.Empty
    Me.PasswordTextEdit.Text = String.Empty
    Return True
  End Function


  ''' <summary>
  ''' Either returns True or throws an Exception whose message is meant for the user; callers rely
  ''' on the throw rather than a False result. Order: name and code uniqueness first, then required
  ''' fields, then live server checks.
  ''' </summary>
  Public Function ValidateActualConfiguration() As Boolean
    If ValidateProjectNameAndCode() Then
      If Me.LicenseInfo Is Nothing Then
        Throw New Exception("La varible LicenseInfo no puede ser Nulo")
      End If

      If String.IsNullOrEmpty(Me.LicenseInfo.SerialKey) Then
        Throw New Exception("La Variable Serial Key de Licencia no pueda ser Vacio o Nulo")
      End If
      If Me.ServerTextEdit.Text.Trim = String.Empty Then
        Throw New Exception("El nombre del Servidor no puede quedar vacio")
      End If
      ' When the Windows-authentication check box is ticked, user name and password are not
      ' required; that check box also clears and disables them.
      If Me.CreeteThisProjectOnServicesLockSerialLayoutControlItem.Checked = False Then
        If Me.UserNameTextEdit.Text.Trim = String.Empty Then
          Throw New Exception("El nombre de Usuario no puede quedar vacio")
        End If
        If Me.PasswordTextEdit.Text.Trim = String.Empty Then
          Throw New Exception("La Clave del Servidor no puede quedar vacio")
        End If
      End If
      If Me.PassDatabaseTextEdit.Text.Trim = String.Empty Then
        Throw New Exception("El nombre de la nueva Base de Datos HK no puede quedar vacio")
      End If
      If Me.EstuderDatabaseTextEdit.Text.Trim = String.Empty Then
        Throw New Exception("El nombre de la nueva Base de Datos Estuder no puede quedar vacio")
      End If

      If Me.eBookDatabaseTextEdit.Text.Trim = String.Empty Then
        Throw New Exception("El nombre de la nueva Base de Datos eBook no puede quedar vacio")
      End If

      'Validar si existe la conexion:
      If Me.CreeteThisProjectOnServicesLockSerialLayoutControlItem.Checked Then
        ' The per-database checks run only when connecting to master succeeds. If this check
        ' returns False without throwing, they are all skipped and the method still returns True.
        If SqlHelper.VerifyDatabaseConnectionWithWindowsAuth(Me.ServerTextEdit.Text.Trim, "master") Then
          Dim Exist As Boolean = False
          If Me.CreatePassDatabaseCheckEdit.Checked Then
            Try
              Exist = SqlHelper.VerifyDatabaseConnectionWithWindowsAuth( _
                        Me.ServerTextEdit.Text.Trim, Me.PassDatabaseTextEdit.Text.Trim)
            Catch
              Exist = False
            End Try
            If Exist Then
              Throw New Exception([String].Format("La conexión con la base de datos [{0}] ya esta tomada. No puede seguir el proceso de creación de Proyectos.", Me.PassDatabaseTextEdit.Text.Trim))
            End If
          Else
            Try
              Exist = SqlHelper.VerifyDatabaseConnectionWithWindowsAuth( _
                        Me.ServerTextEdit.Text.Trim, Me.PassDatabaseTextEdit.Text.Trim)
            Catch
              Throw New Exception([String].Format("No Existe la conexión a una Base de Datos [{0}]. No puede seguir el proceso de creación de Proyectos.", Me.PassDatabaseTextEdit.Text.Trim))
            End Try
          End If

          If Me.CreateEstuderDatabaseCheckEdit.Checked Then
            Try
              Exist = SqlHelper.VerifyDatabaseConnectionWithWindowsAuth( _
                        Me.ServerTextEdit.Text.Trim, Me.EstuderDatabaseTextEdit.Text.Trim)
            Catch
              Exist = False
            End Try
            If Exist Then
              Throw New Exception([String].Format("La conexión con la base de datos [{0}] ya esta tomada. No puede seguir el proceso de creación de Proyectos.", Me.EstuderDatabaseTextEdit.Text.Trim))
            End If
          Else
            Try
              Exist = SqlHelper.VerifyDatabaseConnectionWithWindowsAuth( _
                        Me.ServerTextEdit.Text.Trim, Me.EstuderDatabaseTextEdit.Text.Trim)
            Catch
              Throw New Exception([String].Format("No Existe la conexión a una Base de Datos [{0}]. No puede seguir el proceso de creación de Proyectos.", Me.EstuderDatabaseTextEdit.Text.Trim))
            End Try
          End If

          If Me.CreateeBookDatabaseCheckEdit.Checked Then
            Try
              Exist = SqlHelper.VerifyDatabaseConnectionWithWindowsAuth( _
                        Me.ServerTextEdit.Text.Trim, Me.eBookDatabaseTextEdit.Text.Trim)
            Catch
              Exist = False
            End Try
            If Exist Then
              Throw New Exception([String].Format("La conexión con la base de datos [{0}] ya esta tomada. No puede seguir el proceso de creación de Proyectos.", Me.eBookDatabaseTextEdit.Text.Trim))
            End If
          Else
            Try
              Exist = SqlHelper.VerifyDatabaseConnectionWithWindowsAuth( _
                        Me.ServerTextEdit.Text.Trim, Me.eBookDatabaseTextEdit.Text.Trim)
            Catch
              Throw New Exception([String].Format("No Existe la conexión a una Base de Datos [{0}]. No puede seguir el proceso de creación de Proyectos.", Me.eBookDatabaseTextEdit.Text.Trim))
            End Try
          End If
        End If
      Else
        ' Same rules as the Windows-authentication branch above, but connecting with the typed
        ' user name and password.
        If SqlHelper.VerifyDatabaseConnection(Me.ServerTextEdit.Text.Trim, _
                                              Me.UserNameTextEdit.Text.Trim, _
                                              Me.PasswordTextEdit.Text.Trim, "master") Then
          Dim Exist As Boolean = False
          If Me.CreatePassDatabaseCheckEdit.Checked Then
            Try
              Exist = SqlHelper.VerifyDatabaseConnection(Me.ServerTextEdit.Text.Trim, Me.UserNameTextEdit.Text.Trim, Me.PasswordTextEdit.Text.Trim, Me.PassDatabaseTextEdit.Text.Trim)
            Catch
              Exist = False
            End Try
            If Exist Then
              Throw New Exception([String].Format("La conexión con la base de datos [{0}] ya esta tomada. No puede seguir el proceso de creación de Proyectos.", Me.PassDatabaseTextEdit.Text.Trim))
            End If
          Else
            Try
              Exist = SqlHelper.VerifyDatabaseConnection(Me.ServerTextEdit.Text.Trim, Me.UserNameTextEdit.Text.Trim, Me.PasswordTextEdit.Text.Trim, Me.PassDatabaseTextEdit.Text.Trim)
            Catch
              Throw New Exception([String].Format("No Existe la conexión a una Base de Datos [{0}]. No puede seguir el proceso de creación de Proyectos.", Me.PassDatabaseTextEdit.Text.Trim))
            End Try

          End If

          If Me.CreateEstuderDatabaseCheckEdit.Checked Then
            Try
              Exist = SqlHelper.VerifyDatabaseConnection(Me.ServerTextEdit.Text.Trim, Me.UserNameTextEdit.Text.Trim, Me.PasswordTextEdit.Text.Trim, Me.EstuderDatabaseTextEdit.Text.Trim)
            Catch
              Exist = False
            End Try
            If Exist Then
              Throw New Exception([String].Format("La conexión con la base de datos [{0}] ya esta tomada. No puede seguir el proceso de creación de Proyectos.", Me.EstuderDatabaseTextEdit.Text.Trim))
            End If
          Else
            Try
              Exist = SqlHelper.VerifyDatabaseConnection(Me.ServerTextEdit.Text.Trim, Me.UserNameTextEdit.Text.Trim, Me.PasswordTextEdit.Text.Trim, Me.EstuderDatabaseTextEdit.Text.Trim)
            Catch
              Throw New Exception([String].Format("No Existe la conexión a una Base de Datos [{0}]. No puede seguir el proceso de creación de Proyectos.", Me.EstuderDatabaseTextEdit.Text.Trim))
            End Try

          End If


          If Me.CreateeBookDatabaseCheckEdit.Checked Then
            Try
              Exist = SqlHelper.VerifyDatabaseConnection(Me.ServerTextEdit.Text.Trim, Me.UserNameTextEdit.Text.Trim, Me.PasswordTextEdit.Text.Trim, Me.eBookDatabaseTextEdit.Text.Trim)
            Catch
              Exist = False
            End Try
            If Exist Then
              Throw New Exception([String].Format("La conexión con la base de datos [{0}] ya esta tomada. No puede seguir el proceso de creación de Proyectos.", Me.eBookDatabaseTextEdit.Text.Trim))
            End If
          Else
            Try
              Exist = SqlHelper.VerifyDatabaseConnection(Me.ServerTextEdit.Text.Trim, Me.UserNameTextEdit.Text.Trim, Me.PasswordTextEdit.Text.Trim, Me.eBookDatabaseTextEdit.Text.Trim)
            Catch
              Throw New Exception([String].Format("No Existe la conexión a una Base de Datos [{0}]. No puede seguir el proceso de creación de Proyectos.", Me.eBookDatabaseTextEdit.Text.Trim))
            End Try

          End If
        End If
      End If


      Return True
    End If
  End Function

  ''' <summary>
  ''' Both name and code are required. Each existing project for the license serial key is compared
  ''' case-insensitively (the third argument of String.Compare), so "Demo" collides with "DEMO". A
  ''' Nothing or empty project list passes. This method returns True or throws and never returns
  ''' False.
  ''' </summary>
  Public Function ValidateProjectNameAndCode() As Boolean
    If Me.ProjectNameTextEdit.Text.Trim = String.Empty Then
      Throw New Exception("El nombre del Proyecto es requerido para generar la Nueva Configuración")
    End If
    If Me.ProjectCodeTextEdit.Text.Trim = String.Empty Then
      Throw New Exception("El Código del Proyecto es requerido para generar la Nueva Configuración")
    End If
    ' LicenseInfo is dereferenced here, so it must already be set; this call also needs
    ' LicenseServiceProxy.
    Dim MyProjectList As List(Of CLS_ProjectInfo) = Me.LicenseServiceProxy.GetProjects(LicenseInfo.SerialKey)

    If Not MyProjectList Is Nothing AndAlso MyProjectList.Count > 0 Then
      For Each ProjectInfo As CLS_ProjectInfo In MyProjectList
        If String.Compare(ProjectInfo.ConfigurationName, Me.ProjectNameTextEdit.Text.Trim, True) = 0 Then
          Throw New Exception("Ya Existe una Configuración con ese nombre")
        End If
        If String.Compare(ProjectInfo.ProjectKey, Me.ProjectCodeTextEdit.Text.Trim, True) = 0 Then
          Throw New Exception("Ya Existe una Configuración con ese código")
        End If
      Next
    End If
    Return True
  End Function

  ''' <summary>
  ''' Delegates to the business object created in Load, checking the connections stored in the given
  ''' project's configuration.
  ''' </summary>
  Public Function ValidateExistingProject(ByVal ProjectInfo As CLS_ProjectInfo) As Boolean
    Return objProject.VerifyConnectionToProjectDatabases(ProjectInfo)
  End Function

  ''' <summary>
  ''' Copies the shared server, user and password into each of the three database groups (Pass,
  ''' Estuder, eBook), paired with each group's own database name. Fields not set here, such as Id,
  ''' keep their values from an existing ProjectInfo. Any error, including the missing-license case,
  ''' is logged to the console and rethrown as a new Exception with a prefixed message.
  ''' </summary>
  Public Function GetProjectConfigurationObject() As CLS_ProjectInfo
    Try
      If Me.ProjectInfo Is Nothing Then Me.ProjectInfo = New CLS_ProjectInfo
      ' An Id of zero or less means no license record is attached, which leads to the exception
      ' below.
      If Me.LicenseInfo.Id > 0 Then

        With Me.ProjectInfo
          .ClientId = Me.LicenseInfo.ClientId
          .ConfigurationName = Me.ProjectNameTextEdit.Text.Trim
          .CreationDate = Now
          .EbookDatabase = Me.eBookDatabaseTextEdit.Text.Trim
          .EbookPassword = Me.PasswordTextEdit.Text.Trim
          .EbookServer = Me.ServerTextEdit.Text.Trim
          .EbookUser = Me.UserNameTextEdit.Text.Trim
          .EstuderDatabase = Me.EstuderDatabaseTextEdit.Text.Trim
          .EstuderPassword = Me.PasswordTextEdit.Text.Trim
          .EstuderServer = Me.ServerTextEdit.Text.Trim
          .EstuderUser = Me.UserNameTextEdit.Text.Trim
          .Exe_Version = "5.2.2.6"   ' File Version 
          .IdSerial = Me.LicenseInfo.Id
          .LicenseObjectId = Me.LicenseInfo.LicenseKey
          .LicenseSerial = Me.LicenseInfo.SerialKey
          .PasswordDatabase = Me.PassDatabaseTextEdit.Text.Trim
          .PasswordPassword = Me.PasswordTextEdit.Text.Trim
          .PasswordServer = Me.ServerTextEdit.Text.Trim
          .PasswordUser = Me.UserNameTextEdit.Text.Trim
          .ProjectKey = Me.ProjectCodeTextEdit.Text.Trim
        End With
      Else
        Throw New Exception("No existe el objeto de licencia asociado al proyecto.")
      End If

      Return Me.ProjectInfo
    Catch ex As Exception
      Dim Message As String = [String].Format("No se ha podido crear la configuración del proyecto.{0}", ex.Message)
      Console.WriteLine(Message)
      Throw New Exception(Message)
    End Try
  End Function

  ''' <summary>
  ''' Fills the editors from ProjectInfo. Server, user and password come from the Password* fields
  ''' only, because the three groups share them. An empty user name implies Windows authentication,
  ''' so that check box is ticked. Returns False when ProjectInfo is Nothing or when an error is
  ''' shown.
  ''' </summary>
  Public Function BindControls() As Boolean
    Try
      If Not Me.ProjectInfo Is Nothing Then
        Me.ProjectNameTextEdit.Text = Me.ProjectInfo.ConfigurationName
        Me.ServerTextEdit.Text = Me.ProjectInfo.PasswordServer
        Me.ProjectCodeTextEdit.Text = Me.ProjectInfo.ProjectKey
        Me.UserNameTextEdit.Text = Me.ProjectInfo.PasswordUser
        Me.PasswordTextEdit.Text = Me.ProjectInfo.PasswordPassword
        Me.PassDatabaseTextEdit.Text = Me.ProjectInfo.PasswordDatabase
        Me.EstuderDatabaseTextEdit.Text = Me.ProjectInfo.EstuderDatabase
        Me.eBookDatabaseTextEdit.Text = Me.ProjectInfo.EbookDatabase
        If Me.UserNameTextEdit.Text = String.Empty Then
          ' Ticking the box also fires its CheckedChanged handler, which disables and clears the
          ' user and password editors.
          Me.CreeteThisProjectOnServicesLockSerialLayoutControlItem.Checked = True
        End If
        Return True
      End If
    Catch ex As Exception
      MessageBox.Show(ex.Message)
    End Try
  End Function

  ''' <summary>
  ''' Applies the same read-only flag to all eight editors and all three creation check boxes. The
  ''' ReadOnly property reads back only the project name editor.
  ''' </summary>
  Private Function SetReadOnly(ByVal IsReadOnly As Boolean) As Boolean
    Try
      Me.ProjectNameTextEdit.Properties.ReadOnly = IsReadOnly
      Me.ProjectCodeTextEdit.Properties.ReadOnly = IsReadOnly
      Me.ServerTextEdit.Properties.ReadOnly = IsReadOnly
      Me.UserNameTextEdit.Properties.ReadOnly = IsReadOnly
      Me.PasswordTextEdit.Properties.ReadOnly = IsReadOnly
      Me.eBookDatabaseTextEdit.Properties.ReadOnly = IsReadOnly
      Me.PassDatabaseTextEdit.Properties.ReadOnly = IsReadOnly
      Me.EstuderDatabaseTextEdit.Properties.ReadOnly = IsReadOnly
      Me.CreateeBookDatabaseCheckEdit.Properties.ReadOnly = IsReadOnly
      Me.CreatePassDatabaseCheckEdit.Properties.ReadOnly = IsReadOnly
      Me.CreateEstuderDatabaseCheckEdit.Properties.ReadOnly = IsReadOnly
    Catch ex As Exception
      MessageBox.Show(ex.Message)
    End Try
  End Function

  ''' <summary>
  ''' Validation throws on any problem, so creation starts only with a complete and unique
  ''' configuration. ProjectInfo is rebuilt from the editors, then the business layer creates the
  ''' databases, reporting to a progress form bound to its ProgressTable. Satellite registration
  ''' follows only for a local server. Returns True whenever nothing throws.
  ''' </summary>
  Public Function CreateProject() As Boolean
    Dim objProjectBal As New LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project
    If Me.ValidateActualConfiguration() Then
      Me.ProjectInfo = Me.GetProjectConfigurationObject()
      Using ProgressForm As New xFrmProgress(objProjectBal.ProgressTable)
        ProgressForm.ProgressBarControl1.Properties.Maximum = 100
        ProgressForm.Show(Me.FindForm)
        ' Lets the progress form paint before the blocking CreateProject call occupies the UI
        ' thread.
        Application.DoEvents()
        objProjectBal.CreateProject(Me.LicenseInfo, _
                              Me.ProjectInfo, Me.CreatePassDatabaseCheckEdit.Checked, _
                              Me.CreateEstuderDatabaseCheckEdit.Checked, _
                              Me.CreateeBookDatabaseCheckEdit.Checked, Me.LicenseServiceProxy, Me.CreeteThisProjectOnServicesLockSerialLayoutControlItem.Checked)
        ProgressForm.Close()
      End Using
      ' Only "LocalHost" or "." (case-insensitive) count as local here; "(LOCAL)\SQLEXPRESS" does
      ' not match, so no satellite is registered for it.
      If String.Compare(Me.ServerTextEdit.Text.Trim, "LocalHost", True) = 0 OrElse _
         String.Compare(Me.ServerTextEdit.Text.Trim, ".", True) = 0 Then
        ' Registration happens both through the service proxy, keyed by the project Id, and
        ' through the local CLS_SatelliteBAL. The additional serial key is sent to both only when
        ' AskReferenceSerialKey stored one.
        Me.LicenseServiceProxy.RegisterSatellite(Me.ProjectInfo.Id, "{0}@{1}")
        If Not String.IsNullOrEmpty(Me.AdditionalSerialKey) Then
          Me.LicenseServiceProxy.RegisterSatelliteSerialKey(Me.ProjectInfo.Id, "{0}@{1}", Me.AdditionalSerialKey)
        End If

        Dim SatelliteBal As New CLS_SatelliteBAL
        SatelliteBal.RegisterSatellite("{0}@{1}", String.Empty)
        If Not String.IsNullOrEmpty(Me.AdditionalSerialKey) Then
          SatelliteBal.RegisterSatelliteSerialKey("{0}@{1}", Me.AdditionalSerialKey)
        End If

      End If
    End If

    Return True
  End Function

  ''' <summary>
  ''' Asks for a reference serial key only when the server is local, using the same test as
  ''' CreateProject. The key is kept only when the dialog returns OK and its validation control
  ''' reports IsValid; otherwise AdditionalSerialKey stays empty.
  ''' </summary>
  Private Sub AskReferenceSerialKey()
    Me.AdditionalSerialKey = String.Empty
    If String.Compare(ServerTextEdit.Text.Trim, "LocalHost", True) = 0 OrElse _
    String.Compare(ServerTextEdit.Text.Trim, ".", True) = 0 Then
      Using mYfRM As New Forms.xCNC250010 With {.LicenseServiceProxy = Me.LicenseServiceProxy}
        If mYfRM.ShowDialog(Me.FindForm()) = DialogResult.OK Then
          If mYfRM.ValidateSatelliteSerialKeyXtraUserControl1.IsValid Then
            Me.AdditionalSerialKey = mYfRM.SerialKey

          End If
        End If
      End Using
    End If
  End Sub

  ''' <summary>
  ''' Validates and rebuilds ProjectInfo just like CreateProject, then copies the source project
  ''' into the new configuration and returns the business layer's integer result. The progress
  ''' maximum is 15 rather than 100, and the form is shown without an owner.
  ''' </summary>
  Public Function CopyProject(ByVal SourceProjectInfo As CLS_ProjectInfo) As Integer
    Dim ObjProjectBal As New LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project
    If Me.ValidateActualConfiguration() Then
      Me.ProjectInfo = Me.GetProjectConfigurationObject()
      Using prog As New xFrmProgress(ObjProjectBal.ProgressTable)
        prog.ProgressBarControl1.Properties.Maximum = 15
        prog.Show()
        Application.DoEvents()
        Dim Resultado As Integer = ObjProjectBal.CopyProject(Me.LicenseInfo, _
                            SourceProjectInfo, _
                            Me.ProjectInfo, Me.LicenseServiceProxy, Me.CreeteThisProjectOnServicesLockSerialLayoutControlItem.Checked)
        prog.Close()
        Return Resultado
      End Using

    End If
  End Function

  ''' <summary>
  ''' Looks for a local SQL Server first. If one is found, its name is shown and returned, and no
  ''' installation happens. Otherwise it offers to install and returns Nothing. Errors are logged to
  ''' the console and rethrown as a new Exception with the same message.
  ''' </summary>
  Public Function DownLoadSqlExpress() As String
    Try
      Me.SplashScreenManager1.ShowWaitForm()
      Me.SplashScreenManager1.SetWaitFormCaption("Instaladores en el Sitio")
      SetDescriptionProgress("Buscando información sobre la instalación")
      ' The True argument makes SMO enumerate only servers on the local machine. The first column
      ' of the first row is taken as the instance name.
      Dim dt As DataTable = SmoApplication.EnumAvailableSqlServers(True)
      If Not dt Is Nothing AndAlso dt.Rows.Count <> 0 Then
        Dim mySqlDir As String = dt.Rows(0).Item(0).ToString()
        MessageBox.Show([String].Format("Sql Server - Express ya está instalado en http://{0}", mySqlDir), "Instaladores en el Sitio", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Me.SplashScreenManager1.CloseWaitForm()
        Return mySqlDir
      End If
      FindAndInstallingSQLExpress()
      Me.SplashScreenManager1.CloseWaitForm()
      Return Nothing
    Catch ex As Exception
      Dim Message As String = ex.Message
      Console.WriteLine([String].Format("{0}{1}", "Problema descargando Instaladores en el Sitio", Message))
      Throw New Exception(Message)
    End Try
  End Function

  ''' <summary>
  ''' Chooses the prerequisites folder and installer file by operating-system bitness, returning
  ''' them under the keys "url" and "runnable" that FindAndInstallingSQLExpress reads. Both entries
  ''' are formatted with the same base pattern, one with the folder name and one with the installer
  ''' file name.
  ''' </summary>
  Private Function GetSqlStrings() As Hashtable
    Try
      Dim ht As New Hashtable
      SetDescriptionProgress("Buscando información sobre la instalación")
      Dim InstallerOs As String
      Dim InstallerRunnable As String
      If Environment.Is64BitOperatingSystem Then

        InstallerOs = "Prerrequisites_x64"
        InstallerRunnable = "SQLEXPRESS_x64.exe"
      Else
        InstallerOs = "Prerrequisites_x86"
        InstallerRunnable = "SQLEXPRESS.exe"
      End If
      ht.Add("url", [String].Format("https://www.installers.example/Prerrequisites/{0}/", InstallerOs))
      ht.Add("runnable", [String].Format("https://www.installers.example/Prerrequisites/{0}/", InstallerRunnable))
      Return ht
    Catch ex As Exception
      Throw New Exception([String].Format("Error: {0}", ex.Message))
    End Try
  End Function

  ''' <summary>
  ''' Starts the installer from the application startup folder, without the shell, and blocks the UI
  ''' thread until it exits. Any failure is rethrown with an installation-error prefix.
  ''' </summary>
  Private Sub RunningBatFile(ByVal FileName As String)
    Try
      SetDescriptionProgress("Buscando Acta")

      Dim SQLInstaller As New Process
      Dim SQLInstallerInfo As New ProcessStartInfo
      Dim TemporalPath As String = [String].Format("{0}\{1}", Application.StartupPath, FileName)
      Dim RunTime As String = GetArguments(FileName)
      SQLInstallerInfo.FileName = TemporalPath
      SQLInstallerInfo.Arguments = RunTime
      SQLInstallerInfo.UseShellExecute = False
      SQLInstaller.StartInfo = SQLInstallerInfo
      SQLInstaller.Start()
      SQLInstaller.WaitForExit()
    Catch ex As Exception
      Throw New Exception([String].Format("Error en la instalación: {0}", ex.Message))
    End Try

  End Sub

  ''' <summary>
  ''' Example: a file name of setup.exe gives "/C setup.exe /PQ /qb /IACCEPTSQLSERVERLICENSETERMS".
  ''' The last switch accepts the SQL Server license terms so setup can run unattended.
  ''' </summary>
  Private Function GetArguments(ByVal FileName As String) As String
    Return [String].Format("/C {0}", FileName) & " /PQ /qb /IACCEPTSQLSERVERLICENSETERMS"
  End Function

  ''' <summary>
  ''' Writes to the splash screen's wait form, so it must only be called while that form is open, as
  ''' in DownLoadSqlExpress.
  ''' </summary>
  Private Sub SetDescriptionProgress(ByVal Message As String)
    Me.SplashScreenManager1.SetWaitFormDescription(Message)
  End Sub

  ''' <summary>
  ''' Runs only when both the download location and the file name are non-empty, and only after the
  ''' user answers Yes. An installer already in the startup folder is run directly. Otherwise it is
  ''' downloaded first and then run. ActionComplited is raised after either path.
  ''' </summary>
  Private Sub FindAndInstallingSQLExpress()
    Me.SplashScreenManager1.SetWaitFormDescription("Buscando información sobre la instalación")
    Dim DownLoadUrl As String = String.Empty
    Dim FileName As String = String.Empty
    Dim htb As Hashtable = GetSqlStrings()
    DownLoadUrl = CStr(htb("url"))
    FileName = CStr(htb("runnable"))
    If Not String.IsNullOrEmpty(FileName) AndAlso Not String.IsNullOrEmpty(DownLoadUrl) Then


      If MessageBox.Show("Desea Instalar SQL Express.", "Instaladores en el Sitio", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then

        If System.IO.File.Exists([String].Format("{0}\{1}", Application.StartupPath, FileName)) Then
          Me.SplashScreenManager1.SetWaitFormCaption("Running Installer")
          RunningBatFile(FileName)
        Else

          Dim myDownLoader As Net.WebClient = New Net.WebClient
          Me.SplashScreenManager1.SetWaitFormCaption("Descargando información")
          SetDescriptionProgress([String].Format("Se procede a descargar: {0}", FileName))
          ' A relative target path saves the file to the process's current directory, while
          ' RunningBatFile looks in the startup folder.
          myDownLoader.DownloadFile(DownLoadUrl, FileName)
          RunningBatFile(FileName)
        End If
        RaiseEvent ActionComplited(Me, New System.EventArgs)

      End If

    End If
  End Sub

  ''' <summary>
  ''' Index 1 takes the default connection from the license service after confirmation and hides the
  ''' connection rows. Answering No leaves everything unchanged. Index 2 loads decrypted values from
  ''' the web service, hides the rows and asks for a reference key. Any other index shows the rows
  ''' with the local SQL Express defaults.
  ''' </summary>
  Private Sub selectiveDatabaseCreation_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles selectiveDatabaseCreation.SelectedIndexChanged
    Select Case selectiveDatabaseCreation.SelectedIndex
      Case 1

        If MessageBox.Show([String].Format("¿Desea crear las Bases de Datos en el servidor {0}?", "LocalHost"), "Configurar proyecto", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then

          Me.GetNewProjectDefaultDatabase()
          Me.HideConnectionControls()
        End If
      Case 2
        Me.ClearServerInfo()
        Me.GetZalrevikConnectionInfo()
        Me.HideConnectionControls()
        AskReferenceSerialKey()
      Case Else
        Me.ShowConnectionControls()
        Me.ClearServerInfo()
        Me.GetSQLExpressConnectionInfo()
    End Select
  End Sub

  ''' <summary>
  ''' Creates the business objects before anything can use them, and binds an existing project only
  ''' when the license has a serial key. GetSQLExpressConnectionInfo runs after BindControls, so the
  ''' server, user and password editors end up holding the local defaults rather than the bound
  ''' values.
  ''' </summary>
  Private Sub CreateProjectXtraUserControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    Me.objLicense = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_License
    Me.objProject = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
    If Not Me.LicenseInfo Is Nothing AndAlso Not String.IsNullOrEmpty(Me.LicenseInfo.SerialKey) Then
      Me.BindControls()
    End If
    Me.GetSQLExpressConnectionInfo()
    ' Focuses the project name when it is visible, otherwise the password editor.
    If Me.ProjectNameTextEdit.Visible Then
      Me.ProjectNameTextEdit.Focus()
    Else
      Me.PasswordTextEdit.Focus()
    End If
  End Sub

  ''' <summary>
  ''' Ticking the box switches validation to Windows authentication. The user name and password
  ''' editors are cleared and disabled so that no stale credentials are copied into the
  ''' configuration. Unticking re-enables them but does not restore their old text.
  ''' </summary>
  Private Sub CreeteThisProjectOnServicesLockSerialLayoutControlItem_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CreeteThisProjectOnServicesLockSerialLayoutControlItem.CheckedChanged
    If Me.CreeteThisProjectOnServicesLockSerialLayoutControlItem.Checked Then
      Me.UserNameTextEdit.Enabled = False
      Me.PasswordTextEdit.Enabled = False
      Me.UserNameTextEdit.Text = String.Empty
      Me.PasswordTextEdit.Text = String.Empty
    Else
      Me.UserNameTextEdit.Enabled = True
      Me.PasswordTextEdit.Enabled = True
    End If
  End Sub

End Class
End Namespace
