Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Namespace LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL

    ''' <summary>Ejecuta scripts de esquema (varios lotes separados por GO) sobre una base de datos.</summary>
    Public NotInheritable Class SQLDisconectedSchema

        Private Sub New()
        End Sub

        ''' <summary>Ejecuta cada lote del script, en orden, en una sola conexión; devuelve los registros afectados.</summary>
        Public Shared Function ExecuteNonQuery(ByVal Script As String, ByVal ConnectionString As String) As Integer
            Dim total As Integer = 0
            Using cn As New SqlConnection(ConnectionString)
                cn.Open()
                For Each batch As String In Batches(Script)
                    Using cmd As New SqlCommand(batch, cn) With {.CommandTimeout = 0}
                        total += Math.Max(0, cmd.ExecuteNonQuery())
                    End Using
                Next
            End Using
            Return total
        End Function

        ''' <summary>Los lotes del script: el texto entre renglones que sólo dicen GO.</summary>
        Friend Shared Function Batches(ByVal Script As String) As List(Of String)
            Return Regex.Split(If(Script, String.Empty), "^\s*GO\s*;?\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase).
                Where(Function(b) b.Trim().Length > 0).ToList()
        End Function

    End Class

End Namespace
