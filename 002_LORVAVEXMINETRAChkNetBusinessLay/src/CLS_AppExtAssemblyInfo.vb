Imports System.Data.Common
Imports System.Drawing
Imports System.Reflection
Imports System.Data.OleDb
Imports Procnasa.System
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.BusinessLayer.ConfigPrj
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.Classes
Imports LORVAVEX.PROCNASA.Classes.TRD
Imports LORVAVEX.PROCNASA.Data.GeneralTables
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer

Public Class CLS_AppExtAssemblyInfo

    Public Shared Function GetAssemblies() As DataTable
        Try

            Dim dt As New DataTable(CLS_AssemblyStructure.eTableNames.AssembliesInfo.ToDescription)
            dt.Columns.Add(CLS_AssemblyStructure.eFieldNames.AssemblyName.ToDescription, GetType(String))
            dt.Columns.Add(CLS_AssemblyStructure.eFieldNames.AssemblyDescription.ToDescription, GetType(String))
            dt.Columns.Add(CLS_AssemblyStructure.eFieldNames.AssemblyIcon.ToDescription, GetType(Image))
            dt.Columns.Add(CLS_AssemblyStructure.eFieldNames.ClassFullName.ToDescription, GetType(String))
            dt.Columns.Add(CLS_AssemblyStructure.eFieldNames.Active.ToDescription, GetType(Boolean))
            dt.Columns.Add(CLS_AssemblyStructure.eFieldNames.AssemblyUrl.ToDescription, GetType(String))
            dt.Columns.Add(CLS_AssemblyStructure.eFieldNames.AssemblyXmlDir.ToDescription, GetType(String))
            dt.Columns.Add(CLS_AssemblyStructure.eFieldNames.AssemblyEngineDir.ToDescription, GetType(String))

            Dim myAssemblyStructureObject As CLS_AssemblyStructure
            For Each _Type As Type In Assembly.Load("LORVAVEX.MINETRA.Satelites.AuditaNET.Core").GetExportedTypes()
                If _Type IsNot Nothing AndAlso _Type.IsClass AndAlso GetType(CLS_AssemblyStructure).Equals(_Type.BaseType) Then
                    myAssemblyStructureObject = CType(Assembly.Load("LORVAVEX.MINETRA.Satelites.AuditaNET.Core").CreateInstance(_Type.FullName), CLS_AssemblyStructure)
                    If myAssemblyStructureObject IsNot Nothing Then
                        Dim dr As DataRow = dt.NewRow
                        dr(CLS_AssemblyStructure.eFieldNames.AssemblyName.ToDescription) = myAssemblyStructureObject.GetAssemblyName()
                        dr(CLS_AssemblyStructure.eFieldNames.AssemblyDescription.ToDescription) = myAssemblyStructureObject.GetAssemblyDescription()
                        dr(CLS_AssemblyStructure.eFieldNames.ClassFullName.ToDescription) = _Type.FullName
                        dr(CLS_AssemblyStructure.eFieldNames.Active.ToDescription) = False
                        dr(CLS_AssemblyStructure.eFieldNames.AssemblyIcon.ToDescription) = myAssemblyStructureObject.GetAssemblyIcon
                        dr(CLS_AssemblyStructure.eFieldNames.AssemblyUrl.ToDescription) = myAssemblyStructureObject.GetAssemblyUrl()
                        dt.Rows.Add(dr)
                    End If
                End If
            Next

            Return dt
        Catch ex As Exception
            Dim myExceptionMsg As String = String.Format(CLS_AssemblyStructure.eExceptions.Load_Data_Exception.ToDescription, ex.Message, CLS_AssemblyStructure.eMessages.StackTrace.ToDescription, ex.StackTrace)
            Console.WriteLine(myExceptionMsg)
            Throw New Exception(myExceptionMsg)
        End Try
    End Function

    Public Shared Function InstallAssembly(ByVal Project As CLS_ProjectInfo, ByVal ClassFullName As String, ByVal Progress As Object) As Boolean
        Return InstallAssembly(New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetConnectionStringsObject(Project), ClassFullName, Progress)
    End Function

    Public Shared Function InstallAssembly(ByVal ProjectCfg As CLS_Config99, ByVal ClassFullName As String, ByVal Progress As Object) As Boolean
        If ProjectCfg IsNot Nothing AndAlso ClassFullName IsNot Nothing Then
            Dim myClassObject As CLS_AssemblyStructure = CType(Assembly.Load("LORVAVEX.MINETRA.Satelites.AuditaNET.Core").CreateInstance(ClassFullName), CLS_AssemblyStructure)

            If myClassObject IsNot Nothing Then
                [GLOBAL].CONFIG = ProjectCfg
                gUsuario = CLS_USUARIO.GetUsuaurioByLogin_(CLS_USUARIO.ADM_)
                If Progress IsNot Nothing AndAlso TypeOf Progress Is ProgressTableDataTable Then
                    myClassObject.ProgressTable = CType(Progress, ProgressTableDataTable)
                End If
                myClassObject.ExecuteAssemblyBookStructure()
                Dim CLS_Satellite_BAL As New CLS_SatelliteBAL

                CLS_Satellite_BAL.RegisterSatellite(myClassObject.GetAssemblyName, String.Empty)


                Try
                    Dim Manager As New CLS_LicenseServiceProxy
                    Manager.LicenseServiceActive()
                    Manager.RegisterSatellite(ProjectCfg.ProjectCode, myClassObject.GetAssemblyName)
                Catch ex As Exception

                End Try

                Return True
            Else
                Throw New Exception("It was not possible to load the Assembly Object Istance.")
            End If
        Else
            Throw New ArgumentException("Parameters invalid exception.")
        End If
    End Function
    Public Shared Function UninstallAssembly(ByVal Project As CLS_ProjectInfo, ByVal ClassFullName As String) As Boolean
        Return UninstallAssembly(New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetConnectionStringsObject(Project), ClassFullName)
    End Function

    Public Shared Function UninstallAssembly(ByVal ProjectCfg As CLS_Config99, ByVal ClassFullName As String) As Boolean
        If ProjectCfg IsNot Nothing AndAlso ClassFullName IsNot Nothing Then
            Dim myClassObject As CLS_AssemblyStructure = CType(Assembly.Load("LORVAVEX.MINETRA.Satelites.AuditaNET.Core").CreateInstance(ClassFullName), CLS_AssemblyStructure)
            If myClassObject IsNot Nothing Then
                [GLOBAL].CONFIG = ProjectCfg
                gUsuario = CLS_USUARIO.GetUsuaurioByLogin_(CLS_USUARIO.ADM_)
                myClassObject.UnInstallSatellite(ProjectCfg.ProjectCode)
                Return True
            Else
                Throw New Exception("It was not possible to load the Assembly Object Istance.")
            End If
        Else
            Throw New ArgumentException("Parameters invalid exception.")
        End If
    End Function

    Public Shared Function VerifyInstalledAssemblies(ByVal Progress As Object) As Integer
        Dim AssembliesInfoDataTable As DataTable = GetAssemblies()
        If AssembliesInfoDataTable IsNot Nothing AndAlso AssembliesInfoDataTable.Rows.Count > 0 Then
            Dim Exists As List(Of String) = InternalBooks.CLS_AppExtAssemblyBookConfig.GetInstalledAssemblies([GLOBAL].CONFIG)
            If Exists IsNot Nothing AndAlso Exists.Count > 0 Then
                For Each AssemblyName As String In Exists
                    Dim Rows() As DataRow = AssembliesInfoDataTable.Select(String.Format(CLS_AssemblyStructure.eFieldNames.AssemblyName.ToDescription & "='{0}'", _
                                If(AssemblyName, String.Empty).Replace("'", "''")), String.Empty, DataViewRowState.CurrentRows)
                    If Rows IsNot Nothing AndAlso Rows.Length > 0 Then
                        InstallAssembly([GLOBAL].CONFIG, Rows(0)(CLS_AssemblyStructure.eFieldNames.ClassFullName.ToDescription).ToString.Trim, Progress)
                    End If
                Next
            End If
        End If
    End Function

End Class
