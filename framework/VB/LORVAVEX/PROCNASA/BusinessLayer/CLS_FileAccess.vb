Imports System.IO

Namespace LORVAVEX.PROCNASA.BusinessLayer

    ''' <summary>Reading and writing files.</summary>
    Public NotInheritable Class CLS_FileAccess

        Private Sub New()
        End Sub

        Public Shared Function GetFileAsByteArray(ByVal FileName As String) As Byte()
            Return File.ReadAllBytes(FileName)
        End Function

        Public Shared Sub WriteFile(ByVal FileName As String, ByVal Content As Byte())
            File.WriteAllBytes(FileName, Content)
        End Sub

        ''' <summary>
        ''' Appends a dated line to a log: the file itself when Name is a full path, otherwise
        ''' Logs\Name.log in the program's folder.
        ''' </summary>
        Public Shared Sub WriteTextFile(ByVal Name As String, ByVal Text As String)
            Dim sFile As String = Name
            If Not Path.IsPathRooted(sFile) Then
                sFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Logs", If(Path.HasExtension(Name), Name, Name & ".log"))
            End If
            Directory.CreateDirectory(Path.GetDirectoryName(sFile))
            File.AppendAllText(sFile, String.Format("{0:yyyy-MM-dd HH:mm:ss} {1}{2}", DateTime.Now, Text, Environment.NewLine))
        End Sub

    End Class

End Namespace
