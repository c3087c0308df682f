/*
 * Reads and writes comprobante metadata in the header table of the book named by BookName, and
 * runs several report queries on SQL Server plus one batch insert into Oracle. Most methods first
 * create a CLS_MAESTRA on the same connection string and ask it for the book's header or detail
 * table. When that name comes back blank they skip the database work and return 0 or null. Writes
 * pass a list of CLS_FieldValues to Functions.UpdateinBook or InsertinBook, while reads build SQL
 * text and run it through SqlHelper. Several methods overwrite the shared headerTableName field,
 * and most rethrow failures as a plain Exception that keeps only the original message.
 */
#region Usandos
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Security.AccessControl;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.CoreObjs;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using LORVAVEX.PROCNASA.DataAccess;
#endregion
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    public partial class CLS_gMaestraSAT_DAL : CLS_gMaestraDAL
    {
        /// <summary>
        /// Actualiza los Datos de Metadatos del Comprobante Fiscal Digital
        /// </summary>
        /// <param name="gMaestraInfo">Record.</param>
        /// <exception cref="Exception"></exception>
        public int UpdataMetadata(CLS_gMaestraInfo gMaestraInfo)
        {
            // Builds the full metadata column list from the record and updates the row whose ID is
            // gMaestraInfo.ID. Returns what UpdateinBook returns, or 0 when the record is null or
            // BookName has no header table.
            try
            {
                int intResult = 0;
                if (gMaestraInfo != null)
                {
                    // Text fields such as uuid and the RFC and name fields go through the
                    // two-argument constructor. Numeric and date values are turned into strings
                    // with ToString and tagged with a ModEnums.FieldType.
                    List<CLS_FieldValues> ArrDatos = new List<CLS_FieldValues>();
                    ArrDatos.Add(new CLS_FieldValues(FieldName.uuid, gMaestraInfo.uuid));
                    ArrDatos.Add(new CLS_FieldValues(FieldName.RFCEmisor, gMaestraInfo.RFCEmisor));
                    ArrDatos.Add(new CLS_FieldValues(FieldName.RazonSocialEmisor, gMaestraInfo.RazonSocialEmisor));
                    ArrDatos.Add(new CLS_FieldValues(FieldName.RFCReceptor, gMaestraInfo.RFCReceptor));
                    ArrDatos.Add(new CLS_FieldValues(FieldName.RazonSocialReceptor, gMaestraInfo.RazonSocialReceptor));
                    ArrDatos.Add(new CLS_FieldValues(FieldName.Año, gMaestraInfo.Año.ToString(), ModEnums.FieldType.Integer));
                    ArrDatos.Add(new CLS_FieldValues(FieldName.Mes, gMaestraInfo.Mes));
                    // DateTime.ToString without a format follows the current culture, so the text
                    // sent for FechaTimbrado and FechaFacturacion depends on the culture of the
                    // running thread.
                    ArrDatos.Add(new CLS_FieldValues(FieldName.FechaTimbrado, gMaestraInfo.FechaTimbrado.ToString(), ModEnums.FieldType.DateTime));
                    ArrDatos.Add(new CLS_FieldValues(FieldName.Total, gMaestraInfo.Total.ToString(), ModEnums.FieldType.Integer));
                    ArrDatos.Add(new CLS_FieldValues(FieldName.AgrupacionId, gMaestraInfo.AgrupacionId.ToString(), ModEnums.FieldType.Integer));
                    ArrDatos.Add(new CLS_FieldValues(FieldName.FechaFacturacion, gMaestraInfo.FechaFacturacion.ToString(), ModEnums.FieldType.DateTime));
                    ArrDatos.Add(new CLS_FieldValues(FieldName.TipoComprobante, gMaestraInfo.TipoComprobante.ToString()));
                    ArrDatos.Add(new CLS_FieldValues(FieldName.Origen, gMaestraInfo.Origen.ToString()));
                    // The boolean is stored as text: true becomes "1" and false becomes "0", both
                    // tagged as Integer.
                    ArrDatos.Add(new CLS_FieldValues(FieldName.Cancelado, gMaestraInfo.Cancelado ? "1" : "0", ModEnums.FieldType.Integer));
                    CLS_MAESTRA DAL_Maestra = new CLS_MAESTRA();
                    DAL_Maestra.ConnectionString = ConnectionString;
                    // The name lands in the shared headerTableName field, which other methods also
                    // overwrite. Here it only checks that BookName maps to a header table before
                    // any write.
                    headerTableName = DAL_Maestra.GetHeaderTableName(BookName);
                    if (!string.IsNullOrWhiteSpace(headerTableName))
                    {
                        // The row to change is picked only by gMaestraInfo.ID, so the caller must
                        // already hold that ID, for example from GetIDByUUID.
                        intResult = Functions.UpdateinBook(BookName, ArrDatos, null, gMaestraInfo.ID, ConnectionString);
                    }
                }
                return intResult;

            }
            catch (Exception ex)
            {
                // The new exception carries only the inner message, so the original type and stack
                // trace are not kept.
                throw new Exception(string.Format("Error al Actualizar el YGC de Metadatos: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Inserta los Datos de Metadatos del Comprobante Fiscal Digital
        /// </summary>
        /// <param name="gMaestraInfo">Record.</param>
        /// <exception cref="Exception"></exception>
        public int InsertMetadata(CLS_gMaestraInfo gMaestraInfo)
        {
            // Same column list as UpdataMetadata, but it adds a new row instead of targeting an
            // ID. Keep the two lists in step when a column is added.
            try
            {
                int intResult = 0;
                if (gMaestraInfo != null)
                {
                    List<CLS_FieldValues> ArrDatos = new List<CLS_FieldValues>();
                    ArrDatos.Add(new CLS_FieldValues(FieldName.uuid, gMaestraInfo.uuid));
                    ArrDatos.Add(new CLS_FieldValues(FieldName.RFCEmisor, gMaestraInfo.RFCEmisor));
                    ArrDatos.Add(new CLS_FieldValues(FieldName.RazonSocialEmisor, gMaestraInfo.RazonSocialEmisor));
                    ArrDatos.Add(new CLS_FieldValues(FieldName.RFCReceptor, gMaestraInfo.RFCReceptor));
                    ArrDatos.Add(new CLS_FieldValues(FieldName.RazonSocialReceptor, gMaestraInfo.RazonSocialReceptor));
                    ArrDatos.Add(new CLS_FieldValues(FieldName.Año, gMaestraInfo.Año.ToString(), ModEnums.FieldType.Integer));
                    ArrDatos.Add(new CLS_FieldValues(FieldName.Mes, gMaestraInfo.Mes));
                    ArrDatos.Add(new CLS_FieldValues(FieldName.FechaTimbrado, gMaestraInfo.FechaTimbrado.ToString(), ModEnums.FieldType.DateTime));
                    ArrDatos.Add(new CLS_FieldValues(FieldName.Total, gMaestraInfo.Total.ToString(), ModEnums.FieldType.Integer));
                    ArrDatos.Add(new CLS_FieldValues(FieldName.AgrupacionId, gMaestraInfo.AgrupacionId.ToString(), ModEnums.FieldType.Integer));
                    ArrDatos.Add(new CLS_FieldValues(FieldName.FechaFacturacion, gMaestraInfo.FechaFacturacion.ToString(), ModEnums.FieldType.DateTime));
                    ArrDatos.Add(new CLS_FieldValues(FieldName.TipoComprobante, gMaestraInfo.TipoComprobante.ToString()));
                    ArrDatos.Add(new CLS_FieldValues(FieldName.Origen, gMaestraInfo.Origen.ToString()));
                    ArrDatos.Add(new CLS_FieldValues(FieldName.Cancelado, gMaestraInfo.Cancelado ? "1" : "0", ModEnums.FieldType.Integer));
                    CLS_MAESTRA DAL_Maestra = new CLS_MAESTRA();
                    DAL_Maestra.ConnectionString = ConnectionString;
                    headerTableName = DAL_Maestra.GetHeaderTableName(BookName);
                    if (!string.IsNullOrWhiteSpace(headerTableName))
                    {
                        // No ID is passed here. A result of 0 from this method can also mean the
                        // record was null or the book had no header table.
                        intResult = Functions.InsertinBook(BookName, ArrDatos, null, ConnectionString);
                    }
                }
                return intResult;

            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Error al Insertar el YGC de Metadatos: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Trae el ID seleccionado de la Tabla Header.
        /// </summary>
        /// <param name="UUID">UUID</param>
        /// <returns>Identificador</returns>
        /// <exception cref="Exception"></exception>
        public int GetIDByUUID(string UUID)
        {
            // Finds the header-table ID for a uuid. Returns the first match's ID, or 0 when the
            // header table is unknown or no row matches.
            try
            {
                CLS_MAESTRA DAL_Maestra = new CLS_MAESTRA();
                DAL_Maestra.ConnectionString = ConnectionString;
                string headertable = DAL_Maestra.GetHeaderTableName(BookName.ToString());
                if (!string.IsNullOrEmpty(headertable))
                {
                    // Single quotes are doubled so a uuid containing ' stays inside the SQL string
                    // literal. A null UUID interpolates as empty text, giving WHERE uuid=''.
                    string safeUUID = UUID?.Replace("'", "''");
                    // WITH (NOLOCK) reads without waiting on writers, so rows from uncommitted
                    // transactions can be seen. Only the ID column is selected.
                    DataTable getdatatable = SqlHelper.ExecuteDatatable($"SELECT {CoreFoundation.eBOOK.DataLayer.FieldNames.ID} FROM {headertable} WITH (NOLOCK)  WHERE {FieldName.uuid}='{safeUUID}'",   ConnectionString);
                    // If several rows share the uuid, the first row returned wins, and the query
                    // sets no order. int.Parse throws if the ID text is not an integer, and the
                    // catch below wraps that error.
                    if (getdatatable != null && getdatatable.Rows.Count > 0)
                        return int.Parse(getdatatable.Rows[0][CoreFoundation.eBOOK.DataLayer.FieldNames.ID].ToString());
                }
                return 0;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Error al traer el ID del uuid: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Trae los datos de la Entity Object a través del Identificador de Uuid
        /// </summary>
        /// <param name="UUID">UUID</param>
        /// <returns>Datos Comprobante</returns>
        /// <exception cref="Exception"></exception>
        public CLS_gMaestraInfo GetEntityObjectsByUUID_Estatus(string UUID, string conn)
        {
            try
            {
                // Delegates to the base class with the SAT field-name set and the caller's conn
                // rather than ConnectionString. Both branches below return whatever the base call
                // gave.
                CLS_gMaestraInfo gMaestraInfo = base.GetEntityObjectsByUUID_Estatus(UUID, new CLS_gMaestraSATFieldNames(), conn);
                if (gMaestraInfo != null)
                {
                    return gMaestraInfo;
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Error al traer los datos del uuid: {0}", ex.Message));
            }
        }

        /// <summary>
        ///     Actualiza los datos del Estatus SAT Del comprobante Fiscal Digital
        /// </summary>
        /// <param name="gMaestraInfo">Objeto Maestra Documentos</param>
        /// <exception cref="Exception"></exception>
        public void ActualizarFechaEstatusSAT(CLS_gMaestraInfo gMaestraInfo)
        {
            try
            {
                // Stamps DTUpdated with the server time from GETDATE() and writes FechaCancelacion
                // into FechaEstatusSAT for the row with gMaestraInfo.ID.
                CLS_MAESTRA DAL_Maestra = new CLS_MAESTRA();
                DAL_Maestra.ConnectionString = ConnectionString;
                headerTableName = DAL_Maestra.GetHeaderTableName(BookName);
                if (!string.IsNullOrWhiteSpace(headerTableName))
                {
                    // A FechaCancelacion in year 1, which is DateTime's default value, is written
                    // as 19000101. Any other date is written as eight digits in the order year,
                    // month, day. A null gMaestraInfo throws here and is wrapped by the catch.
                    SqlHelper.ExecuteNonQuery($"UPDATE {headerTableName} SET {CoreFoundation.eBOOK.DataLayer.FieldNames.DTUpdated} = GETDATE(), FechaEstatusSAT = '{(gMaestraInfo.FechaCancelacion.Year.Equals(1) ? "19000101" : string.Format("{0}", gMaestraInfo.FechaCancelacion.ToString("yyyyMMdd")))}' WHERE {CoreFoundation.eBOOK.DataLayer.FieldNames.ID} = {gMaestraInfo.ID}",   ConnectionString);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Error en la Actualización de la Fecha del Estatus SAT: {0}", ex.Message));
            }

        }
        /// <summary>
        /// Trae los datos de la Entity Object a través del Identificador
        /// </summary>
        /// <param name="Id">Identificador</param>
        /// <returns>Datos Comprobante</returns>
        /// <exception cref="Exception"></exception>
        public DataTable GetEntityObject(int Id)
        {
            try
            {
                // Returns every column of the header row with the given Id. The method returns
                // null only when BookName has no header table.
                CLS_MAESTRA DAL_Maestra = new CLS_MAESTRA();
                DAL_Maestra.ConnectionString = ConnectionString;
                headerTableName = DAL_Maestra.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(headerTableName))
                {
                    return SqlHelper.ExecuteDatatable($"SELECT * FROM {headerTableName} WHERE {CoreFoundation.eBOOK.DataLayer.FieldNames.ID} = {Id}",   ConnectionString);
                }
            }
            catch (Exception ex)
            {
                // Only the message is rethrown. The original exception is not attached as an inner
                // exception.
                throw new Exception(ex.Message);
            }
            return null;
        }
        public DataTable GetTableSchema(string Book, string tipo)
        {
            try
            {
                // Reads at most one row so callers can inspect a table's columns. tipo "H" and "D"
                // turn Book into its header or detail table name. "T" and any other value,
                // including null, use Book itself as the table name.
                CLS_MAESTRA DAL_Maestra = new CLS_MAESTRA();
                DAL_Maestra.ConnectionString = ConnectionString;
                string query = string.Empty;
                switch (tipo)
                {
                    case "H":
                        query = DAL_Maestra.GetHeaderTableName(Book);
                        break;
                    case "D":
                        query = DAL_Maestra.GetDetailTableName(Book);
                        break;
                    case "T":
                        query = Book;
                        break;
                    default:
                        query = Book;
                        break;
                }
                // An empty resolved name gives null. Any failure also gives null, because the
                // catch below discards every exception.
                if (!string.IsNullOrEmpty(query))
                {
                    return SqlHelper.ExecuteDatatable($"SELECT TOP 1 * FROM {query} WITH (NOLOCK) ",   ConnectionString);
                }
            }
            catch (Exception)
            {
            }
            return null;
        }

        public List<string> getuuids(string fecha)
        {
            // Trims whitespace and any leading or trailing single quotes, then doubles the inner
            // ones. This lets fecha arrive with or without enclosing quotes and still form one SQL
            // literal.
            string fechaValor = fecha?.Trim().Trim('\'').Replace("'", "''");
            // Returns the UUID of every CoFcWkfEntradaFacturas row whose DateLastModified falls on
            // that calendar day, highest ID first. SQL Server must be able to convert the text to
            // a DATE. Nothing here catches errors, so failures reach the caller unchanged.
            return SqlHelper.ExecuteDatatable("select UUID FROM CoFcWkfEntradaFacturas WITH (NOLOCK) where CONVERT(DATE, DateLastModified) = '" + fechaValor + "' ORDER BY ID DESC",   ConnectionString).AsEnumerable().Select(dt => dt.Field<string>(CLS_MAESTRA.FieldNames.UUID)).ToList();
        }



        public DataTable GetComprobantesRechazados(int ANIO, int MES, int FILTROFECHA, string ORIGEN)
        {
            // Builds one batch with four SELECT statements and runs it through ExecuteDatatable.
            // What the caller receives from that batch depends on how that helper handles several
            // result sets.
            System.Text.StringBuilder SbQuery = new System.Text.StringBuilder();
            CLS_MAESTRA DAL_Maestra = new CLS_MAESTRA();
            DAL_Maestra.ConnectionString = ConnectionString;
            // The table is resolved for NAMES.INGRESOS, not BookName, and before the try, so a
            // failure here is not wrapped.
            string tabla = DAL_Maestra.GetHeaderTableName(NAMES.INGRESOS);

            try
            {
                SbQuery.AppendLine("DECLARE @Ingresos as tinyint ");
                SbQuery.AppendLine("set @Ingresos= 1  ");
                // First SELECT counts the rows with SatEstatus 'n' and gives the latest
                // DateLastModified year. It also echoes the caller's filters back as columns.
                SbQuery.AppendLine("select count(*) as CantidadArchivos " );
                SbQuery.AppendLine("		,max(getdate()) as Hora " );
                SbQuery.AppendLine("		,year(max(DateLastModified)) as AnioActual " );
                SbQuery.AppendLine(string.Format("		,{0} as AnioFiltro ", ANIO));
                SbQuery.AppendLine(string.Format("		,CONVERT(int,{0}) as MesFiltro ", MES));
                SbQuery.AppendLine(string.Format("		,CONVERT(int,{0}) as FiltroAnioActual", FILTROFECHA));
                // ORIGEN is trimmed, stripped of surrounding quotes and quote-doubled, then
                // converted to varchar(1), so only its first character reaches the result.
                SbQuery.AppendLine(string.Format("		,CONVERT(varchar(1),'{0}') as Origen", ORIGEN?.Trim().Trim('\'').Replace("'", "''")));
                SbQuery.AppendLine("  from CoFcWkfEntradaFacturas where SatEstatus='n' ");
                // Second SELECT gives the row count and latest-modified year of the ingresos
                // header table. Its AnioFiltro repeats AnioActual and does not use the ANIO
                // argument.
                SbQuery.AppendLine("select count(*) as CantidadArchivos " );
                SbQuery.AppendLine("		,max(getdate())as Hora " );
                SbQuery.AppendLine("		,year(max(DateLastModified)) as AnioActual " );
                SbQuery.AppendLine("		,year(max(DateLastModified)) as AnioFiltro " );
                SbQuery.AppendLine(string.Format("  from {0}", tabla));
                // Third SELECT reads the FTP connection settings stored in the configuration
                // database's gDocMaestraFilesConfig table.
                SbQuery.AppendLine("select ftpName ,ftpIPAddress ,ftpPort ");
                SbQuery.AppendLine("	   ,ftpFolder ,ftpUserName ");
                SbQuery.AppendLine("	   ,ftpUserPassword ,ftpUploadFolder ");
                SbQuery.AppendLine("  from belromex_GC_10000.dbo.gDocMaestraFilesConfig; ");
                SbQuery.AppendLine();

                // Fourth SELECT returns one row per distinct Ruta, RFCEmpresa, Id and Tasa. Ruta
                // joins DatabasePath and DomainID with a backslash, each cut to 36 characters.
                SbQuery.AppendLine("select Ruta ,RFCEmpresa ,IdGenConfig ,Tasa from(");
                SbQuery.AppendLine("SELECT max(   convert(varchar(36),i.DatabasePath) +  '\\' + convert(varchar(36),gc.DomainID)) as Ruta ,gc.RFCEmpresa as RFCEmpresa ,gc.Id as IdGenConfig ,gc.Tasa as Tasa ");
                SbQuery.AppendLine();

                SbQuery.AppendLine(" from belromex_GC_10000.dbo.gInterfaceObjects i" );
                // The left join keeps interface objects that have no gc row. Their gc columns are
                // null, and with + concatenation Ruta is null too.
                SbQuery.AppendLine(" left join belromex_GC_10000.dbo.gDocMaestraAGC gc " );
                SbQuery.AppendLine("     on gc.InterfaceID = i.id " );
                SbQuery.AppendLine();

                SbQuery.AppendLine("Group by convert(varchar(36),i.DatabasePath) +  '\\' + convert(varchar(36),gc.DomainID) " );
                SbQuery.AppendLine();

                SbQuery.AppendLine("	   ,gc.RFCEmpresa ,gc.Id ,gc.Tasa )a");
                SbQuery.AppendLine();

                return SqlHelper.ExecuteDatatable(SbQuery.ToString(),   ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }


        public DataTable GetFacturasCanceladasFenreVik(string FHAINI,string FHAFIN, bool Verificar,string TipoComprobante, string RFCEmpresa ,string ConexionExporacion, int IdConf)
        {
            System.Text.StringBuilder SbQuery = new System.Text.StringBuilder();
            string filtroCancelas = string.Empty;
            string filtroFecha = string.Empty;
            // The general configuration is read from ConexionExporacion before the try, so an
            // error there is not wrapped. Its TipoFecha picks the date column used when Verificar
            // is true.
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_GeneralConfig_BAL ClsGeneralConfig_BAL = new CLS_GeneralConfig_BAL();
            ClsGeneralConfig_BAL.ConnectionString = ConexionExporacion;
            CLS_GeneralConfig_Info _clsGeneralConfig_info = ClsGeneralConfig_BAL.GetGeneralConfigInfo();

            try
            {

                // TipoFecha "F" filters on FechaTimbrado. Any other value, including null, falls
                // through to FechaFacturacion.
                if (_clsGeneralConfig_info.TipoFecha == "F")
                {
                    filtroFecha = "FechaTimbrado";
                }
                else
                {
                    filtroFecha = "FechaFacturacion";
                }

                string fechaInicial = FHAINI?.Replace("'", "''");
                string fechaFinal = FHAFIN?.Replace("'", "''");
                if (Verificar)
                {
                    filtroCancelas = string.Format("and {0} between '{1}' and '{2}' and TipoComprobante in ('I','E') ", filtroFecha, fechaInicial, fechaFinal, TipoComprobante);
                }
                else
                {
                    filtroCancelas = string.Format("and (FechaEstatusSAT between '{1}' and '{2}' or  FechaProcesamiento between '{1}' and '{2}') and TipoComprobante in ('I','E') ", filtroFecha, fechaInicial, fechaFinal, TipoComprobante);
                }
                SbQuery.AppendLine("declare @CatTasa Table(Tasa nvarchar(200))");
                SbQuery.AppendLine("insert into @CatTasa(tasa)");
                SbQuery.AppendLine("	values('0.000000'),('0.020000'),('0.040000'),('0.080000'),('0.160000')");
                SbQuery.AppendLine("declare @Documentos As Table(ID int ,BookName nvarchar(100), Ruta nvarchar(max), RFCEmpresa nvarchar(50), Tasa decimal(10,2))");
                SbQuery.AppendLine("declare @ID int , @BookName nvarchar(100), @Tasa nvarchar(30)");
                // The temporary table lists each configuration's Id, BookName, RFCEmpresa and Tasa
                // for the given RFCEmpresa and IdConf. BookName is upper-cased and cut to 10
                // characters.
                SbQuery.AppendLine("create table #temp( ID int,BookName nvarchar(100),RFCEmpresa nvarchar(50),Tasa decimal(10,2))");
                SbQuery.AppendLine(string.Format("insert into #temp SELECT gc.Id as ID ,convert(varchar(10),upper(mh.BookName)) as BookName ,gc.RFCEmpresa as RFCEmpresa ,gc.Tasa as Tasa FROM belromex_GC_10000.dbo.gInterfaceObjects i WITH (NOLOCK) LEFT JOIN belromex_GC_10000.dbo.gDocMaestraAGC as gc WITH (NOLOCK) ON gc.InterfaceID = i.id inner join belromex_GC_10000.dbo.gDocMaestraHistoryConfig as mh WITH (NOLOCK) on mh.Id = gc.MaestraHistoriesId where gc.RFCEmpresa = '{0}'", RFCEmpresa?.Replace("'", "''")));
                SbQuery.AppendLine(string.Format("and gc.Id = {0}", IdConf));
                // A cursor walks #temp and copies matching configuration rows, with Ruta built
                // from DatabasePath and DomainID, into @Documentos. The final SELECT then joins
                // invoices with SatEstatus 'n' to those rows. The receptor RFC must equal BookName
                // under a binary collation, so case must match exactly. Tasa must match after
                // rounding to two decimals. Ruta comes back under the column name porcentaje.
                SbQuery.AppendLine(string.Format("declare RecorrerDocs cursor for select ID,BookName,Tasa from #temp; open RecorrerDocs; fetch next from RecorrerDocs into @ID,@BookName,@Tasa; while @@fetch_status = 0 begin insert into @Documentos (ID ,BookName, Ruta, RFCEmpresa, Tasa) SELECT gc.Id as ID ,convert(varchar(10),upper(mh.BookName)) as BookName, CONCAT(i.DatabasePath,'\\', gc.DomainID) as Ruta ,gc.RFCEmpresa as RFCEmpresa ,gc.Tasa as Tasa FROM belromex_GC_10000.dbo.gInterfaceObjects i WITH (NOLOCK) INNER JOIN belromex_GC_10000.dbo.gDocMaestraAGC as gc WITH (NOLOCK) ON gc.InterfaceID = i.id inner join belromex_GC_10000.dbo.gDocMaestraHistoryConfig as mh WITH (NOLOCK) on mh.Id = gc.MaestraHistoriesId where gc.RFCEmpresa = @BookName and gc.Id = @ID  and gc.Tasa = @Tasa; fetch next from RecorrerDocs into @ID,@BookName,@Tasa; end; close RecorrerDocs; deallocate RecorrerDocs; SELECT m.uuid AS Uuid, m.SatEstatus AS SatEstatus, UPPER(m.TipoComprobante) AS TipoComprobante, d.Tasa as tasa, d.Ruta as porcentaje FROM CoFcWkfEntradaFacturas m With (NOLOCK) inner join @Documentos d on d.BookName = m.RFCReceptor COLLATE SQL_Latin1_General_CP850_BIN2 where (m.SatEstatus = 'n') and d.Tasa = CONVERT(decimal(10,2),m.Tasa) "));
                // The filter is appended after the final WHERE clause, which is why both filter
                // strings begin with and.
                SbQuery.AppendLine(string.Format("{0}", filtroCancelas));

                return SqlHelper.ExecuteDatatable(SbQuery.ToString(),  ConexionExporacion);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        public DataTable GetCanceladosOracle(string m_Servidor, string m_protocolo, string m_puerto, string m_Service_Name, string m_database, string m_usuario, string m_password, string ListaUUIDs, DataTable DT_Aud, DevExpress.XtraSplashScreen.SplashScreenManager SP, string TablaCancelaciones)
        {
            Oracle.ManagedDataAccess.Client.OracleConnection OracleDB;
            string on_query = string.Empty;
            // The connection string is built from server, protocol, port, service name, user and
            // password. Nothing is opened until the try block below.
            OracleDB = new Oracle.ManagedDataAccess.Client.OracleConnection(String.Format("Data Source=(DESCRIPTION =(ADDRESS_LIST =(ADDRESS = (PROTOCOL = {0})(HOST = {1})(PORT = {2}))(CONNECT_DATA =(SERVER = DEDICATED)(SERVICE_NAME = {3})));User ID={4};Password={5}", m_protocolo,m_Servidor,m_puerto,m_Service_Name, m_usuario,m_password));
           
            try
            { 
                DataSet ds = new DataSet();
                OracleDB.Open();
                Oracle.ManagedDataAccess.Client.OracleCommand cmd = new Oracle.ManagedDataAccess.Client.OracleCommand();
                cmd.Connection = OracleDB;
                // ListaUUIDs is run as the complete SELECT text, and its rows fill a DataSet table
                // named TablaCancelaciones. The command builder derives the INSERT from that same
                // query, so the query must read a single table.
                cmd.CommandText = String.Format("{0}", ListaUUIDs);
                cmd.CommandType = CommandType.Text;
                Oracle.ManagedDataAccess.Client.OracleDataAdapter dbAdapter = new Oracle.ManagedDataAccess.Client.OracleDataAdapter();
                dbAdapter.SelectCommand = cmd;
                dbAdapter.Fill(ds, String.Format("{0}", TablaCancelaciones));
                Oracle.ManagedDataAccess.Client.OracleCommandBuilder builder = new Oracle.ManagedDataAccess.Client.OracleCommandBuilder(dbAdapter);
                dbAdapter.InsertCommand = builder.GetInsertCommand();
                DataTable dt = ds.Tables[0];
                // The generated INSERT is enlisted in one ReadCommitted transaction, so the new
                // rows are committed together or rolled back together.
                Oracle.ManagedDataAccess.Client.OracleTransaction transaction = OracleDB.BeginTransaction(IsolationLevel.ReadCommitted);
                dbAdapter.InsertCommand.Transaction = transaction;

                #region Insert Oracle
                // When the query returned no rows, every DT_Aud row is copied. Otherwise only
                // DT_Aud rows whose Auditoria_FC is not among the returned UUIDs are copied, so
                // UUIDs already present are not inserted again.
                if (dt.Rows.Count == 0)
                {
                    try
                    { 
                        int xc = 0;

                        foreach (DataRow dr in DT_Aud.Rows)
                        {
                            // Progress goes to the splash screen. In both branches the total shown
                            // is the full DT_Aud row count, for example 3 of 10 even when only 4
                            // rows are being copied.
                            xc += 1; SP.SetWaitFormDescription("Procesando... " + xc + " de " + DT_Aud.Rows.Count + "");
                            // Each copied row is marked Success in DT_Aud before the insert is
                            // sent, and DT_Aud is what the method returns.
                            dr["Result"] = "Success";
                            DataRow row = ds.Tables[TablaCancelaciones].NewRow();

                            row["UUID"] = dr["Auditoria_FC"].ToString();
                            // FechaEjecucion is today's date as zero-padded yyyyMMdd text, and
                            // ValidoHasta is the current time as zero-padded HHmmss text.
                            row["FechaEjecucion"] = DateTime.Today.Year + "" + DateTime.Today.Month.ToString().PadLeft(2, '0') + "" + DateTime.Today.Day.ToString().PadLeft(2, '0');
                            row["ValidoHasta"] =   DateTime.Now.Hour.ToString().PadLeft(2, '0') + "" + DateTime.Now.Minute.ToString().PadLeft(2, '0') +  "" +  DateTime.Now.Second.ToString().PadLeft(2, '0');
                            row["Resp"] = dr["Resp"].ToString(); 
                            ds.Tables[TablaCancelaciones].Rows.Add(row);
                        }

                    }
                    catch (Exception ex)
                    {
                        // An error while building rows rolls back the transaction and closes the
                        // connection. The error is then rethrown with its message only, and the
                        // outer catch wraps it again.
                        transaction.Rollback();
                        OracleDB.Close();
                        throw new Exception(ex.Message);
                    }

                }

                else if (dt.Rows.Count > 0)
                {
                    foreach (DataRow dr in dt.Rows)
                    {

                        if (string.IsNullOrEmpty(on_query))
                        {
                            // Builds a quoted, comma-separated list of the returned UUIDs, such as
                            // 'a', 'b', for the NOT IN filter used by DataTable.Select.
                            on_query = "'" + dr["UUID"].ToString() + "'";
                        }
                        else
                        {
                            on_query = on_query + ", " + "'" + dr["UUID"].ToString() + "'";
                        }
                    }
                    var dtrows = DT_Aud.Select(string.Format("Auditoria_FC NOT IN ({0})", on_query));
                    int xn = 0;
                    foreach (DataRow dr in dtrows)
                    {

                        xn += 1; SP.SetWaitFormDescription("Procesando... " + xn + " de " + DT_Aud.Rows.Count + "");
                        dr["Result"] = "Success";
                        DataRow row = ds.Tables[TablaCancelaciones].NewRow();

                        row["UUID"] = dr["Auditoria_FC"].ToString();
                        row["FechaEjecucion"] = DateTime.Today.Year + "" + DateTime.Today.Month.ToString().PadLeft(2, '0') + "" + DateTime.Today.Day.ToString().PadLeft(2, '0');
                        row["ValidoHasta"] = DateTime.Now.Hour.ToString().PadLeft(2, '0') + "" + DateTime.Now.Minute.ToString().PadLeft(2, '0') + "" + DateTime.Now.Second.ToString().PadLeft(2, '0');
                        row["Resp"] = dr["Resp"].ToString();
                        ds.Tables[TablaCancelaciones].Rows.Add(row);
                    }
                }

            #endregion
                try
                {
                    // Update sends each pending added row through the generated INSERT inside the
                    // transaction. The commit happens only if every row succeeds.
                    dbAdapter.Update(ds, TablaCancelaciones);
                    transaction.Commit();
                }
                catch (Exception ex)
                {
                    transaction.Rollback();
                    OracleDB.Close();
                    throw new Exception(ex.Message);
                }
                // On success the connection is disposed before returning, and finally still calls
                // Close afterwards.
                OracleDB.Dispose();
                return DT_Aud;
            }
            catch (Exception ex)
            {
                OracleDB.Close();
                throw new Exception(ex.Message);
            }
            finally
            {

                // Runs on every path, so the connection is closed even after the earlier Close or
                // Dispose calls.
                OracleDB.Close();
            }
           
        }

        public DataTable GetStructureFenreVik()
        {
            // Same cursor batch as GetFacturasCanceladasFenreVik, but with no RFCEmpresa, IdConf
            // or date filter. It runs on ConnectionString and returns only the Uuid column of
            // invoices with SatEstatus 'n'.
            System.Text.StringBuilder SbQuery = new System.Text.StringBuilder();
            
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_GeneralConfig_BAL ClsGeneralConfig_BAL = new CLS_GeneralConfig_BAL();
            ClsGeneralConfig_BAL.GetGeneralConfigInfo();

            try
            {

                SbQuery.AppendLine("declare @CatTasa Table(Tasa nvarchar(200))");
                SbQuery.AppendLine("insert into @CatTasa(tasa)");
                SbQuery.AppendLine("	values('0.000000'),('0.020000'),('0.040000'),('0.080000'),('0.160000')");
                SbQuery.AppendLine("declare @Documentos As Table(ID int ,BookName nvarchar(100), Ruta nvarchar(max), RFCEmpresa nvarchar(50), Tasa decimal(10,2))");
                SbQuery.AppendLine("declare @ID int , @BookName nvarchar(100), @Tasa nvarchar(30)");
                SbQuery.AppendLine("create table #temp( ID int,BookName nvarchar(100),RFCEmpresa nvarchar(50),Tasa decimal(10,2))");
                SbQuery.AppendLine("insert into #temp SELECT gc.Id as ID ,convert(varchar(10),upper(mh.BookName)) as BookName ,gc.RFCEmpresa as RFCEmpresa ,gc.Tasa as Tasa FROM belromex_GC_10000.dbo.gInterfaceObjects i WITH (NOLOCK) LEFT JOIN belromex_GC_10000.dbo.gDocMaestraAGC as gc WITH (NOLOCK) ON gc.InterfaceID = i.id inner join belromex_GC_10000.dbo.gDocMaestraHistoryConfig as mh WITH (NOLOCK) on mh.Id = gc.MaestraHistoriesId");
                // Unlike GetFacturasCanceladasFenreVik, the query inside the cursor left-joins
                // gDocMaestraAGC. The final match still uses the binary collation on BookName and
                // the two-decimal Tasa comparison.
                SbQuery.AppendLine(string.Format("declare RecorrerDocs cursor for select ID,BookName,Tasa from #temp; open RecorrerDocs; fetch next from RecorrerDocs into @ID,@BookName,@Tasa; while @@fetch_status = 0 begin insert into @Documentos (ID ,BookName, Ruta, RFCEmpresa, Tasa) SELECT gc.Id as ID ,convert(varchar(10),upper(mh.BookName)) as BookName, CONCAT(i.DatabasePath,'\\', gc.DomainID) as Ruta ,gc.RFCEmpresa as RFCEmpresa ,gc.Tasa as Tasa FROM belromex_GC_10000.dbo.gInterfaceObjects i WITH (NOLOCK) LEFT JOIN belromex_GC_10000.dbo.gDocMaestraAGC as gc WITH (NOLOCK) ON gc.InterfaceID = i.id inner join belromex_GC_10000.dbo.gDocMaestraHistoryConfig as mh WITH (NOLOCK) on mh.Id = gc.MaestraHistoriesId where gc.RFCEmpresa = @BookName and gc.Id = @ID  and gc.Tasa = @Tasa; fetch next from RecorrerDocs into @ID,@BookName,@Tasa; end; close RecorrerDocs; deallocate RecorrerDocs; SELECT m.uuid AS Uuid FROM CoFcWkfEntradaFacturas m With (NOLOCK) inner join @Documentos d on d.BookName = m.RFCReceptor COLLATE SQL_Latin1_General_CP850_BIN2 where (m.SatEstatus = 'n') and d.Tasa = CONVERT(decimal(10,2),m.Tasa)"));

                return SqlHelper.ExecuteDatatable(SbQuery.ToString(),   ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        public int UpdateCalendarioPago(CLS_gMaestraInfo gMaestraInfo, string Conn)
        {
            try
            {
                // Writes only Observaciones1 for the row with gMaestraInfo.ID. Conn is used both
                // to resolve the header table and for the update. Returns 0 for a null record or
                // when no header table is found.
                int intResult = 0;
                if (gMaestraInfo != null)
                {
                    List<CLS_FieldValues> ArrDatos = new List<CLS_FieldValues>();
                    ArrDatos.Add(new CLS_FieldValues(FieldName.Observaciones1, gMaestraInfo.Observaciones1));
                    CLS_MAESTRA DAL_Maestra = new CLS_MAESTRA();
                    DAL_Maestra.ConnectionString = Conn;
                    headerTableName = DAL_Maestra.GetHeaderTableName(BookName);
                    if (!string.IsNullOrWhiteSpace(headerTableName))
                    {
                        intResult = Functions.UpdateinBook(BookName, ArrDatos, null, gMaestraInfo.ID, Conn);
                    }
                }
                return intResult;

            }
            catch (Exception ex)
            {
                // The message is the same as in UpdataMetadata, so the text alone does not show
                // which of the two methods failed.
                throw new Exception(string.Format("Error al Actualizar el YGC de Metadatos: {0}", ex.Message));
            }
        }
    }
}
