Imports System.IO
Imports System.Text

Namespace LORVAVEX.PROCNASA.BusinessLayer

    ''' <summary>Reading spreadsheet files.</summary>
    Public NotInheritable Class CLS_Excel

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The lines of a CSV file as rows (every line, the header too), one text column per field;
        ''' fields may be quoted ("a,b", "" for a quote).
        ''' </summary>
        Public Shared Function GetCSVFileData(ByVal FileName As String) As DataTable
            Dim oTable As New DataTable(Path.GetFileNameWithoutExtension(FileName))
            For Each sLine As String In File.ReadAllLines(FileName, Encoding.Default)
                If sLine.Length = 0 Then Continue For
                Dim oFields As List(Of String) = SplitLine(sLine)
                While oTable.Columns.Count < oFields.Count
                    oTable.Columns.Add("Column" & (oTable.Columns.Count + 1).ToString(), GetType(String))
                End While
                oTable.Rows.Add(oFields.Cast(Of Object)().ToArray())
            Next
            Return oTable
        End Function

        Private Shared Function SplitLine(ByVal Line As String) As List(Of String)
            Dim oFields As New List(Of String)
            Dim oField As New StringBuilder()
            Dim bQuoted As Boolean = False
            Dim i As Integer = 0
            While i < Line.Length
                Dim c As Char = Line(i)
                If bQuoted Then
                    If c = """"c AndAlso i + 1 < Line.Length AndAlso Line(i + 1) = """"c Then
                        oField.Append(c)
                        i += 1
                    ElseIf c = """"c Then
                        bQuoted = False
                    Else
                        oField.Append(c)
                    End If
                ElseIf c = """"c Then
                    bQuoted = True
                ElseIf c = ","c Then
                    oFields.Add(oField.ToString())
                    oField.Clear()
                Else
                    oField.Append(c)
                End If
                i += 1
            End While
            oFields.Add(oField.ToString())
            Return oFields
        End Function

    End Class

End Namespace
