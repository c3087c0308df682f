' Keeps an XML inventory of DLL names and versions, grouped by satellite, in a file under the
' current working directory. LoadXML reads the list; AddFiles and SaveCurrentDLLs rebuild it by
' dropping every entry of one satellite and appending fresh entries; SaveXML then overwrites the
' file with the result. Each of the four methods catches any failure and throws a new Exception
' that carries the same text plus the inner message, so callers cannot tell from the message which
' step failed.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text

Namespace Classes

    Public Class CLS_ProductsDLL
        ''' <summary>
        ''' One serialized record per DLL, so a satellite's name and version repeat across all of
        ''' its records.
        ''' </summary>
        Public Class SateliteInfo
            Public Property NameSatelite As String
            Public Property VersionSatelite As String
            Public Property NameDll As String
            Public Property VersionDll As String
        End Class
        ''' <summary>
        ''' Rebuilds the whole list and rewrites the file. Any error, including a failed load, is
        ''' raised to the caller, and the file is then not written.
        ''' </summary>
        Public Shared Sub AddFiles(Satellite As String, Version As String, Archivos As ProductsService.CLS_ArchivoInfo())
            Try
                Dim Objeto = LoadXML()
                Dim objetoNew As List(Of SateliteInfo) = New List(Of SateliteInfo)
                If Not Objeto Is Nothing Then
                    ' Copies each loaded record into a fresh list that is then edited and saved.
                    For Each item In Objeto
                        Dim Temp = New SateliteInfo()
                        Temp.NameSatelite = item.NameSatelite
                        Temp.VersionSatelite = item.VersionSatelite
                        Temp.NameDll = item.NameDll
                        Temp.VersionDll = item.VersionDll
                        objetoNew.Add(Temp)
                    Next
                End If
                If objetoNew.Count > 0 Then
                    ' Dropping the satellite's old records before appending makes the call a
                    ' replace: calling twice with the same satellite leaves one set of records,
                    ' not duplicates.
                    objetoNew.RemoveAll(Function(e) e.NameSatelite = Satellite)
                End If
                ' If Archivos is Nothing, this loop throws, and the error is wrapped and raised
                ' before anything is saved.
                For Each itm In Archivos
                    Dim Temp = New SateliteInfo()
                    Temp.NameSatelite = Satellite
                    Temp.VersionSatelite = Version
                    Temp.NameDll = itm.Nombre
                    Temp.VersionDll = itm.Version
                    objetoNew.Add(Temp)
                Next
                SaveXML(objetoNew)
            Catch ex As Exception
                Throw New Exception($"Unable load the current DDLProducts. Message:{ex.Message}")
            End Try

        End Sub
        Public Const filename As String = "DDLProducts.xml"

        Public Shared Function LoadXML() As List(Of SateliteInfo)
            Try
                Dim obj As Object = Nothing
                ' Resolved against the process working directory, which need not be the
                ' application's startup folder.
                Dim SessionXML As String = Path.Combine(Environment.CurrentDirectory, filename)
                If File.Exists(SessionXML) Then
                    Using stream As StreamReader = New StreamReader(SessionXML)
                        Dim serializer As XmlSerializer = New XmlSerializer(GetType(List(Of SateliteInfo)))
                        obj = serializer.Deserialize(stream)
                    End Using
                End If
                ' Nothing when the file does not exist; the callers in this class treat that as an
                ' empty list.
                Return obj
            Catch ex As Exception
                Throw New Exception($"Unable load the current DDLProducts. Message:{ex.Message}")
            End Try
        End Function
        Public Shared Sub SaveXML(Satelite As List(Of SateliteInfo))
            Try
                ' A Nothing list is written as an empty list instead of failing.
                If Satelite Is Nothing Then Satelite = New List(Of SateliteInfo)
                Using ms As MemoryStream = New MemoryStream()

                    Using writer As StreamWriter = New StreamWriter(ms, Encoding.UTF8)
                        ' Uses the list's runtime type, which matches the type LoadXML
                        ' deserializes.
                        Dim serializer As XmlSerializer = New XmlSerializer(Satelite.GetType())
                        serializer.Serialize(writer, Satelite)
                        File.WriteAllBytes(Path.Combine(Environment.CurrentDirectory, filename), ms.ToArray())
                    End Using
                End Using

            Catch ex As Exception
                Throw New Exception($"Unable load the current DDLProducts. Message:{ex.Message}")

            End Try

        End Sub
        Public Shared Sub SaveCurrentDLLs()
            Try
                Dim obj = LoadXML()
                If obj Is Nothing Then
                    obj = New List(Of SateliteInfo)
                Else
                    ' Clears the previous CHK_NEET records so this scan replaces them.
                    obj.RemoveAll(Function(e) e.NameSatelite = "CHK_NEET")

                End If


                ' The startup folder is scanned here, but the XML is written to the working
                ' directory, and the two can differ.
                Dim CurrentDirectory As DirectoryInfo = New DirectoryInfo(Application.StartupPath)
                Dim Files() As FileInfo = CurrentDirectory.GetFiles()
                ' Used as the version for every record when CHK_NET.EXE is not found.
                Dim chknetversion As String = "000"
                Dim chknetExe As String = String.Format("{0}\{1}", Application.StartupPath, "CHK_NET.EXE")
                If File.Exists(chknetExe) Then
                    chknetversion = FileVersionInfo.GetVersionInfo(chknetExe).FileVersion
                End If
                ' Every file in the folder is recorded, not only DLLs.
                For Each Dll As FileInfo In Files
                    Dim Sat = New SateliteInfo()
                    Sat.NameSatelite = "CHK_NEET"
                    Sat.VersionSatelite = chknetversion
                    Sat.NameDll = Dll.Name
                    ' Each file is given the executable's version rather than its own.
                    Sat.VersionDll = chknetversion
                    obj.Add(Sat)
                Next
                SaveXML(obj)

            Catch ex As Exception
                Throw New Exception($"Unable load the current DDLProducts. Message:{ex.Message}")

            End Try
        End Sub
    End Class


End Namespace
