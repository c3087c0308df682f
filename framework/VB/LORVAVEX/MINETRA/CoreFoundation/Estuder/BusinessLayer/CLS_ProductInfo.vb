Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer

Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer

    ''' <summary>
    ''' Reads and writes the product version kept in a project's Estuder database (that of
    ''' [GLOBAL].CONFIG unless ConnectionString is set).
    ''' </summary>
    Public Class CLS_ProductInfo

        Private m_ConnectionString As String

        Public Property ConnectionString As String
            Get
                Return If(String.IsNullOrEmpty(m_ConnectionString), [GLOBAL].CONFIG.EstuderConnectionString, m_ConnectionString)
            End Get
            Set(value As String)
                m_ConnectionString = value
            End Set
        End Property

        ''' <summary>The stored product information; Nothing when none was saved yet.</summary>
        Public Function GetEntityObject() As EntityObjects.CLS_ProductInfo
            Dim Table As DataTable = ExecuteDataTable(ConnectionString, "SELECT EstuderVersion FROM dbo.ProductInfo WHERE Id = 1")
            If Table.Rows.Count = 0 Then Return Nothing
            Return New EntityObjects.CLS_ProductInfo With {.EstuderVersion = If(IsDBNull(Table.Rows(0)(0)), String.Empty, CStr(Table.Rows(0)(0)))}
        End Function

        ''' <summary>Stores the version of the running program.</summary>
        Public Function Save() As Boolean
            Dim Program As Reflection.Assembly = If(Reflection.Assembly.GetEntryAssembly(), Reflection.Assembly.GetExecutingAssembly())
            Return Save(New EntityObjects.CLS_ProductInfo With {.EstuderVersion = String.Format("Chk.Net {0}", Program.GetName().Version)})
        End Function

        Public Function Save(ByVal ProductInfo As EntityObjects.CLS_ProductInfo) As Boolean
            ExecuteNonQuery(ConnectionString,
"IF EXISTS (SELECT 1 FROM dbo.ProductInfo WHERE Id = 1)
    UPDATE dbo.ProductInfo SET EstuderVersion = @EstuderVersion, UpdateDate = GETDATE() WHERE Id = 1
ELSE
    INSERT INTO dbo.ProductInfo (Id, EstuderVersion) VALUES (1, @EstuderVersion);",
                "@EstuderVersion", ProductInfo.EstuderVersion)
            Return True
        End Function

    End Class

End Namespace
