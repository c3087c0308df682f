' Tracks the progress of an install or update run in DataTables that a grid can bind to, and
' appends a text log line for each change. The Fill functions build the step rows with one row per
' enum member, in enum order, so the updater methods find a step's row at index value minus one.
' Each Estatus cell holds PNG bytes rendered from an image collection whose images must sit at the
' StatusStepType indices. The step tables, the image collection, the satellite info and the log
' path are all Shared, so every instance edits the same rows. StatusImageCollection and
' SatelliteInfo need to be set before tables are filled or the first log line is written, or the
' icons come out as Nothing and log lines are dropped.
Imports System.IO
Imports System.Text

Namespace Classes
Public Class CLS_Process

    ''' <summary>
    ''' Column keys used by every table built below, so the Fill functions and the updater methods
    ''' read the same names.
    ''' </summary>
    Public Class ColumnNames
        Public Const ID As String = "ID"
        Public Const Tarea As String = "Tarea"
        Public Const Estatus As String = "Estatus"
        Public Const Proceso As String = "Proceso"
        Public Const Mensaje As String = "Mensaje"
        Public Const Producto As String = "Producto"
        Public Const Version As String = "Version"

        Public Const ProyectoId As String = "ProyectoId"
        Public Const NombreLargo As String = "NombreLargo"
    End Class


    ''' <summary>
    ''' Path pieces for the run. In this class only MainPath, LogFileName and _LogFullFileName are
    ''' read; the other values are set and read by callers.
    ''' </summary>
    Public Class PathFiles
        ''' <summary>
        ''' Prefix of the log file name; CreateLogFile and WriteOnLog follow it with satellite,
        ''' version and a yyyyMMdd_HHmmss time stamp.
        ''' </summary>
        Public Const LogFileName As String = "LogInstall_"
        Public Const DownloadFolderName As String = "\\_VersionesMinetra\\Downloads\\"
        Public Const BakupFolderName As String = "\\_VersionesMinetra\\VersionAnterior\\BackUp_"
        Public Const LorvavexSys As String = "Lorvavex.sys"
        ''' <summary>
        ''' Public and Shared so the Shared log methods can read and set it directly. An empty value
        ''' means the log name has not been built yet, and the next log call builds it.
        ''' </summary>
        Public Shared _LogFullFileName As String

        ''' <summary>
        ''' This is an instance property over the Shared field, so a value set through any instance
        ''' is seen by every instance and by the Shared log methods.
        ''' </summary>
        Public Property LogFullFileName() As String
            Get
                Return _LogFullFileName
            End Get
            Set(value As String)
                _LogFullFileName = value
            End Set
        End Property

        Private Shared _MainPath As String

        ''' <summary>
        ''' Root under which the Install\\logs folder is created. It must be set before the first
        ''' log line, because the log path is built from it once and then kept.
        ''' </summary>
        Public Shared Property MainPath() As String
            Get
                Return _MainPath
            End Get
            Set(value As String)
                _MainPath = value
            End Set
        End Property

        Private Shared _DownloadFullFolderName As String

        Public Shared Property DownloadFullFolderName() As String
            Get
                Return _DownloadFullFolderName
            End Get
            Set(value As String)
                _DownloadFullFolderName = value
            End Set
        End Property

        Private Shared _DownloadFullFileName As String

        Public Shared Property DownloadFullFileName() As String
            Get
                Return _DownloadFullFileName
            End Get
            Set(value As String)
                _DownloadFullFileName = value
            End Set
        End Property

        Private Shared _BakupFullFolderName As String

        Public Shared Property BackupFullFolderName() As String
            Get
                Return _BakupFullFolderName
            End Get
            Set(value As String)
                _BakupFullFolderName = value
            End Set
        End Property
        Public Shared _BackupFullFileName As String

        Public Shared Property BackupFullFileName() As String
            Get
                Return _BackupFullFileName
            End Get
            Set(value As String)
                _BackupFullFileName = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' The values double as indices into StatusImageCollection.Images, so the collection must hold
    ''' the waiting, processing, completed and error images at positions 0 to 3, in that order.
    ''' </summary>
    Public Enum StatusStepType
        _Waiting = 0
        _Processing = 1
        _Completed = 2
        _Error = 3
    End Enum

    ''' <summary>
    ''' Values 1 to 5 map to VerifyTable rows 0 to 4. _Completed (99) has no row, so passing it to a
    ''' row updater raises an out-of-range error, which that method rewraps.
    ''' </summary>
    Public Enum VerifySteps
        Connection = 1
        PermissionFolder = 2
        AvaliableSpace = 3
        BackupPermission = 4
        Dependence = 5
        _Completed = 99
    End Enum


    ''' <summary>
    ''' Values 1 to 7 match the row order of FillDefaultSteps, so a step's row is
    ''' ProcessTable.Rows(value - 1). Wrong (99) has no row.
    ''' </summary>
    Public Enum StepType
        SearchSatellite = 1
        DownloadSatellite = 2
        UnzipSatellite = 3
        MoveFiles = 4
        BackupDB = 5
        CHK = 6
        DeleteZip = 7
        Wrong = 99
    End Enum
    ''' <summary>
    ''' Values 1 to 10 match the row order of the Boolean FillDefaultStepsUpdate. The list-based
    ''' overloads use some of these values only as Proceso labels and skip others, so their rows are
    ''' not at value minus one.
    ''' </summary>
    Public Enum StepTypeUpdate
        SearchSatellite = 1
        DownloadSatellite = 2
        KillProcess = 3
        BackupFiles = 4
        CompressFiles = 5
        BackupDB = 6
        UnzipSatellite = 7
        MoveFiles = 8
        CHK = 9
        DeleteZip = 10
        Wrong = 99
    End Enum


    ''' <summary>
    ''' Step table shared by every instance. The Fill functions refill it in place and keep the same
    ''' table object once it exists.
    ''' </summary>
    Private Shared _ProcessTable As DataTable


    ''' <summary>
    ''' Check table shared by every instance. FillDefaultStepsVerify and
    ''' FillDefaultVerifyRequirement refill it in place.
    ''' </summary>
    Private Shared _VerifyTable As DataTable

    Public Shared Property VerifyTable As DataTable
        Get
            Return _VerifyTable
        End Get
        Set(value As DataTable)
            _VerifyTable = value
        End Set
    End Property

    Public Shared Property ProcessTable As DataTable
        Get
            Return _ProcessTable
        End Get
        Set(value As DataTable)
            _ProcessTable = value
        End Set
    End Property

    ''' <summary>
    ''' Source of the status icons, read by the one-argument GetImageFromCollection and by
    ''' FillDefaultVerifyRequirement.
    ''' </summary>
    Private Shared _ImageCollection As DevExpress.Utils.ImageCollection

    Public Shared Property StatusImageCollection() As DevExpress.Utils.ImageCollection
        Get
            Return _ImageCollection
        End Get
        Set(value As DevExpress.Utils.ImageCollection)
            _ImageCollection = value
        End Set
    End Property

    ''' <summary>
    ''' Supplies the Satellite and Version parts of the log file name. While it is unset, building
    ''' the log name fails and log lines are dropped.
    ''' </summary>
    Private Shared _SatelliteInfo As CLS_SatelliteInfo

    Public Shared Property SatelliteInfo() As CLS_SatelliteInfo
        Get
            Return _SatelliteInfo
        End Get
        Set(value As CLS_SatelliteInfo)
            _SatelliteInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Moves the current mark from one install step to the next. The old row gets the given status
    ''' icon, the new row gets the processing icon with the comment appended to its message, and
    ''' both changes are logged. Both steps are addressed as value minus one, so both must fall
    ''' within the filled rows. Any failure is rethrown as a plain Exception that carries only the
    ''' original message text.
    ''' </summary>
    Public Sub ChangeStep(ByVal oldStep As StepType, ByVal StatusOldStep As StatusStepType, ByVal NewStep As StepType, ByVal comment As String)

        Try

            ProcessTable.Rows(oldStep - 1).BeginEdit()
            ProcessTable.Rows(oldStep - 1)(ColumnNames.Estatus) = GetImageFromCollection(StatusOldStep)
            ProcessTable.Rows(oldStep - 1).EndEdit()

            ' Proceso holds an Int32, so the log shows the step as its number, for example
            ' Paso:'3' for UnzipSatellite, followed by the local time.
            WriteOnLog(String.Format("Se ha actualizado el Paso:'{0}' Tarea:'{1}' a las {2}", ProcessTable.Rows(oldStep - 1)(ColumnNames.Proceso).ToString(), ProcessTable.Rows(oldStep - 1)(ColumnNames.Tarea).ToString(), DateTime.Now.ToLocalTime()))

            ' A non-empty comment gets a leading space so that it reads as a separate phrase once
            ' appended.
            If Not String.IsNullOrEmpty(comment) Then
                comment = String.Format(" {0}", comment)
            End If

            ' The new row is marked processing whatever its earlier icon was, so a step that runs
            ' again after an error shows as running.
            ProcessTable.Rows(NewStep - 1).BeginEdit()
            ProcessTable.Rows(NewStep - 1)(ColumnNames.Estatus) = GetImageFromCollection(StatusStepType._Processing)
            ' The append is skipped only when the whole message already equals the spaced comment.
            ' Example: message "" with comment "abc" becomes " abc". A repeat call with "abc"
            ' leaves it unchanged, and a later "def" gives " abc def". After that, "abc" no longer
            ' matches the whole message, so it is appended again.
            If Not (ProcessTable.Rows(NewStep - 1)(ColumnNames.Mensaje) = comment) Then
                ProcessTable.Rows(NewStep - 1)(ColumnNames.Mensaje) = String.Format("{0}{1}", ProcessTable.Rows(NewStep - 1)(ColumnNames.Mensaje), comment)
            End If
            ProcessTable.Rows(NewStep - 1).EndEdit()

            WriteOnLog(String.Format("Se ha actualizado el Paso:'{0}' Tarea:'{1}' a las {2}", ProcessTable.Rows(NewStep - 1)(ColumnNames.Proceso).ToString(), ProcessTable.Rows(NewStep - 1)(ColumnNames.Tarea).ToString(), DateTime.Now.ToLocalTime()))


        Catch ex As Exception
            Throw New Exception(String.Format("Error al actualizar el estado del paso: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Check-list counterpart of ChangeStep. It logs the old check when oldStep is above zero, then
    ''' marks the new check as processing and appends the comment with the same duplicate test as
    ''' ChangeStep.
    ''' </summary>
    Public Sub ChangeStepVerify(ByVal oldStep As VerifySteps, ByVal StatusOldStep As VerifySteps, ByVal NewStep As VerifySteps, ByVal comment As String)

        Try
            ' An oldStep of 0 is not a VerifySteps member but the enum type accepts it. It skips
            ' the old-row work, so the first check can start without a previous one.
            If oldStep > 0 Then
                VerifyTable.Rows(oldStep - 1).BeginEdit()
                VerifyTable.Rows(oldStep - 1).EndEdit()

                WriteOnLog(String.Format("Se ha actualizado el Paso:'{0}' Tarea:'{1}' a las {2}", VerifyTable.Rows(oldStep - 1)(ColumnNames.Proceso).ToString(), VerifyTable.Rows(oldStep - 1)(ColumnNames.Tarea).ToString(), DateTime.Now.ToLocalTime()))
            End If


            If Not String.IsNullOrEmpty(comment) Then
                comment = String.Format(" {0}", comment)
            End If

            ' NewStep must map to an existing row. FillDefaultStepsVerify builds five rows but
            ' FillDefaultVerifyRequirement only four, so Dependence is out of range after the
            ' latter.
            VerifyTable.Rows(NewStep - 1).BeginEdit()
            VerifyTable.Rows(NewStep - 1)(ColumnNames.Estatus) = GetImageFromCollection(StatusStepType._Processing)
            If Not (VerifyTable.Rows(NewStep - 1)(ColumnNames.Mensaje) = comment) Then
                VerifyTable.Rows(NewStep - 1)(ColumnNames.Mensaje) = String.Format("{0}{1}", VerifyTable.Rows(NewStep - 1)(ColumnNames.Mensaje), comment)
            End If
            VerifyTable.Rows(NewStep - 1).EndEdit()

            WriteOnLog(String.Format("Se ha actualizado el Paso:'{0}' Tarea:'{1}' a las {2}", VerifyTable.Rows(NewStep - 1)(ColumnNames.Proceso).ToString(), VerifyTable.Rows(NewStep - 1)(ColumnNames.Tarea).ToString(), DateTime.Now.ToLocalTime()))

        Catch ex As Exception
            Throw New Exception(String.Format("Error al actualizar el estado del paso: {0}", ex.Message))
        End Try
    End Sub


    ''' <summary>
    ''' Sets the final icon of a check and replaces its message rather than appending to it. The
    ''' same text also goes into the log line as the comment.
    ''' </summary>
    Public Sub ChangeVerifyStatusStep(ByVal _Step As VerifySteps, ByVal StatusStep As StatusStepType, ByVal msg As String)
        Try
            VerifyTable.Rows(_Step - 1).BeginEdit()
            VerifyTable.Rows(_Step - 1)(ColumnNames.Estatus) = GetImageFromCollection(StatusStep)
            VerifyTable.Rows(_Step - 1)(ColumnNames.Mensaje) = msg
            VerifyTable.Rows(_Step - 1).EndEdit()

            WriteOnLog(String.Format("Se ha actualizado el Paso:'{0}' Tarea:'{1}' a las {2} : Comment:'{3}'", VerifyTable.Rows(_Step - 1)(ColumnNames.Proceso).ToString(), VerifyTable.Rows(_Step - 1)(ColumnNames.Tarea), DateTime.Now.ToLocalTime(), msg))

        Catch ex As Exception
            Throw New Exception(String.Format("Error al actualizar el estado del paso: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Changes only the icon of an install step; its message and progress stay as they are.
    ''' </summary>
    Public Sub ChangeStatusStep(ByVal _Step As StepType, ByVal StatusStep As StatusStepType)

        Try
            ProcessTable.Rows(_Step - 1).BeginEdit()
            ProcessTable.Rows(_Step - 1)(ColumnNames.Estatus) = GetImageFromCollection(StatusStep)
            ProcessTable.Rows(_Step - 1).EndEdit()

            ' Only the _Error status adds "con Error" to the log line.
            WriteOnLog(String.Format("Se ha actualizado el Paso:'{0}' Tarea:'{1}' a las {2} {3}", ProcessTable.Rows(_Step - 1)(ColumnNames.Proceso).ToString(), ProcessTable.Rows(_Step - 1)(ColumnNames.Tarea), DateTime.Now.ToLocalTime(), IIf(StatusStep = StatusStepType._Error, "con Error", String.Empty)))

        Catch ex As Exception
            Throw New Exception(String.Format("Error al actualizar el estado del paso: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Marks a step as failed: the error text replaces the message and the error icon is set. This
    ''' method has no Try block, unlike the other updaters, so an out-of-range step surfaces as the
    ''' raw indexing exception.
    ''' </summary>
    Public Sub InterruptStep(ByVal paso As StepType, ByVal ErrorMessage As String)
        ProcessTable.Rows(paso - 1).BeginEdit()
        ProcessTable.Rows(paso - 1)(ColumnNames.Mensaje) = ErrorMessage
        ProcessTable.Rows(paso - 1)(ColumnNames.Estatus) = GetImageFromCollection(StatusStepType._Error)
        ProcessTable.Rows(paso - 1).EndEdit()

        WriteOnLog(String.Format("Se ha actualizado el Paso:'{0}' Tarea:'{1}' con Error '{2}' a las '{3}'", ProcessTable.Rows(paso - 1)(ColumnNames.Proceso).ToString(), ProcessTable.Rows(paso - 1)(ColumnNames.Tarea), ErrorMessage, DateTime.Now.ToLocalTime()))
    End Sub

    Public Sub SetStepAsCurrent(ByVal paso As StepType)
        For Each row As DataRow In ProcessTable.Rows
            row.BeginEdit()
            row.EndEdit()
        Next
    End Sub


    ''' <summary>
    ''' Appends a line to the message of a step without touching its icon. The separator is added
    ''' even when the message is empty. So the first call on "" with "x" stores a line break
    ''' followed by " x".
    ''' </summary>
    Public Sub AddMessageToStep(ByVal paso As StepType, ByVal ErrorMessage As String)
        ProcessTable.Rows(paso - 1).BeginEdit()
        ' VB strings have no escape sequences. The separator is a line break followed by a space.
        ProcessTable.Rows(paso - 1)(ColumnNames.Mensaje) = String.Format("{0}" & vbCrLf & " {1}", ProcessTable.Rows(paso - 1)(ColumnNames.Mensaje).ToString(), ErrorMessage)
        ProcessTable.Rows(paso - 1).EndEdit()
    End Sub

    ''' <summary>
    ''' Resets the shared ProcessTable to the seven install steps, each waiting with progress 0 and
    ''' an empty message, and returns it for binding. Columns are added only when the table has
    ''' none. The install and update layouts use the same five columns, so either Fill can follow
    ''' the other on the same table.
    ''' </summary>
    Public Shared Function FillDefaultSteps(ByVal OnlyUpdateDlls As Boolean, ByVal doBackup As Boolean) As DataTable
        Try
            If ProcessTable Is Nothing Then
                ProcessTable = New DataTable
            End If
            If ProcessTable.Columns.Count = 0 Then
                ProcessTable.Columns.Add(ColumnNames.Proceso, Type.GetType("System.Int32"))
                ProcessTable.Columns.Add(ColumnNames.Tarea, Type.GetType("System.String"))
                ' An Array-typed column accepts the Byte() PNG data that GetImageFromCollection
                ' returns.
                ProcessTable.Columns.Add(ColumnNames.Estatus, Type.GetType("System.Array"))
                ProcessTable.Columns.Add(ColumnNames.Producto, Type.GetType("System.Int32"))
                ProcessTable.Columns.Add(ColumnNames.Mensaje, Type.GetType("System.String"))
            End If

            ' Clearing before adding keeps the rule that a row's index equals its step value minus
            ' one, and drops the rows of any earlier run.
            ProcessTable.Rows.Clear()
            Dim _Row As DataRow

            _Row = ProcessTable.NewRow

            _Row(ColumnNames.Proceso) = StepType.SearchSatellite
            _Row(ColumnNames.Tarea) = "Buscando versión del Satélite a instalar..."
            _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusStepType._Waiting)
            _Row(ColumnNames.Producto) = 0
            _Row(ColumnNames.Mensaje) = String.Empty
            ProcessTable.Rows.Add(_Row)
            _Row = ProcessTable.NewRow

            _Row(ColumnNames.Proceso) = StepType.DownloadSatellite
            _Row(ColumnNames.Tarea) = "Descargando Satélite..."
            _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusStepType._Waiting)
            _Row(ColumnNames.Producto) = 0
            _Row(ColumnNames.Mensaje) = String.Empty
            ProcessTable.Rows.Add(_Row)
            _Row = ProcessTable.NewRow

            _Row(ColumnNames.Proceso) = StepType.UnzipSatellite
            _Row(ColumnNames.Tarea) = "Descomprimiendo el Satélite..."
            _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusStepType._Waiting)
            _Row(ColumnNames.Producto) = 0
            _Row(ColumnNames.Mensaje) = String.Empty
            ProcessTable.Rows.Add(_Row)

            _Row = ProcessTable.NewRow
            _Row(ColumnNames.Proceso) = StepType.MoveFiles
            _Row(ColumnNames.Tarea) = "Mover archivos a la ruta del Satélite..."
            _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusStepType._Waiting)
            _Row(ColumnNames.Producto) = 0
            _Row(ColumnNames.Mensaje) = String.Empty
            ProcessTable.Rows.Add(_Row)

            _Row = ProcessTable.NewRow
            _Row(ColumnNames.Proceso) = StepType.BackupDB
            _Row(ColumnNames.Tarea) = "Ejecutar respaldo de base de datos..."
            _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusStepType._Waiting)
            _Row(ColumnNames.Producto) = 0
            _Row(ColumnNames.Mensaje) = String.Empty
            ProcessTable.Rows.Add(_Row)

            _Row = ProcessTable.NewRow

            _Row(ColumnNames.Proceso) = StepType.CHK
            _Row(ColumnNames.Tarea) = "Realizar cambios en las Configuraciones..."
            ' When OnlyUpdateDlls is set, the configuration step is pre-marked as completed at
            ' progress 100 with an explanatory note. IIf evaluates both branches, so both icons
            ' are rendered and one of them is discarded.
            _Row(ColumnNames.Estatus) = IIf(OnlyUpdateDlls, GetImageFromCollection(StatusStepType._Completed), GetImageFromCollection(StatusStepType._Waiting))
            _Row(ColumnNames.Producto) = IIf(OnlyUpdateDlls, 100, 0)
            _Row(ColumnNames.Mensaje) = IIf(OnlyUpdateDlls, "Se saltó el paso de configuraciones porque solo es una actualización de Dll's.", String.Empty)
            ProcessTable.Rows.Add(_Row)

            _Row = ProcessTable.NewRow
            _Row(ColumnNames.Proceso) = StepType.DeleteZip
            _Row(ColumnNames.Tarea) = "Borrar archivos temporales..."
            _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusStepType._Waiting)
            _Row(ColumnNames.Producto) = 0
            _Row(ColumnNames.Mensaje) = String.Empty
            ProcessTable.Rows.Add(_Row)

            Return ProcessTable
        Catch ex As Exception
            Throw New Exception(String.Format("Error al llenar los pasos de instalación: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Same as FillDefaultSteps, but fills the shared ProcessTable with the ten update steps in
    ''' StepTypeUpdate order, so rows 0 to 9 match values 1 to 10.
    ''' </summary>
    Public Shared Function FillDefaultStepsUpdate(ByVal OnlyUpdateDlls As Boolean, ByVal doBackup As Boolean) As DataTable
        Try
            If ProcessTable Is Nothing Then
                ProcessTable = New DataTable
            End If
            If ProcessTable.Columns.Count = 0 Then
                ProcessTable.Columns.Add(ColumnNames.Proceso, Type.GetType("System.Int32"))
                ProcessTable.Columns.Add(ColumnNames.Tarea, Type.GetType("System.String"))
                ProcessTable.Columns.Add(ColumnNames.Estatus, Type.GetType("System.Array"))
                ProcessTable.Columns.Add(ColumnNames.Producto, Type.GetType("System.Int32"))
                ProcessTable.Columns.Add(ColumnNames.Mensaje, Type.GetType("System.String"))
            End If

            ProcessTable.Rows.Clear()
            Dim _Row As DataRow

            _Row = ProcessTable.NewRow

            _Row(ColumnNames.Proceso) = StepTypeUpdate.SearchSatellite
            _Row(ColumnNames.Tarea) = "Buscando versión del Satélite a instalar..."
            _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusStepType._Waiting)
            _Row(ColumnNames.Producto) = 0
            _Row(ColumnNames.Mensaje) = String.Empty
            ProcessTable.Rows.Add(_Row)
            _Row = ProcessTable.NewRow

            _Row(ColumnNames.Proceso) = StepTypeUpdate.DownloadSatellite
            _Row(ColumnNames.Tarea) = "Descargando Satélite..."
            _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusStepType._Waiting)
            _Row(ColumnNames.Producto) = 0
            _Row(ColumnNames.Mensaje) = String.Empty
            ProcessTable.Rows.Add(_Row)

            _Row = ProcessTable.NewRow
            _Row(ColumnNames.Proceso) = StepTypeUpdate.KillProcess
            _Row(ColumnNames.Tarea) = "Matando proceso BexMinetra..."
            _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusStepType._Waiting)
            _Row(ColumnNames.Producto) = 0
            _Row(ColumnNames.Mensaje) = String.Empty
            ProcessTable.Rows.Add(_Row)

            _Row = ProcessTable.NewRow
            _Row(ColumnNames.Proceso) = StepTypeUpdate.BackupFiles
            _Row(ColumnNames.Tarea) = "Realizando respaldo de archivos..."
            _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusStepType._Waiting)
            _Row(ColumnNames.Producto) = 0
            _Row(ColumnNames.Mensaje) = String.Empty
            ProcessTable.Rows.Add(_Row)

            _Row = ProcessTable.NewRow
            _Row(ColumnNames.Proceso) = StepTypeUpdate.CompressFiles
            _Row(ColumnNames.Tarea) = "Comprimiendo archivos..."
            _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusStepType._Waiting)
            _Row(ColumnNames.Producto) = 0
            _Row(ColumnNames.Mensaje) = String.Empty
            ProcessTable.Rows.Add(_Row)

            _Row = ProcessTable.NewRow
            _Row(ColumnNames.Proceso) = StepTypeUpdate.BackupDB
            _Row(ColumnNames.Tarea) = "Ejecutar respaldo de base de datos..."
            _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusStepType._Waiting)
            _Row(ColumnNames.Producto) = 0
            _Row(ColumnNames.Mensaje) = String.Empty
            ProcessTable.Rows.Add(_Row)

            _Row = ProcessTable.NewRow
            _Row(ColumnNames.Proceso) = StepTypeUpdate.UnzipSatellite
            _Row(ColumnNames.Tarea) = "Descomprimiendo el Satélite..."
            _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusStepType._Waiting)
            _Row(ColumnNames.Producto) = 0
            _Row(ColumnNames.Mensaje) = String.Empty
            ProcessTable.Rows.Add(_Row)

            _Row = ProcessTable.NewRow
            _Row(ColumnNames.Proceso) = StepTypeUpdate.MoveFiles
            _Row(ColumnNames.Tarea) = "Mover archivos a la ruta del Satélite..."
            _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusStepType._Waiting)
            _Row(ColumnNames.Producto) = 0
            _Row(ColumnNames.Mensaje) = String.Empty
            ProcessTable.Rows.Add(_Row)

            _Row = ProcessTable.NewRow

            _Row(ColumnNames.Proceso) = StepTypeUpdate.CHK
            _Row(ColumnNames.Tarea) = "Realizar cambios en las Configuraciones..."
            ' Same skip rule as the install list: OnlyUpdateDlls pre-completes CHK at progress 100
            ' with the note.
            _Row(ColumnNames.Estatus) = IIf(OnlyUpdateDlls, GetImageFromCollection(StatusStepType._Completed), GetImageFromCollection(StatusStepType._Waiting))
            _Row(ColumnNames.Producto) = IIf(OnlyUpdateDlls, 100, 0)
            _Row(ColumnNames.Mensaje) = IIf(OnlyUpdateDlls, "Se saltó el paso de configuraciones porque solo es una actualización de Dll's.", String.Empty)
            ProcessTable.Rows.Add(_Row)

            _Row = ProcessTable.NewRow
            _Row(ColumnNames.Proceso) = StepTypeUpdate.DeleteZip
            _Row(ColumnNames.Tarea) = "Borrar archivos temporales..."
            _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusStepType._Waiting)
            _Row(ColumnNames.Producto) = 0
            _Row(ColumnNames.Mensaje) = String.Empty
            ProcessTable.Rows.Add(_Row)

            Return ProcessTable
        Catch ex As Exception
            Throw New Exception(String.Format("Error al llenar los pasos de instalación: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Resets the shared VerifyTable to the five pre-install checks, each waiting with an empty
    ''' message. Unlike the step tables it has no Producto column, so there is no progress number
    ''' per check.
    ''' </summary>
    Public Shared Function FillDefaultStepsVerify() As DataTable
        Try
            If VerifyTable Is Nothing Then
                VerifyTable = New DataTable
            End If
            If VerifyTable.Columns.Count = 0 Then
                VerifyTable.Columns.Add(ColumnNames.Proceso, Type.GetType("System.Int32"))
                VerifyTable.Columns.Add(ColumnNames.Tarea, Type.GetType("System.String"))
                VerifyTable.Columns.Add(ColumnNames.Estatus, Type.GetType("System.Array"))
                VerifyTable.Columns.Add(ColumnNames.Mensaje, Type.GetType("System.String"))
            End If

            VerifyTable.Rows.Clear()
            Dim _Row As DataRow

            _Row = VerifyTable.NewRow

            _Row(ColumnNames.Proceso) = VerifySteps.Connection
            _Row(ColumnNames.Tarea) = "Conexíon con Base de datos..."
            _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusStepType._Waiting)
            _Row(ColumnNames.Mensaje) = String.Empty
            VerifyTable.Rows.Add(_Row)
            _Row = VerifyTable.NewRow

            _Row(ColumnNames.Proceso) = VerifySteps.PermissionFolder
            _Row(ColumnNames.Tarea) = "Permisos en el Folder de instalació..."
            _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusStepType._Waiting)
            _Row(ColumnNames.Mensaje) = String.Empty
            VerifyTable.Rows.Add(_Row)

            _Row = VerifyTable.NewRow
            _Row(ColumnNames.Proceso) = VerifySteps.AvaliableSpace
            _Row(ColumnNames.Tarea) = "Espació disponible en el disco..."
            _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusStepType._Waiting)
            _Row(ColumnNames.Mensaje) = String.Empty
            VerifyTable.Rows.Add(_Row)

            _Row = VerifyTable.NewRow
            _Row(ColumnNames.Proceso) = VerifySteps.BackupPermission
            _Row(ColumnNames.Tarea) = "Permisos en el Folder de BackUp..."
            _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusStepType._Waiting)
            _Row(ColumnNames.Mensaje) = String.Empty
            VerifyTable.Rows.Add(_Row)

            _Row = VerifyTable.NewRow
            _Row(ColumnNames.Proceso) = VerifySteps.Dependence
            _Row(ColumnNames.Tarea) = "Resolviendo dependencias..."
            _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusStepType._Waiting)
            _Row(ColumnNames.Mensaje) = String.Empty
            VerifyTable.Rows.Add(_Row)

            Return VerifyTable
        Catch ex As Exception
            Throw New Exception(String.Format("Error al llenar los pasos de instalación: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Writes the progress number into the Producto column of the install step. The value is stored
    ''' as given, with no limit to the 0 to 100 range.
    ''' </summary>
    Public Sub SetProgressToStep(ByVal CurrentStep As StepType, ByVal ProgressValue As Integer)
        Try
            ProcessTable.Rows(CurrentStep - 1).BeginEdit()
            ProcessTable.Rows(CurrentStep - 1)(ColumnNames.Producto) = ProgressValue
            ProcessTable.Rows(CurrentStep - 1).EndEdit()
        Catch ex As Exception
            Throw New Exception(String.Format("El progreso no se ha actualizado: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the message of the step outright, unlike ChangeStep and AddMessageToStep, which
    ''' append.
    ''' </summary>
    Public Sub SetMessageToStep(ByVal CurrentStep As StepType, ByVal Message As String)
        Try
            ProcessTable.Rows(CurrentStep - 1).BeginEdit()
            ProcessTable.Rows(CurrentStep - 1)(ColumnNames.Mensaje) = Message
            ProcessTable.Rows(CurrentStep - 1).EndEdit()
        Catch ex As Exception
            Throw New Exception(String.Format("El progreso no se ha actualizado: {0}", ex.Message))
        End Try
    End Sub


    ''' <summary>
    ''' Builds a new, unshared table with eight update rows per product, each tagged with the
    ''' upper-cased product name and the trimmed new version. ID numbers the rows 1 to 8 within each
    ''' product, while Proceso holds StepTypeUpdate values 1, 2, 3, 4, 5, 7, 8 and 10, so rows
    ''' cannot be found by value minus one. Two products give 16 rows. Icons come from the
    ''' collection passed in, not from the shared one.
    ''' </summary>
    Public Shared Function FillDefaultStepsUpdate(ByVal ProductsInfo As List(Of CLS_SatelliteInstaller.CLS_ProductInfo), ByVal StatusImageCollection As DevExpress.Utils.ImageCollection) As DataTable
        Dim _Row As DataRow
        Dim objTable As DataTable
        Try
            ' A missing or empty list is refused. The Catch below rewraps this as "Error al llenar
            ' los pasos de instalación: No se han definido los productos."
            If ProductsInfo Is Nothing OrElse ProductsInfo.Count <= 0 Then
                Throw New Exception("No se han definido los productos.")
            End If

            ' A new table on each call, so these step lists never touch the shared ProcessTable.
            objTable = New DataTable()
            Dim rowText As String
            If objTable.Columns.Count = 0 Then
                objTable.Columns.Add("ID", Type.GetType("System.Int32"))
                objTable.Columns.Add(ColumnNames.Proceso, Type.GetType("System.Int32"))
                objTable.Columns.Add(ColumnNames.Tarea, Type.GetType("System.String"))
                objTable.Columns.Add(ColumnNames.Estatus, Type.GetType("System.Array"))
                objTable.Columns.Add(ColumnNames.Producto, Type.GetType("System.Int32"))
                objTable.Columns.Add(ColumnNames.Mensaje, Type.GetType("System.String"))


                objTable.Columns.Add("Product", Type.GetType("System.String"))
                objTable.Columns.Add(ColumnNames.Version, Type.GetType("System.String"))
                objTable.Columns.Add("Texto", Type.GetType("System.String"))


            End If
            For Each item As CLS_SatelliteInstaller.CLS_ProductInfo In ProductsInfo
                ' The display text puts the product name between SLM_VerDLL markers, and all eight
                ' rows of that product share it.
                rowText = String.Format("Instalando Producto... [<SLM_VerDLL>{0}</SLM_VerDLL>]", item.Name.Trim().ToUpper(), item.NewVersion.Trim())
                _Row = objTable.NewRow
                _Row("ID") = 1
                _Row(ColumnNames.Proceso) = StepTypeUpdate.SearchSatellite
                _Row(ColumnNames.Tarea) = "Buscando versión a instalar"
                _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusImageCollection, StatusStepType._Waiting)
                _Row(ColumnNames.Producto) = 0
                _Row(ColumnNames.Mensaje) = String.Empty
                _Row("Product") = item.Name.Trim().ToUpper()
                _Row(ColumnNames.Version) = item.NewVersion.Trim()

                _Row("Texto") = rowText
                objTable.Rows.Add(_Row)

                _Row = objTable.NewRow
                _Row("ID") = 2
                _Row(ColumnNames.Proceso) = StepTypeUpdate.DownloadSatellite
                _Row(ColumnNames.Tarea) = "Descargando Versión a instalar"
                _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusImageCollection, StatusStepType._Waiting)
                _Row(ColumnNames.Producto) = 0
                _Row(ColumnNames.Mensaje) = String.Empty
                _Row("Product") = item.Name.Trim().ToUpper()
                _Row(ColumnNames.Version) = item.NewVersion.Trim()

                _Row("Texto") = rowText
                objTable.Rows.Add(_Row)

                _Row = objTable.NewRow
                _Row("ID") = 3
                _Row(ColumnNames.Proceso) = StepTypeUpdate.KillProcess
                _Row(ColumnNames.Tarea) = "Matando proceso BexMinetra..."
                _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusImageCollection, StatusStepType._Waiting)
                _Row(ColumnNames.Producto) = 0
                _Row(ColumnNames.Mensaje) = String.Empty
                _Row("Product") = item.Name.Trim().ToUpper()
                _Row(ColumnNames.Version) = item.NewVersion.Trim()

                _Row("Texto") = rowText
                objTable.Rows.Add(_Row)

                _Row = objTable.NewRow
                _Row("ID") = 4
                _Row(ColumnNames.Proceso) = StepTypeUpdate.BackupFiles
                _Row(ColumnNames.Tarea) = "Realizando copia de Respaldo de Bases de Datos"
                _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusImageCollection, StatusStepType._Waiting)
                _Row(ColumnNames.Producto) = 0
                _Row(ColumnNames.Mensaje) = String.Empty
                _Row("Product") = item.Name.Trim().ToUpper()
                _Row(ColumnNames.Version) = item.NewVersion.Trim()

                _Row("Texto") = rowText
                objTable.Rows.Add(_Row)

                _Row = objTable.NewRow
                _Row("ID") = 5
                _Row(ColumnNames.Proceso) = StepTypeUpdate.CompressFiles
                _Row(ColumnNames.Tarea) = "Comprimiendo archivos..."
                _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusImageCollection, StatusStepType._Waiting)
                _Row(ColumnNames.Producto) = 0
                _Row(ColumnNames.Mensaje) = String.Empty
                _Row("Product") = item.Name.Trim().ToUpper()
                _Row(ColumnNames.Version) = item.NewVersion.Trim()

                _Row("Texto") = rowText
                objTable.Rows.Add(_Row)

                _Row = objTable.NewRow
                _Row("ID") = 6
                _Row(ColumnNames.Proceso) = StepTypeUpdate.UnzipSatellite
                _Row(ColumnNames.Tarea) = "Descomprimiendo el Satélite..."
                _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusImageCollection, StatusStepType._Waiting)
                _Row(ColumnNames.Producto) = 0
                _Row(ColumnNames.Mensaje) = String.Empty
                _Row("Product") = item.Name.Trim().ToUpper()
                _Row(ColumnNames.Version) = item.NewVersion.Trim()

                _Row("Texto") = rowText
                objTable.Rows.Add(_Row)

                _Row = objTable.NewRow
                _Row("ID") = 7
                _Row(ColumnNames.Proceso) = StepTypeUpdate.MoveFiles
                _Row(ColumnNames.Tarea) = "Mover archivos a la ruta del Satélite..."
                _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusImageCollection, StatusStepType._Waiting)
                _Row(ColumnNames.Producto) = 0
                _Row(ColumnNames.Mensaje) = String.Empty
                _Row("Product") = item.Name.Trim().ToUpper()
                _Row(ColumnNames.Version) = item.NewVersion.Trim()

                _Row("Texto") = rowText
                objTable.Rows.Add(_Row)

                _Row = objTable.NewRow
                _Row("ID") = 8
                _Row(ColumnNames.Proceso) = StepTypeUpdate.DeleteZip
                _Row(ColumnNames.Tarea) = "Borrar archivos temporales..."
                _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusImageCollection, StatusStepType._Waiting)
                _Row(ColumnNames.Producto) = 0
                _Row(ColumnNames.Mensaje) = String.Empty
                _Row("Product") = item.Name.Trim().ToUpper()
                _Row(ColumnNames.Version) = item.NewVersion.Trim()

                _Row("Texto") = rowText
                objTable.Rows.Add(_Row)
            Next
            Return objTable
        Catch ex As Exception
            Throw New Exception(String.Format("Error al llenar los pasos de instalación: {0}", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Builds a new table of configuration work per project: one BackupDB row, then one CHK row per
    ''' product, each tagged with the project Id. A project with a missing or empty product list
    ''' adds no rows, so a project with three products gives four rows and an empty list gives an
    ''' empty table. A Nothing ProjectsList makes the For Each throw, and the Catch rewraps that
    ''' exception.
    ''' </summary>
    Public Shared Function FillDefaultStepsUpdate(ByVal ProjectsList As List(Of CLS_SatelliteInstaller.CLS_ProjectInfo), ByVal StatusImageCollection As DevExpress.Utils.ImageCollection) As DataTable
        Dim _Row As DataRow
        Dim objTable As DataTable
        Try

            objTable = New DataTable()
            Dim rowText As String
            If objTable.Columns.Count = 0 Then

                objTable.Columns.Add(ColumnNames.Proceso, Type.GetType("System.Int32"))
                objTable.Columns.Add(ColumnNames.Tarea, Type.GetType("System.String"))
                objTable.Columns.Add(ColumnNames.Estatus, Type.GetType("System.Array"))
                objTable.Columns.Add(ColumnNames.Producto, Type.GetType("System.Int32"))
                objTable.Columns.Add(ColumnNames.Mensaje, Type.GetType("System.String"))

                objTable.Columns.Add("Product", Type.GetType("System.String"))
                objTable.Columns.Add(ColumnNames.Version, Type.GetType("System.String"))

                objTable.Columns.Add(ColumnNames.ProyectoId, Type.GetType("System.Int32"))
                objTable.Columns.Add("Texto", Type.GetType("System.String"))
            End If
            For Each Proj As CLS_SatelliteInstaller.CLS_ProjectInfo In ProjectsList
                If Not Proj.ProductsListInfo Is Nothing AndAlso Proj.ProductsListInfo.Count > 0 Then
                    ' The display text names the project by its ConfigurationName between
                    ' SLM_ProjName markers, and every row of the project shares it.
                    rowText = String.Format("Configurando Proyecto... [<SLM_ProjName>{1}</SLM_ProjName>]", Proj.Id, Proj.ConfigurationName)

                    _Row = objTable.NewRow
                    ' The backup row never sets Product or Version, so those cells stay DBNull.
                    _Row(ColumnNames.Proceso) = StepTypeUpdate.BackupDB
                    _Row(ColumnNames.Tarea) = "Realizando Backup de la Base de Datos...."
                    _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusImageCollection, StatusStepType._Waiting)
                    _Row(ColumnNames.Producto) = 0
                    _Row(ColumnNames.Mensaje) = String.Empty
                    _Row(ColumnNames.ProyectoId) = Proj.Id
                    _Row("Texto") = rowText
                    objTable.Rows.Add(_Row)


                    For Each item As CLS_SatelliteInstaller.CLS_ProductInfo In Proj.ProductsListInfo
                        _Row = objTable.NewRow
                        _Row(ColumnNames.Proceso) = StepTypeUpdate.CHK
                        ' The task text of each product carries its name and version between SLM
                        ' markers.
                        _Row(ColumnNames.Tarea) = String.Format("Instalando Producto... [<SLM_VerDLL>{0}</SLM_VerDLL>], Version: [<SLM_VerProd>{1}</SLM_VerProd>]", item.Name.Trim().ToUpper(), item.NewVersion.Trim())
                        _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusImageCollection, StatusStepType._Waiting)
                        _Row(ColumnNames.Producto) = 0
                        _Row(ColumnNames.Mensaje) = String.Empty
                        _Row("Product") = item.Name.Trim().ToUpper()
                        _Row(ColumnNames.Version) = item.NewVersion.Trim()
                        _Row(ColumnNames.ProyectoId) = Proj.Id
                        _Row("Texto") = rowText
                        objTable.Rows.Add(_Row)
                    Next
                End If
            Next

            Return objTable
        Catch ex As Exception
            Throw New Exception(String.Format("Error al llenar los pasos de instalación: {0}", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Resets the shared VerifyTable like FillDefaultStepsVerify, but with only the first four
    ''' checks, leaving out Dependence. It takes its icons from the shared StatusImageCollection
    ''' through the two-argument overload.
    ''' </summary>
    Public Shared Function FillDefaultVerifyRequirement() As DataTable
        Try
            If VerifyTable Is Nothing Then
                VerifyTable = New DataTable
            End If
            If VerifyTable.Columns.Count = 0 Then
                VerifyTable.Columns.Add(ColumnNames.Proceso, Type.GetType("System.Int32"))
                VerifyTable.Columns.Add(ColumnNames.Tarea, Type.GetType("System.String"))
                VerifyTable.Columns.Add(ColumnNames.Estatus, Type.GetType("System.Array"))
                VerifyTable.Columns.Add(ColumnNames.Mensaje, Type.GetType("System.String"))
            End If

            VerifyTable.Rows.Clear()

            Dim _Row As DataRow = VerifyTable.NewRow

            _Row(ColumnNames.Proceso) = VerifySteps.Connection
            _Row(ColumnNames.Tarea) = "Conexíon con Base de datos..."
            _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusImageCollection, StatusStepType._Waiting)
            _Row(ColumnNames.Mensaje) = String.Empty
            VerifyTable.Rows.Add(_Row)
            _Row = VerifyTable.NewRow

            _Row(ColumnNames.Proceso) = VerifySteps.PermissionFolder
            _Row(ColumnNames.Tarea) = "Permisos en el Folder de instalació..."
            _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusImageCollection, StatusStepType._Waiting)
            _Row(ColumnNames.Mensaje) = String.Empty
            VerifyTable.Rows.Add(_Row)

            _Row = VerifyTable.NewRow
            _Row(ColumnNames.Proceso) = VerifySteps.AvaliableSpace
            _Row(ColumnNames.Tarea) = "Espació disponible en el disco..."
            _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusImageCollection, StatusStepType._Waiting)
            _Row(ColumnNames.Mensaje) = String.Empty
            VerifyTable.Rows.Add(_Row)

            _Row = VerifyTable.NewRow
            _Row(ColumnNames.Proceso) = VerifySteps.BackupPermission
            _Row(ColumnNames.Tarea) = "Permisos en el Folder de BackUp..."
            _Row(ColumnNames.Estatus) = GetImageFromCollection(StatusImageCollection, StatusStepType._Waiting)
            _Row(ColumnNames.Mensaje) = String.Empty
            VerifyTable.Rows.Add(_Row)

            Return VerifyTable
        Catch ex As Exception
            Throw New Exception(String.Format("Error al llenar los pasos de instalación: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Builds the log file path once and creates its folder under MainPath. The result has the form
    ''' MainPath\\Install\\logs\\LogInstall_&lt;Satellite&gt;_&lt;Version&gt;_&lt;yyyyMMdd_HHmmss&gt;.txt.
    ''' Every exception is swallowed, so an unset SatelliteInfo leaves the name empty, and
    ''' WriteOnLog tries again later.
    ''' </summary>
    Public Shared Sub CreateLogFile()
        Try
            If String.IsNullOrEmpty(PathFiles._LogFullFileName) Then
                Dim LogFolder = String.Format("{0}\\Install\\logs\\", PathFiles.MainPath)
                Directory.CreateDirectory(LogFolder)
                PathFiles._LogFullFileName = String.Format("{0}{1}{2}_{3}_{4}.txt", LogFolder, PathFiles.LogFileName, SatelliteInfo.Satellite, SatelliteInfo.Version, DateTime.Now.ToString("yyyyMMdd_HHmmss"))
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Appends one line to the log and builds the path on first use, the same way CreateLogFile
    ''' does. Each call opens, writes and closes the file through File.AppendAllText, which creates
    ''' it when it is missing. Errors are swallowed, so logging never breaks the step updaters that
    ''' call it, and a line that fails is simply lost.
    ''' </summary>
    Public Shared Sub WriteOnLog(text As String)
        Try
            ' Empty or Nothing text writes nothing, not even a blank line.
            If String.IsNullOrEmpty(text) Then
                Return
            End If
            If String.IsNullOrEmpty(PathFiles._LogFullFileName) Then
                Dim LogFolder = String.Format("{0}\\Install\\logs\\", PathFiles.MainPath)
                If Not Directory.Exists(LogFolder) Then
                    Directory.CreateDirectory(LogFolder)
                End If
                PathFiles._LogFullFileName = String.Format("{0}{1}{2}_{3}_{4}.txt", LogFolder, PathFiles.LogFileName, SatelliteInfo.Satellite, SatelliteInfo.Version, DateTime.Now.ToString("yyyyMMdd_HHmmss"))
            End If
            ' AppendLine adds the line terminator, so each entry sits on its own line.
            Dim sb = New StringBuilder()

            sb.AppendLine(text)

            File.AppendAllText(PathFiles._LogFullFileName, sb.ToString())
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Returns every line of the current log. It returns Nothing when the path is unset, the file
    ''' is missing or the read fails, so callers must check for Nothing.
    ''' </summary>
    Public Shared Function ReadLogFile() As String()
        Try
            Return File.ReadAllLines(PathFiles._LogFullFileName)
        Catch
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' True only for 8, one past DeleteZip (7), the last install step. Any other value, including
    ''' 7, gives False.
    ''' </summary>
    Public Function isFinished(ByVal paso As Integer) As Boolean

        If paso = 8 Then
            isFinished = True
        Else
            isFinished = False
        End If

    End Function

    ''' <summary>
    ''' True only for 11, one past DeleteZip (10), the last update step.
    ''' </summary>
    Public Function isFinishedUpdate(ByVal paso As Integer) As Boolean

        If paso = 11 Then
            isFinishedUpdate = True
        Else
            isFinishedUpdate = False
        End If

    End Function

    ''' <summary>
    ''' Renders the icon at index StatusStype (0 to 3) of the shared collection as PNG bytes for the
    ''' Estatus column. Any failure, such as an unset collection or a missing index, returns Nothing
    ''' instead of throwing.
    ''' </summary>
    Public Shared Function GetImageFromCollection(ByVal StatusStype As StatusStepType) As Byte()
        Try
            Dim memStream As MemoryStream = New MemoryStream()
            StatusImageCollection.Images(StatusStype).Save(memStream, System.Drawing.Imaging.ImageFormat.Png)
            Return memStream.ToArray()
        Catch
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Renders the icon the same way but from a collection passed in, so the list-based builders
    ''' can use an image set other than the shared one.
    ''' </summary>
    Public Shared Function GetImageFromCollection(ByVal StatusImageCollection As DevExpress.Utils.ImageCollection, ByVal StatusStype As StatusStepType) As Byte()
        Try
            Dim memStream As MemoryStream = New MemoryStream()
            StatusImageCollection.Images(StatusStype).Save(memStream, System.Drawing.Imaging.ImageFormat.Png)
            Return memStream.ToArray()
        Catch
            Return Nothing
        End Try
    End Function

End Class
End Namespace
