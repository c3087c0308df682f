/*
 * Data access for SAT voucher records, built on CLS_gComprobanteDAL and pointed at the
 * gComprobanteSAT book by overriding its book names and field-name sets, so inherited base logic
 * uses the SAT tables too. Each method asks CLS_MAESTRA for the physical header or detail table
 * behind BookName and skips its work when that name comes back empty. The class generates the text
 * of a reporting stored procedure, adds columns to the header and detail tables, inserts or
 * updates header metadata through the Functions helpers, and looks up a header id by UUID.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using System.Data;
using LORVAVEX.PROCNASA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using System.Windows.Forms;
using Oracle.ManagedDataAccess.Client;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    /// <summary>
    /// Every method opens a new CLS_MAESTRA with this instance's ConnectionString, so that property
    /// must be set before any call.
    /// </summary>
    public class CLS_gComprobanteSAT_DAL : CLS_gComprobanteDAL
    {
        /// <summary>
        /// Column-name set returned by the FieldName override; the script builder and both metadata
        /// lists take their header column names from it.
        /// </summary>
        private CLS_gComprobanteSATFieldNames _fieldName = new CLS_gComprobanteSATFieldNames();
        /// <summary>
        /// Column-name set returned by the DetalleFieldName override; the script builder takes its
        /// detail column names from it.
        /// </summary>
        private VoucherDetailFieldNames _mdetailfieldName = new VoucherDetailFieldNames();
        public CLS_gComprobanteSAT_DAL() { }
        /// <summary>
        /// Logical detail book name, exposed for the base class.
        /// </summary>
        public override object BookDetailName
        {
            get { return "gComprobanteDetalleSAT"; }
        }

        /// <summary>
        /// Logical header book name; every method here passes it to CLS_MAESTRA to resolve the real
        /// table names, so changing it changes which tables all of them touch.
        /// </summary>
        public override object BookName
        {
            get { return "gComprobanteSAT"; }
        }

        public override CLS_gComprobanteInfo.FieldNames FieldName
        {
            get { return _fieldName; }
        }

        public override CLS_gComprobanteDetalleInfo.FieldNames DetalleFieldName
        {
            get { return _mdetailfieldName; }
        }

        public override string GetStoredProcedureScript()
        {
            CLS_MAESTRA maestra = new CLS_MAESTRA { ConnectionString = ConnectionString };
            string ls_HeaderName = maestra.GetHeaderTableName(BookName.ToString());
            string ls_DetailName = maestra.GetDetailTableName(BookName.ToString());
            if (!string.IsNullOrEmpty(ls_DetailName) && !string.IsNullOrEmpty(ls_HeaderName))
            {
                // Used only for its BookName and FieldName, which name the master table and its
                // columns in the generated SQL.
                CLS_gMaestraSAT_DAL _gMaestraSATDBInfo = new CLS_gMaestraSAT_DAL();
                StringBuilder sbSQL = new StringBuilder(@"CREATE PROCEDURE [dbo].[gComprobanteSAT_SP] (  @igMaestra int,  @msgError nvarchar(max) output) AS BEGIN");
                sbSQL.AppendLine();
                // Each fragment prefixes columns with the upper-cased table name, so the text
                // reads like HEADER.COLUMN; the trailing commas chain the fragments into one
                // select list.
                sbSQL.Append(string.Format(@"SELECT  {0}.{1}, {0}.{2}, {0}.{3}, {4}.idg AS idgMaestraSAT, ", ls_HeaderName.ToUpper(), FieldName.IdgMaestra.ToUpper(), FieldName.Total.ToUpper(), FieldName.Subtotal.ToUpper(), _gMaestraSATDBInfo.BookName.ToUpper()));
                sbSQL.Append(string.Format(@"{0}.{1},{0}.{2}, {0}.{3},", ls_HeaderName.ToUpper(), FieldName.Iva.ToUpper(), FieldName.FechaTimbrado.ToUpper(), FieldName.UUID.ToUpper()));
                sbSQL.AppendLine(string.Format(@"{0}.{1} ,{0}.{2}, {0}.{3} ,", ls_HeaderName.ToUpper(), FieldName.Serie.ToUpper(), FieldName.SelloSAT.ToUpper(), FieldName.SelloCFD.ToUpper()));
                sbSQL.Append(string.Format(@"{0}.{1}, {0}.{2}, {0}.{3},", ls_HeaderName.ToUpper(), FieldName.ReceptorRFC.ToUpper(), FieldName.ReceptorRazonSocial.ToUpper(), FieldName.ReceptorPais.ToUpper()));
                sbSQL.AppendLine(string.Format(@"{0}.{1},{0}.{2}, {0}.{3},", ls_HeaderName.ToUpper(), FieldName.ReceptorNoExterior.ToUpper(), FieldName.ReceptorMunicipio.ToUpper(), FieldName.ReceptorEstado.ToUpper()));
                sbSQL.AppendLine(string.Format(@"{0}.{1},{0}.{2}, {0}.{3},", ls_HeaderName.ToUpper(), FieldName.ReceptorColonia.ToUpper(), FieldName.ReceptorCodigoPostal.ToUpper(), FieldName.ReceptorCalle.ToUpper()));
                sbSQL.Append(string.Format(@"{0}.{1},{0}.{2}, {0}.{3},", ls_HeaderName.ToUpper(), FieldName.NoCertificadoSAT.ToUpper(), FieldName.FormaDePago.ToUpper(), FieldName.Folio.ToUpper()));
                sbSQL.AppendLine(string.Format(@"{0}.{1},{0}.{2}, {0}.{3} ,", ls_HeaderName.ToUpper(), FieldName.EmisorRFC.ToUpper(), FieldName.EmisorRazonSocial.ToUpper(), FieldName.EmisorPais.ToUpper()));
                sbSQL.Append(string.Format(@"{0}.{1},{0}.{2}, {0}.{3},", ls_HeaderName.ToUpper(), FieldName.EmisorNoExterior.ToUpper(), FieldName.EmisorMunicipio.ToUpper(), FieldName.EmisorEstado.ToUpper()));
                sbSQL.AppendLine(string.Format(@"{0}.{1},{0}.{2}, {0}.{3}, {0}.{4},{0}.{5},{0}.{6},", ls_HeaderName.ToUpper(), FieldName.EmisorColonia.ToUpper(), FieldName.EmisorCodigoPostal.ToUpper(), FieldName.EmisorCalle.ToUpper(), FieldName.ReceptorUsoCFDI, FieldName.CfdiRelacionadoTipoRelacion, FieldName.CfdiRelacionadoUUID));
                sbSQL.AppendLine(string.Format(@"{0}.{1},{0}.{2},{0}.{3},{0}.{4},{0}.{5}", _gMaestraSATDBInfo.BookName.ToUpper(), _gMaestraSATDBInfo.FieldName.IdgMaestra.ToUpper(), _gMaestraSATDBInfo.FieldName.ReceptorCalle.ToUpper(), _gMaestraSATDBInfo.FieldName.EmisorCalle.ToUpper(), _gMaestraSATDBInfo.FieldName.FechaFacturacion.ToUpper(), _gMaestraSATDBInfo.FieldName.Descripcion.ToUpper()));
                // #Maestra gets one row for each header row whose master id column matches a
                // master row with idg equal to @igMaestra, combining header and master columns.
                sbSQL.AppendLine(string.Format(@" into #Maestra FROM {0} ,{1}  WHERE gMaestraSAT.idg = @igMaestra AND {1}.{2} = {0}.idg ", _gMaestraSATDBInfo.BookName.ToUpper(), ls_HeaderName.ToUpper(), FieldName.IdgMaestra.ToUpper()));
                // #Cabecero keeps discount, payment conditions and CFD seal for each header row of
                // the requested master.
                sbSQL.AppendLine(string.Format(@" select {0}.{1}, {0}.{2} ,{0}.{3} ", ls_HeaderName.ToUpper(), FieldName.Descuento.ToUpper(), FieldName.CondicionesDePago.ToUpper(),FieldName.SelloCFD.ToUpper()));
                sbSQL.AppendLine(string.Format(@" into #Cabecero from {0} where {1}.{2} = @igMaestra", ls_HeaderName.ToUpper(), ls_HeaderName.ToUpper(), FieldName.IdgMaestra.ToUpper()));
                // #Detalle collects the line-item values of every detail row belonging to the
                // requested master.
                sbSQL.Append(string.Format(@"SELECT {0}.{1}, {0}.{2},{0}.{3},", ls_DetailName.ToUpper(), DetalleFieldName.ValorUnitario.ToUpper(), DetalleFieldName.Importe.ToUpper(),DetalleFieldName.Cantidad.ToUpper()));
                sbSQL.AppendLine(string.Format(@"{0}.{1},{0}.{2}, {0}.{3}, {0}.{4},{0}.{5}", ls_DetailName.ToUpper(), DetalleFieldName.Unidad.ToUpper(), DetalleFieldName.NoIdentificacion.ToUpper(), DetalleFieldName.Descripcion.ToUpper(), DetalleFieldName.ClaveProdServ, DetalleFieldName.ClaveUnidad));
                sbSQL.AppendLine(string.Format(@"into #Detalle FROM	 {0} WHERE	 {1}.{2} = @igMaestra order by  {3},{4} desc", ls_DetailName.ToUpper(), ls_DetailName.ToUpper(), DetalleFieldName.IdgMaestra.ToUpper(), DetalleFieldName.idg.ToUpper(), DetalleFieldName.ClaveProdServ));

                // The left join keeps master rows that have no detail lines, with nulls in the
                // detail columns; it needs a column named IDGGMAESTRASAT in both temporary tables.
                sbSQL.AppendLine(" select t1.*, t2.* from #Maestra t1 left join #Detalle t2 ON t1.IDGGMAESTRASAT=t2.IDGGMAESTRASAT");
                sbSQL.AppendLine(string.Format(@" select * from #Cabecero"));
                // The temporary tables are dropped before END, after both result sets have been
                // produced.
                sbSQL.AppendLine("drop table #Detalle");
                sbSQL.AppendLine("drop table #Maestra");
                sbSQL.AppendLine(@"DROP TABLE #Cabecero");
                sbSQL.AppendLine(@"END");
                return sbSQL.ToString();
            }
            return string.Empty;
        }

        /// <summary>
        /// Adds a nullable nvarchar(500) column named PAGO to the header table. Any exception is
        /// caught and discarded, so a second run, where SQL Server rejects adding an existing
        /// column, fails silently.
        /// </summary>
        public void AltergComprobanteENC()
        {
            try
            {
                CLS_MAESTRA maestra = new CLS_MAESTRA { ConnectionString = ConnectionString };
                string ls_HeaderName = maestra.GetHeaderTableName(BookName.ToString());
                if (!string.IsNullOrEmpty(ls_HeaderName))
                {
                    SqlHelper.ExecuteNonQuery(string.Format(" ALTER TABLE {0} ADD {1} nvarchar(500) NULL; ", ls_HeaderName, "PAGO"), ConnectionString, 99);
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Updates the header row identified by gComprobanteSAT.Id with eight values: UUID, issuer
        /// and receiver RFC and business name, stamp date, total and master id. Each is a name,
        /// value and type triple. It returns the result of Functions.UpdateinBook, or 0 when the
        /// input is null or the header table name is blank.
        /// </summary>
        public int UpdateMetadata(CLS_gComprobanteInfo gComprobanteSAT)
        {
            int _returnValue = 0;
            try
            {
                if (gComprobanteSAT != null)
                {
                    List<CLS_FieldValues> listfields = new List<CLS_FieldValues>();
                    listfields.Add(new CLS_FieldValues(FieldName.UUID, gComprobanteSAT.UUID, ModEnums.FieldType.string_));
                    listfields.Add(new CLS_FieldValues(FieldName.EmisorRFC, gComprobanteSAT.EmisorRFC, ModEnums.FieldType.string_));
                    listfields.Add(new CLS_FieldValues(FieldName.EmisorRazonSocial, gComprobanteSAT.EmisorRazonSocial, ModEnums.FieldType.string_));
                    listfields.Add(new CLS_FieldValues(FieldName.ReceptorRFC, gComprobanteSAT.ReceptorRFC, ModEnums.FieldType.string_));
                    listfields.Add(new CLS_FieldValues(FieldName.ReceptorRazonSocial, gComprobanteSAT.ReceptorRazonSocial, ModEnums.FieldType.string_));
                    // Dates and numbers are passed as strings, and the FieldType tag tells the
                    // helper how to treat each one.
                    listfields.Add(new CLS_FieldValues(FieldName.FechaTimbrado, gComprobanteSAT.FechaTimbrado.ToString(), ModEnums.FieldType.date));
                    listfields.Add(new CLS_FieldValues(FieldName.Total, gComprobanteSAT.Total.ToString(), ModEnums.FieldType.numeric));
                    listfields.Add(new CLS_FieldValues(FieldName.IdgMaestra, gComprobanteSAT.IdgMaestra.ToString(), ModEnums.FieldType.numeric));
                    CLS_MAESTRA _maestra = new CLS_MAESTRA { ConnectionString = ConnectionString };
                    string ls_HeaderName = _maestra.GetHeaderTableName(BookName.ToString());
                    // The resolved table name is used only as a guard; the helper receives the
                    // logical BookName.
                    if (!string.IsNullOrWhiteSpace(ls_HeaderName))
                    {
                        _returnValue = Functions.UpdateinBook(BookName.ToString(), listfields, null, gComprobanteSAT.Id, ConnectionString);
                    }
                }
            }
            catch (Exception ex)
            {
                // Only the message of the caught exception is carried into the new one, prefixed
                // with a tag that names the operation.
                throw new Exception(string.Format("Glodat*AltaComprobante*OnUpdateMetadata - {0}", ex.Message));
            }
            return _returnValue;
        }
        /// <summary>
        /// Inserts a header row with the same values as UpdateMetadata plus InvoiceDate, nine in
        /// all. It returns the result of Functions.InsertinBook, or 0 when the input is null or the
        /// header table name is blank.
        /// </summary>
        public int InsertMetadata(CLS_gComprobanteInfo gComprobanteSAT)
        {
            int _returnValue = 0;
            try
            {
                if (gComprobanteSAT != null)
                {
                    List<CLS_FieldValues> listfields = new List<CLS_FieldValues>();
                    listfields.Add(new CLS_FieldValues(FieldName.UUID, gComprobanteSAT.UUID, ModEnums.FieldType.string_));
                    listfields.Add(new CLS_FieldValues(FieldName.EmisorRFC, gComprobanteSAT.EmisorRFC, ModEnums.FieldType.string_));
                    listfields.Add(new CLS_FieldValues(FieldName.EmisorRazonSocial, gComprobanteSAT.EmisorRazonSocial, ModEnums.FieldType.string_));
                    listfields.Add(new CLS_FieldValues(FieldName.ReceptorRFC, gComprobanteSAT.ReceptorRFC, ModEnums.FieldType.string_));
                    listfields.Add(new CLS_FieldValues(FieldName.ReceptorRazonSocial, gComprobanteSAT.ReceptorRazonSocial, ModEnums.FieldType.string_));
                    listfields.Add(new CLS_FieldValues(FieldName.FechaTimbrado, gComprobanteSAT.FechaTimbrado.ToString(), ModEnums.FieldType.date));
                    listfields.Add(new CLS_FieldValues(FieldName.Total, gComprobanteSAT.Total.ToString(), ModEnums.FieldType.numeric));
                    listfields.Add(new CLS_FieldValues(FieldName.InvoiceDate, gComprobanteSAT.InvoiceDate.ToString(), ModEnums.FieldType.date));
                    listfields.Add(new CLS_FieldValues(FieldName.IdgMaestra, gComprobanteSAT.IdgMaestra.ToString(), ModEnums.FieldType.numeric));
                    CLS_MAESTRA _maestra = new CLS_MAESTRA { ConnectionString = ConnectionString };
                    string ls_HeaderName = _maestra.GetHeaderTableName(BookName.ToString());
                    if (!string.IsNullOrWhiteSpace(ls_HeaderName))
                    {
                        _returnValue = Functions.InsertinBook(BookName.ToString(),listfields, null, ConnectionString);
                    }
                }
            }
            catch (Exception ex)
            {
                // Same wrapping as in UpdateMetadata, with a tag naming the insert.
                throw new Exception(string.Format("Glodat*AltaComprobante*OnInsertMetadata - {0}", ex.Message));
            }
            return _returnValue;
        }

        /// <summary>
        /// Returns the IDG of the first header row whose UUID equals the argument, or 0 when no row
        /// matches or the header table cannot be resolved.
        /// </summary>
        public int GetIDByUUID(string UUID)
        {
            try
            {
                CLS_MAESTRA maestra = new CLS_MAESTRA { ConnectionString = ConnectionString };
                string ls_HeaderName = maestra.GetHeaderTableName(BookName.ToString());
                if (!string.IsNullOrEmpty(ls_HeaderName))
                {
                    DataTable oDt = null;
                    // A null UUID becomes an empty string, and single quotes are doubled so the
                    // value stays inside the SQL literal: ab'c becomes 'ab''c'.
                    string safeUUID = (UUID ?? string.Empty).Replace("'", "''");
                    oDt = SqlHelper.ExecuteDatatable(string.Format("SELECT {0} FROM {1} WHERE {2} = '{3}'", "IDG", ls_HeaderName, "UUID", safeUUID), ConnectionString, 0);
                    if (oDt != null && oDt.Rows.Count > 0)
                    {
                        // int.Parse throws if IDG is null or not an integer; the catch below wraps
                        // that error.
                        return int.Parse(oDt.Rows[0]["IDG"].ToString());
                    }
                }
                return 0;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Glodat*AltaComprobante*OnObtenerIDPorUUID - {0}", ex.Message));
            }
        }

        /// <summary>
        /// Adds a nullable nvarchar(250) column named IVA to the detail table. Unlike
        /// AltergComprobanteENC, errors are rethrown, so calling it when the column already exists
        /// raises an exception.
        /// </summary>
        public void AlterTableFieldIva()
        {
            try
            {
                CLS_MAESTRA maestra = new CLS_MAESTRA { ConnectionString = ConnectionString };
                string ls_DetailName = maestra.GetDetailTableName(BookName.ToString());
                if (!string.IsNullOrEmpty(ls_DetailName))
                {
                    SqlHelper.ExecuteNonQuery(string.Format(" ALTER TABLE {0} ADD {1} nvarchar(250) NULL; ", ls_DetailName, "IVA"), ConnectionString, 99);
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Adds a nullable nvarchar(250) column named IEPS to the detail table, with the same
        /// rethrow behaviour as AlterTableFieldIva.
        /// </summary>
        public void AlterTableFieldIEPS()
        {
            try
            {
                CLS_MAESTRA maestra = new CLS_MAESTRA { ConnectionString = ConnectionString };
                string ls_DetailName = maestra.GetDetailTableName(BookName.ToString());
                if (!string.IsNullOrEmpty(ls_DetailName))
                {
                    SqlHelper.ExecuteNonQuery(string.Format(" ALTER TABLE {0} ADD {1} nvarchar(250) NULL; ", ls_DetailName, "IEPS"), ConnectionString, 99);
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
    }
}
