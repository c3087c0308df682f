' Reports on the installation's environment and keeps its product catalogue in step with a remote
' SOAP product service. Shared helpers check connectivity, backup permission, whether the database
' is local, and the sizes of three databases and their backups. Every service call builds its own
' `Service` proxy with an `AuthSoapHd` header from the two shared credential fields. Product lists
' from the service are copied into `CLS_ProductoSatelliteInfo` objects and saved through
' `CLS_ProductoSatelliteBAL`, or turned into a sorted `DataTable` for display.
' `DeleteProductoByWs` combines several service lookups to find the local files that only an old
' product version uses, and removes them.
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.ProductsService
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess.SqlHelper
Imports LORVAVEX.PROCNASA.GLOBAL
Imports System.Text
Imports System.Text.RegularExpressions


Namespace Classes
Public Class CLS_ProductsProcess

    ''' <summary>
    ''' Shared fields are set once, when the class is first used, and every service call reuses
    ''' them. They are decrypted here and encrypted again with `CLS_Encryption.Encrypt` before each
    ''' call is sent.
    ''' </summary>
    Private Shared sUser As String = CLS_Encryption.AES256_Decrypt("ENCRYPTED_SERVICE_USER_PLACEHOLDER")
    Private Shared sPwd As String = CLS_Encryption.AES256_Decrypt("ENCRYPTED_SERVICE_PASSWORD_PLACEHOLDER")

    'Verifica si hay una conexión a internet
    Public Shared Function IsConectedToInternet() As Boolean
        ' Only DNS name resolution is tested. A host that resolves gives True, and any exception
        ' from the lookup gives False; no connection is opened.
        Dim result As Boolean
        Try
            System.Net.Dns.GetHostEntry("www.vendor-site.example")
            result = True
        Catch
            result = False
        End Try
        Return result
    End Function

    'Verifica si el usuario de la BD tiene permisos para realizar backups
    Public Shared Function HasBackupPermission() As Boolean
        Try
            Dim Data As DataTable = ExecuteDatatable("USP_HasBackupPermission",
                                                     CONFIG.SystemConnectionString)
            ' Permission is inferred from the result shape alone: any returned row counts as
            ' granted, and a null or empty table counts as denied.
            If Data IsNot Nothing AndAlso Data.Rows.Count > 0 Then
                Return True
            End If

            Return False

        Catch ex As System.Exception
            Throw New Exception(String.Format("No fue posible validar permisos de backup a la base de datos. Detalle: {0}", ex.Message))
        End Try
    End Function

    'Verifica si la BD esta en un servidor o local
    Public Shared Function IsLocalDB() As Boolean
        Try
            Dim DataResul As Object = ExecuteScalar("USP_Is_Local_DB",
                                                     CONFIG.SystemConnectionString)
            If DataResul Is Nothing Then Return False

            ' The scalar goes through string and Int16 before Boolean, so any nonzero number maps
            ' to True: "1" gives True and "0" gives False. Text that is not numeric throws and is
            ' wrapped below.
            Return Convert.ToBoolean(Convert.ToInt16(DataResul.ToString))

        Catch ex As System.Exception
            Throw New Exception(String.Format("No fue posible validar si la BD es local o en servidor. Detalle: {0}", ex.Message))
        End Try
    End Function

    'verifica el tamaño de la BD
    Public Shared Function CheckSizeDB_InMB() As Double
        Try
            ' Calculating & returning SQL Database Size 
            Dim strQuery As New StringBuilder

            Dim Data As Integer
            Dim DataPass As Integer
            Dim DataEstuder As Integer

            ' The pattern takes the first run of word characters that is directly followed by a
            ' semicolon. For "database=SysDb;server=..." it yields "SysDb". The same extraction is
            ' repeated for the other two connection strings.
            Dim DB As String = Regex.Match(CONFIG.SystemConnectionString, "(\w+){1}(?=;)").Value.Replace("database=", String.Empty)
            Dim DB_Pass As String = Regex.Match(CONFIG.PassConnectionString, "(\w+){1}(?=;)").Value.Replace("database=", String.Empty)
            Dim DB_Estuder As String = Regex.Match(CONFIG.EstuderConnectionString, "(\w+){1}(?=;)").Value.Replace("database=", String.Empty)
            strQuery.AppendLine("SELECT  ")
            ' `sys.database_files.size` counts 8 KB pages, so multiplying by 8 and dividing by
            ' 1024 gives megabytes. For example, 1280 pages * 8 / 1024 = 10 MB. BIGINT avoids
            ' overflow before the sum.
            strQuery.AppendLine("SUM(CAST(size AS BIGINT) * 8.0 / 1024   )")
            strQuery.AppendLine("FROM ")
            ' The database name is spliced into a three-part name, so one connection on the system
            ' database can read the file sizes of any database on the same server.
            strQuery.AppendFormat("[{0}].sys.database_files ", DB)
            strQuery.AppendLine(";")
            strQuery.AppendLine(String.Empty)
            ' `Convert.ToInt32` rounds the decimal MB sum to the nearest whole number. Each of the
            ' three totals therefore loses its fractional part before they are added.
            Data = Convert.ToInt32(ExecuteScalar(strQuery.ToString, CONFIG.SystemConnectionString))

            ' Define a StringBuilder for Pass
            Dim strQueryPass As New StringBuilder("SELECT  ")
            strQueryPass.AppendLine()
            strQueryPass.AppendLine("SUM(CAST(size AS BIGINT) * 8.0 / 1024   )")
            strQueryPass.AppendLine("FROM ")
            strQueryPass.AppendFormat("[{0}].sys.database_files ", DB_Pass)
            strQueryPass.AppendLine(";")
            strQueryPass.AppendLine(String.Empty)
            ' This query and the Estuder query below also run on `SystemConnectionString`; only
            ' the bracketed database name differs.
            DataPass = Convert.ToInt32(ExecuteScalar(strQueryPass.ToString, CONFIG.SystemConnectionString))

            'Define a StringBuilder for Estuder
            Dim strQueryEstuder As New StringBuilder("SELECT  ")
            strQueryEstuder.AppendLine()
            strQueryEstuder.AppendLine("SUM(CAST(size AS BIGINT) * 8.0 / 1024   )")
            strQueryEstuder.AppendLine("FROM ")
            strQueryEstuder.AppendFormat("[{0}].sys.database_files ", DB_Estuder)
            strQueryEstuder.AppendLine(";")
            strQueryEstuder.AppendLine(String.Empty)
            DataEstuder = Convert.ToInt32(ExecuteScalar(strQueryEstuder.ToString, CONFIG.SystemConnectionString))

            Return Data + DataEstuder + DataPass

        Catch ex As System.Exception
            Throw New Exception(String.Format("No fue posible validar el tamaño de las BDs. Detalle: {0}", ex.Message))
        End Try
    End Function

    'verifica el tamaño de la BD
    Public Shared Function CheckSizeDB_InGB() As Double

        ' Delegates to `CheckSizeDB`, so the result is a whole number widened to Double.
        Return CheckSizeDB()

    End Function

    'verifica el tamaño de la BD
    Public Shared Function CheckSizeDB_InTB() As Double

        ' Two divisions by 1024 turn the MB total into TB. For example, 2,097,152 MB gives 2.
        Return CheckSizeDB_InMB() / 1024 / 1024

    End Function

    'verifica el tamaño de la BD
    Public Shared Function CheckSizeDB() As Integer
        Try
            ' `CInt` rounds to the nearest integer, with ties going to even. For example, 1536 MB
            ' / 1024 = 1.5 gives 2, and 2560 MB / 1024 = 2.5 also gives 2.
            Return CInt(CheckSizeDB_InMB() / 1024)

        Catch ex As System.Exception
            Throw New Exception(String.Format("No fue posible validar el tamaño de las BDs. Detalle: {0}", ex.Message))
        End Try
    End Function

    'verifica el tamaño de la Backup
    Public Shared Function CheckSizeBackupDB_InMB() As Double

        Try
            Dim Sys_BD, Estuder_BD, Pass_BD As Double
            Dim Data As DataSet
            Dim htable As New Hashtable
            ' The same parameter table is reused for all three calls; each call runs the procedure
            ' on a different database connection with a 90-second timeout.
            htable.Add("@BackupType", "1")
            Data = GetDataSetFromStoredProcedure("USP_CheckSizeBackup", htable, CONFIG.SystemConnectionString, 90)
            Sys_BD = Convert.ToDouble(Regex.Match(Data.Tables(1)(0)("LastBackupSize"), "[\d,\.]+").Value)
            Data = GetDataSetFromStoredProcedure("USP_CheckSizeBackup", htable, CONFIG.EstuderConnectionString, 90)
            Estuder_BD = Convert.ToDouble(Regex.Match(Data.Tables(1)(0)("LastBackupSize").ToString, "[\d,\.]+").Value)
            Data = GetDataSetFromStoredProcedure("USP_CheckSizeBackup", htable, CONFIG.PassConnectionString, 90)
            Pass_BD = Convert.ToDouble(Regex.Match(Data.Tables(1)(0)("LastBackupSize").ToString, "[\d,\.]+").Value)
            ' The three backup sizes are added, divided by 1024 and rounded to two decimals. For
            ' example, 1024 + 512 + 512 = 2048 gives 2.
            Return Math.Round(((Sys_BD + Estuder_BD + Pass_BD) / 1024), 2)

        Catch ex As Exception
            Throw New Exception(String.Format("No fue posible validar el tamaño de los Backups. Detalle: {0}", ex.Message))
        End Try
    End Function

    'verifica el tamaño de la Backup
    Public Shared Function CheckSizeBackupDB() As Double
        Try
            ' Divides the result above by 1024 again and rounds a second time to two decimals.
            Return Math.Round(CheckSizeBackupDB_InMB() / 1024, 2)

        Catch ex As Exception
            Throw New Exception(String.Format("No fue posible validar el tamaño de los Backups. Detalle: {0}", ex.Message))
        End Try
    End Function

    Public Shared Function getProductos() As DataTable
        Try
            ' The schema is always built, so callers get these columns even when no products
            ' exist. `ExeFile`, `Installer` and `vAvailable` are never filled here and stay
            ' DBNull.
            Dim dt As New DataTable("ProductosDT")
            dt.Columns.Add("Name", GetType(String))
            dt.Columns.Add("Description", GetType(String))
            dt.Columns.Add("Icon", GetType(Image))
            dt.Columns.Add("Checked", GetType(Boolean))
            dt.Columns.Add("URL", GetType(String))
            dt.Columns.Add("ExeFile", GetType(String))
            dt.Columns.Add("Installer", GetType(String))
            dt.Columns.Add("Updater", GetType(Boolean))
            dt.Columns.Add("Version", GetType(String))
            dt.Columns.Add("vCurrent", GetType(String))
            dt.Columns.Add("vAvailable", GetType(String))

            Dim daoProductos As New CLS_ProductoSatelliteBAL With {.ConnectionString = CONFIG.SystemConnectionString}

            Dim pListaProductos As List(Of CLS_ProductoSatelliteInfo) = daoProductos.GetProductos

            If Not pListaProductos Is Nothing AndAlso pListaProductos.Count > 0 Then

                Dim drt As DataRow

                For Each Producto As CLS_ProductoSatelliteInfo In pListaProductos

                    drt = dt.NewRow
                    drt("Name") = Producto.Name
                    ' `Version` is the file version of the executable found locally, or an empty
                    ' string. `vCurrent` below is the version stored in the database, so the two
                    ' can be compared.
                    drt("Version") = GetAssemblyVersion(Producto.ExeFile)
                    drt("Description") = Producto.Description
                    ' Every row starts unchecked and not flagged for update; selection is left to
                    ' the caller.
                    drt("Checked") = False
                    drt("Updater") = False
                    drt("Icon") = StringToImage(Producto.Icon)
                    drt("URL") = Producto.URL
                    drt("vCurrent") = Producto.Version

                    dt.Rows.Add(drt)

                Next

            End If

            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                ' Sorting through the default view and copying it with `ToTable` gives a new table
                ' in Name order. The original unsorted table is discarded.
                dt.DefaultView.Sort = "Name"
                dt = dt.DefaultView.ToTable()
            End If

            Return dt

        Catch ex As System.Exception
            Throw New Exception(String.Format("No fue posible obtener los productos disponibles para esta instalación. Detalle: {0}", ex.Message))
        End Try
    End Function

    Private Shared Function StringToImage(ByVal base64String As String) As Image
        Try

            ' A null or empty string skips decoding and falls through to return Nothing, leaving
            ' the row without an icon. Invalid base64 throws and is wrapped instead.
            If Not String.IsNullOrEmpty(base64String) Then
                ' Convert base 64 string to array of bytes.  
                Dim ImgBytes As Byte() = Convert.FromBase64String(base64String)

                ' Convert array of bytes to image object.  
                ' The stream stays open for the lifetime of the image, as GDI+ requires.
                Dim ms As New IO.MemoryStream(ImgBytes, 0, ImgBytes.Length)

                Return Image.FromStream(ms, True)
            End If

        Catch ex As System.Exception
            Throw New Exception(String.Format("No fue posible generar el objeto imagen a partir de la cadena base64. Detalle: {0}", ex.Message))
        End Try

        Return Nothing
    End Function

    Public Shared Function GetAssemblyVersion(ByVal AssemblyName As String) As String
        Try

            If Not String.IsNullOrEmpty(AssemblyName) Then

                ' The core library's version is read from the main executable instead. The
                ' comparison ignores case.
                If AssemblyName.ToLower.Equals("chk_net.core.dll") Then
                    AssemblyName = "chk_net.exe"
                End If

                Dim SarviFilesPath As String = Application.StartupPath
                ' Only the application's startup folder is searched. A missing file, or one with
                ' no file version, gives an empty string rather than an error.
                Dim SarviFullName As String = String.Format("{0}\{1}", SarviFilesPath, AssemblyName)

                If (System.IO.File.Exists(SarviFullName)) Then
                    Dim versionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(SarviFullName)
                    Dim Version As String = versionInfo.FileVersion

                    If Not String.IsNullOrEmpty(Version) Then
                        Return Version
                    End If
                End If

            End If

            Return String.Empty

        Catch ex As Exception
            Throw New Exception(String.Format("No fue posible obtener la version del archivo ejecutable. Detalle: {0}", ex.Message))
        End Try
    End Function

    Public Shared Function UpdateTableProducts(ByVal Project As CLS_ProjectInfo) As Boolean
        Dim updated As Boolean = False
        Try

            ' `GetProducts` returns Nothing when the service has no products, so `Count` throws.
            ' The catch turns that, and any other failure, into False.
            Dim Products As List(Of CLS_ProductoSatelliteInfo) = GetProducts(Project)

            If Products.Count > 0 Then
                Dim daoProductos As New CLS_ProductoSatelliteBAL With {.ConnectionString = CONFIG.SystemConnectionString}

                For Each prod As CLS_ProductoSatelliteInfo In Products
                    ' Products are saved one at a time with no rollback. If a later save fails,
                    ' the earlier ones stay written and the method still returns False.
                    daoProductos.SaveByName(prod)
                Next

                updated = True
            End If

        Catch
            updated = False
        End Try

        Return updated
    End Function

    Public Shared Function UpdateVersionsTableProducts(ByVal Project As CLS_ProjectInfo) As Boolean
        Dim updated As Boolean = False
        Try

            ' Same flow as `UpdateTableProducts`, but only name and version come back and only the
            ' version is saved per name.
            Dim Products As List(Of CLS_ProductoSatelliteInfo) = GetLastProducts(Project)

            If Products.Count > 0 Then
                Dim daoProductos As New CLS_ProductoSatelliteBAL With {.ConnectionString = CONFIG.SystemConnectionString}

                For Each prod As CLS_ProductoSatelliteInfo In Products
                    daoProductos.SaveVersionByName(prod)
                Next

                updated = True
            End If

        Catch
            updated = False
        End Try

        Return updated
    End Function

    Public Shared Function GetProducts(ByVal Project As CLS_ProjectInfo) As List(Of CLS_ProductoSatelliteInfo)
        Try
            ' Declared as Object, so `Count` and the loop over the service result below are
            ' resolved late, at run time.
            Dim pListaProductos As Object = New List(Of CLS_ProductoInfo)
            Dim lstProductos As New List(Of CLS_ProductoSatelliteInfo)
            Dim ItemNew As CLS_ProductoSatelliteInfo

            ' The proxy is disposed at the end of the `Using` block. The returned data has already
            ' been copied into `pListaProductos` by then.
            Using ServicioProductos As New Service

                ServicioProductos.AuthSoapHdValue = New AuthSoapHd
                ServicioProductos.AuthSoapHdValue.UserName = CLS_Encryption.Encrypt(sUser)
                ServicioProductos.AuthSoapHdValue.Password = CLS_Encryption.Encrypt(sPwd)
                pListaProductos = ServicioProductos.GetProductos(Project.LicenseSerial, Project.Id)

            End Using

            If Not pListaProductos Is Nothing AndAlso pListaProductos.Count > 0 Then
                For Each item As CLS_ProductoInfo In pListaProductos
                    ItemNew = New CLS_ProductoSatelliteInfo
                    ItemNew.Name = item.Nombre
                    ItemNew.URL = item.URL
                    ItemNew.Version = item.Version
                    ItemNew.Description = item.Descripcion
                    ItemNew.ExeFile = item.EXE
                    ItemNew.Icon = item.ImageBase64
                    lstProductos.Add(ItemNew)
                Next
            End If

            ' An empty result is returned as Nothing rather than as an empty list; callers must
            ' test for Nothing.
            If Not lstProductos Is Nothing AndAlso lstProductos.Count > 0 Then
                Return lstProductos
            End If

            Return Nothing

        Catch ex As Exception
            Throw New Exception(String.Format("No fue posible obtener el listado de productos. Detalle: {0}", ex.Message))
        End Try
    End Function

    Public Shared Function GetLastProducts(ByVal Project As CLS_ProjectInfo) As List(Of CLS_ProductoSatelliteInfo)
        Try
            Dim pListaProductos As Object = New List(Of CLS_ProductoInfo)
            Dim lstProductos As New List(Of CLS_ProductoSatelliteInfo)
            Dim ItemNew As CLS_ProductoSatelliteInfo

            Using ServicioProductos As New Service

                ServicioProductos.AuthSoapHdValue = New AuthSoapHd
                ServicioProductos.AuthSoapHdValue.UserName = CLS_Encryption.Encrypt(sUser)
                ServicioProductos.AuthSoapHdValue.Password = CLS_Encryption.Encrypt(sPwd)
                pListaProductos = ServicioProductos.GetLastProducts(Project.LicenseSerial, Project.Id)

            End Using

            If Not pListaProductos Is Nothing AndAlso pListaProductos.Count > 0 Then
                For Each item As CLS_ProductoInfo In pListaProductos
                    ' Only name and version are copied; the other fields of the service item are
                    ' not needed for a version update.
                    ItemNew = New CLS_ProductoSatelliteInfo With {
                        .Name = item.Nombre,
                        .Version = item.Version
                    }
                    lstProductos.Add(ItemNew)
                Next
            End If

            If Not lstProductos Is Nothing AndAlso lstProductos.Count > 0 Then
                Return lstProductos
            End If

            Return Nothing

        Catch ex As Exception
            Throw New Exception(String.Format("No fue posible obtener el listado de productos. Detalle: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Failures return Nothing by default. Passing True rethrows, which lets `DeleteProductoByWs`
    ''' abort on a failed lookup instead of mistaking it for a product without files.
    ''' </summary>
    Public Shared Function GetURLBySatelliteVersion(ByVal Satellite As String, Version As String, Optional ByVal ThrowOnError As Boolean = False) As CLS_InstalacionInfo
        Try

            Dim InstalacionInfo As CLS_InstalacionInfo

            Using ServicioProductos As New Service

                ServicioProductos.AuthSoapHdValue = New AuthSoapHd
                ServicioProductos.AuthSoapHdValue.UserName = CLS_Encryption.Encrypt(sUser)
                ServicioProductos.AuthSoapHdValue.Password = CLS_Encryption.Encrypt(sPwd)
                InstalacionInfo = ServicioProductos.GetInstalacion(Satellite, Version)

            End Using

            Return InstalacionInfo

        Catch
            If ThrowOnError Then Throw
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Every exception is swallowed here, so Nothing means either "no history" or "call failed".
    ''' </summary>
    Public Shared Function GetVersiones(ByVal Satellite As String, OldVersion As String, NewVersion As String) As CLS_VersionBoletinInfo()
        Try

            Dim HistorialVerInfo As CLS_VersionBoletinInfo()

            Using ServicioProductos As New Service

                ServicioProductos.AuthSoapHdValue = New AuthSoapHd
                ServicioProductos.AuthSoapHdValue.UserName = CLS_Encryption.Encrypt(sUser)
                ServicioProductos.AuthSoapHdValue.Password = CLS_Encryption.Encrypt(sPwd)
                HistorialVerInfo = ServicioProductos.GetHistorialVersiones(Satellite, OldVersion, NewVersion)

            End Using

            Return HistorialVerInfo

        Catch
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Deletes the local files of a product version that no other installed product uses, as listed by the web services
    ''' </summary>
    ''' <param name="programCode">Code of the product</param>
    ''' <param name="version">Version whose files are deleted</param>
    ''' <param name="newVersion">Version that replaces it, if any</param>
    ''' <returns>True if the product had files to check</returns>
    Public Shared Function DeleteProductoByWs(ByVal programCode As String, ByVal version As String, Optional ByVal newVersion As String = "") As Boolean
        Try
            Dim app As String
            Dim appPath As String
            Dim productForDelete As CLS_InstalacionInfo = GetURLBySatelliteVersion(programCode, version)
            Dim productFromEstuder As CLS_InstalacionInfo
            Dim newProductForDelete As CLS_InstalacionInfo
            Dim productForDeleteFiles As CLS_ArchivoInfo()
            Dim productFromEstuderFiles As CLS_ArchivoInfo()
            Dim newProductForDeleteFiles As CLS_ArchivoInfo()

            ' The version of the main executable picks which "EST" installation's files are
            ' protected. If that executable is missing, this throws and the method returns False.
            Dim productForDeleteVersion As String = FileVersionInfo.GetVersionInfo(IO.Path.Combine(Application.StartupPath, "chk_net.exe")).FileVersion
            ' With `ThrowOnError` True, a service failure here ends the whole method in the catch
            ' below before anything is deleted.
            productFromEstuder = GetURLBySatelliteVersion("EST", productForDeleteVersion, True)

            'Se obtiene los archivos de los productos
            productForDeleteFiles = If(productForDelete IsNot Nothing AndAlso productForDelete.Archivos IsNot Nothing AndAlso productForDelete.Archivos.Count > 0, productForDelete.Archivos, Nothing)
            productFromEstuderFiles = If(productFromEstuder IsNot Nothing AndAlso productFromEstuder.Archivos IsNot Nothing AndAlso productFromEstuder.Archivos.Count > 0, productFromEstuder.Archivos, Nothing)
            newProductForDeleteFiles = Nothing
            If Not String.IsNullOrWhiteSpace(newVersion) Then
                newProductForDelete = GetURLBySatelliteVersion(programCode, newVersion, True)
                newProductForDeleteFiles = If(newProductForDelete IsNot Nothing AndAlso newProductForDelete.Archivos IsNot Nothing AndAlso newProductForDelete.Archivos.Count > 0, newProductForDelete.Archivos, Nothing)
            End If
            ' `filesList` gathers the file names that must survive: the "EST" installation, the
            ' replacing version if given, and every other installed satellite.
            Dim filesList As New List(Of CLS_ArchivoInfo)

            If productFromEstuderFiles IsNot Nothing Then filesList.AddRange(productFromEstuderFiles)
            If newProductForDeleteFiles IsNot Nothing Then filesList.AddRange(newProductForDeleteFiles)

            Dim satellites As List(Of CLS_SatelliteInfo) = (New CLS_SatelliteBAL()).GetSatellites()
            Dim satellitesVersion As String
            Dim prod As CLS_InstalacionInfo
            Dim satellitesFiles As CLS_ArchivoInfo()

            For Each satellite As CLS_SatelliteInfo In satellites
                ' The product being removed is skipped so its own files do not protect themselves.
                ' A satellite counts only if its exe exists in the startup folder; its local file
                ' version selects which installation's file list is fetched.
                If satellite.ProgramCode <> programCode Then
                    app = IO.Path.Combine(Application.StartupPath, satellite.ProgramCode & ".exe")
                    satellitesVersion = If(IO.File.Exists(app), FileVersionInfo.GetVersionInfo(app).FileVersion, Nothing)
                    prod = If(satellitesVersion IsNot Nothing, GetURLBySatelliteVersion(satellite.ProgramCode, satellitesVersion, True), Nothing)
                    satellitesFiles = If(prod IsNot Nothing AndAlso prod.Archivos IsNot Nothing AndAlso prod.Archivos.Count > 0, prod.Archivos, Nothing)

                    If satellitesFiles IsNot Nothing Then filesList.AddRange(satellitesFiles)
                End If
            Next

            ' Deletion happens only when the old version lists files and at least one file is
            ' protected. Otherwise it returns False and removes nothing.
            If productForDeleteFiles IsNot Nothing AndAlso productForDeleteFiles.Length > 0 AndAlso filesList IsNot Nothing AndAlso filesList.Count > 0 Then
                For Each file As CLS_ArchivoInfo In productForDeleteFiles
                    ' When a newVersion is given, any file whose name contains
                    ' Moun_{programCode}_Minetra.exe is kept. Without a newVersion, that file is
                    ' treated like the others.
                    If String.IsNullOrWhiteSpace(newVersion) OrElse Not file.Nombre.Contains(String.Format("Moun_{0}_Minetra.exe", programCode)) Then
                        ' Files are matched by name only. A name that any protected product also
                        ' lists is left on disk.
                        If filesList.Find(Function(o) o.Nombre = file.Nombre) Is Nothing Then
                            ' Each name is resolved through `GetPathInsideFolder`, so a name that
                            ' would point outside the startup folder yields Nothing and is
                            ' skipped.
                            appPath = GetPathInsideFolder(Application.StartupPath, file.Nombre)
                            If appPath IsNot Nothing AndAlso IO.File.Exists(appPath) Then IO.File.Delete(appPath)
                        End If
                    End If
                Next

                Return True
            End If

            Return False
        Catch
            ' Any failure, including a deletion error midway, returns False; files deleted before
            ' the failure stay deleted.
            Return False
        End Try
    End Function

    Private Shared Function GetPathInsideFolder(ByVal folder As String, ByVal fileName As String) As String
        Try
            ' The trailing separator makes the prefix test match whole folder names, so
            ' "C:\AppOld\x.dll" does not pass for folder "C:\App".
            Dim baseDir As String = IO.Path.GetFullPath(folder).TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
            ' `GetFullPath` resolves "..". For example, folder "C:\App" with name "..\x.dll"
            ' becomes "C:\x.dll", which fails the prefix test, so the result is Nothing.
            Dim fullPath As String = IO.Path.GetFullPath(String.Format("{0}\{1}", folder, fileName))
            If fullPath.StartsWith(baseDir, StringComparison.OrdinalIgnoreCase) Then Return fullPath
        Catch
        End Try
        ' Reached when the path leaves the folder or when path resolution throws on invalid
        ' characters; both return Nothing.
        Return Nothing
    End Function

End Class
End Namespace
