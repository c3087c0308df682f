Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

    ''' <summary>Los productos (satélites) registrados en el proyecto (ebk_ProductoSatellite).</summary>
    Public Class CLS_ProductoSatelliteBAL

        Public Property ConnectionString As String

        Private Function Store() As CLS_InternalBookStore(Of CLS_ProductoSatelliteInfo)
            Return New CLS_InternalBookStore(Of CLS_ProductoSatelliteInfo)("ebk_ProductoSatellite", ConnectionString)
        End Function

        Public Function GetProductos() As List(Of CLS_ProductoSatelliteInfo)
            Return Store().FindBy()
        End Function

        ''' <summary>Los productos de cada proyecto que guarda DbMinetra (SaveByNameDbMinetra).</summary>
        Public Function GetProductosTable() As DataTable
            Return CLS_BookSql.ExecuteDatatable("SELECT * FROM dbo.Products ORDER BY SerialProject, RevisionProject", PROCNASA.[GLOBAL].CONFIG_CORP.DbMinetraConnectionString)
        End Function

        ''' <summary>El producto de ese nombre; Nothing si no está.</summary>
        Public Function GetEntityObjectByName(ByVal Name As String) As CLS_ProductoSatelliteInfo
            Return Store().FindFirst("Name", Name)
        End Function

        ''' <summary>El producto de un renglón cuyas columnas llevan los nombres de sus propiedades.</summary>
        Public Function GetEntityObject(ByVal Row As DataRow) As CLS_ProductoSatelliteInfo
            Dim info As New CLS_ProductoSatelliteInfo()
            For Each p In GetType(CLS_ProductoSatelliteInfo).GetProperties()
                If p.CanWrite AndAlso Row.Table.Columns.Contains(p.Name) AndAlso Not IsDBNull(Row(p.Name)) Then
                    Try
                        p.SetValue(info, Convert.ChangeType(Row(p.Name), p.PropertyType))
                    Catch ex As InvalidCastException
                    Catch ex As FormatException
                    End Try
                End If
            Next
            Return info
        End Function

        ''' <summary>Alta o cambio del producto según su nombre; devuelve su Id.</summary>
        Public Function SaveByName(ByVal Product As CLS_ProductoSatelliteInfo) As Integer
            Dim existing As CLS_ProductoSatelliteInfo = GetEntityObjectByName(Product.Name)
            Product.Id = If(existing Is Nothing, 0, existing.Id)
            Return Store().Save(Product)
        End Function

        ''' <summary>Cambia sólo la versión del producto de ese nombre (lo da de alta si no está); devuelve su Id.</summary>
        Public Function SaveVersionByName(ByVal Product As CLS_ProductoSatelliteInfo) As Integer
            Dim existing As CLS_ProductoSatelliteInfo = GetEntityObjectByName(Product.Name)
            If existing Is Nothing Then Return SaveByName(Product)
            existing.Version = Product.Version
            Return Store().Save(existing)
        End Function

        ''' <summary>
        ''' Alta o cambio, en DbMinetra, del producto de ese nombre en el proyecto en uso (CONFIG.ProjectCode):
        ''' su versión y sus fechas de instalación y vencimiento; devuelve su Id allí.
        ''' </summary>
        Public Function SaveByNameDbMinetra(ByVal Product As CLS_ProductoSatelliteInfo) As Integer
            Dim DateOrNull = Function(Value As DateTime) If(Value = DateTime.MinValue, DBNull.Value, CObj(Value))
            Return Convert.ToInt32(CLS_BookSql.ExecuteScalar(
"UPDATE dbo.Products SET SatelliteRevision = @Version, StartDateLicense = @Start, EndDateLicense = @End WHERE SerialProject = @Project AND RevisionProject = @Name;
IF @@ROWCOUNT = 0 INSERT INTO dbo.Products (SerialProject, RevisionProject, SatelliteRevision, StartDateLicense, EndDateLicense) VALUES (@Project, @Name, @Version, @Start, @End);
SELECT Id FROM dbo.Products WHERE SerialProject = @Project AND RevisionProject = @Name;",
                PROCNASA.[GLOBAL].CONFIG_CORP.DbMinetraConnectionString,
                New SqlParameter("@Project", CInt(PROCNASA.[GLOBAL].CONFIG.ProjectCode)), New SqlParameter("@Name", Product.Name),
                New SqlParameter("@Version", If(CObj(Product.Version), DBNull.Value)),
                New SqlParameter("@Start", DateOrNull(Product.InstallationDate)), New SqlParameter("@End", DateOrNull(Product.ExpirationDate))))
        End Function

    End Class

End Namespace
