/*
 * Handles writes and yearly report queries for master records on top of CLS_gMaestraDAL. Each
 * update method turns a CLS_gMaestraInfo into a list of field, text value and FieldType entries.
 * It then builds a CLS_MAESTRA on the inherited ConnectionString and looks up the header table
 * name for BookName, storing it in the inherited headerTableName field. Only when that name is
 * non-blank does it pass the list and the record ID to Functions.UpdateinBook and return that
 * result; otherwise it returns 0. The three report methods fill a Hashtable of stored procedure
 * parameters, including the current user's initials from GLOBAL, and return the DataTable that
 * SqlHelper produces against GLOBAL.CONFIG.SystemConnectionString.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using LORVAVEX.PROCNASA.DataAccess;
using LORVAVEX.PROCNASA;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    public partial class CLS_gMaestraSAT_DAL : CLS_gMaestraDAL
    {
        /// <summary>
        /// Writes almost every column of one record, keyed by gMaestraInfo.ID. A null argument or a
        /// blank header table name both give 0 without touching the database, so a 0 result also
        /// covers those cases.
        /// </summary>
        public override int Update(CLS_gMaestraInfo gMaestraInfo)
        {
            if (gMaestraInfo != null)
            {
                // Every value is passed as text. Numbers and dates go through parameterless
                // ToString(), so their format follows the current culture. For example, an Iva of
                // 16.5 becomes "16.5" under a period-decimal culture and "16,5" under a
                // comma-decimal one.
                List<CLS_FieldValues> _sParam = new List<CLS_FieldValues>();
                // FechaTimbrado is always sent, whatever its year, unlike FechaPago and
                // FechaFacturacion further down.
                _sParam.Add(new CLS_FieldValues(FieldName.FechaTimbrado, gMaestraInfo.FechaTimbrado.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date));
                _sParam.Add(new CLS_FieldValues(FieldName.Folio, gMaestraInfo.Folio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                _sParam.Add(new CLS_FieldValues(FieldName.Iva, gMaestraInfo.Iva.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                _sParam.Add(new CLS_FieldValues(FieldName.Origen, gMaestraInfo.Origen, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                _sParam.Add(new CLS_FieldValues(FieldName.IdPDF, gMaestraInfo.IdPDF.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                _sParam.Add(new CLS_FieldValues(FieldName.RazonSocialEmisor, gMaestraInfo.RazonSocialEmisor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                _sParam.Add(new CLS_FieldValues(FieldName.RazonSocialReceptor, gMaestraInfo.RazonSocialReceptor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                _sParam.Add(new CLS_FieldValues(FieldName.RFCEmisor, gMaestraInfo.RFCEmisor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                _sParam.Add(new CLS_FieldValues(FieldName.RFCReceptor, gMaestraInfo.RFCReceptor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                _sParam.Add(new CLS_FieldValues(FieldName.Serie, gMaestraInfo.Serie, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                _sParam.Add(new CLS_FieldValues(FieldName.Subtotal, gMaestraInfo.Subtotal.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                _sParam.Add(new CLS_FieldValues(FieldName.Total, gMaestraInfo.Total.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                _sParam.Add(new CLS_FieldValues(FieldName.XML, gMaestraInfo.XML, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                // The ID goes into the list typed as PrimaryKey and is also handed to UpdateinBook
                // as a separate argument.
                _sParam.Add(new CLS_FieldValues(FieldName.ID, gMaestraInfo.ID.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.PrimaryKey));
                _sParam.Add(new CLS_FieldValues(FieldName.TipoComprobante, gMaestraInfo.TipoComprobante, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                _sParam.Add(new CLS_FieldValues(FieldName.AgrupacionId, gMaestraInfo.AgrupacionId.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                _sParam.Add(new CLS_FieldValues(FieldName.Año, gMaestraInfo.Año.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                _sParam.Add(new CLS_FieldValues(FieldName.Mes, gMaestraInfo.Mes, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                // Booleans are sent as "1" or "0" with FieldType.Decimal. For example, Cancelado
                // true becomes "1". IsValid and CanceladoContabilizado follow the same mapping.
                _sParam.Add(new CLS_FieldValues(FieldName.Cancelado, gMaestraInfo.Cancelado ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                _sParam.Add(new CLS_FieldValues(FieldName.Moneda, gMaestraInfo.Moneda, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                _sParam.Add(new CLS_FieldValues(FieldName.TipoDeCambio, gMaestraInfo.TipoDeCambio.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                _sParam.Add(new CLS_FieldValues(FieldName.Informacion, gMaestraInfo.Informacion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                _sParam.Add(new CLS_FieldValues(FieldName.IsValid, gMaestraInfo.IsValid ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                _sParam.Add(new CLS_FieldValues(FieldName.ClaveNomina, gMaestraInfo.ClaveNomina, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                _sParam.Add(new CLS_FieldValues(FieldName.TipoNomina, gMaestraInfo.TipoNomina, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                _sParam.Add(new CLS_FieldValues(FieldName.PeriodicidadPago, gMaestraInfo.PeriodicidadPago, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                // A date whose year is 1900 or earlier is left out of the list entirely, so that
                // column gets no value from this call. For example, an unset DateTime has year 1
                // and is skipped, while 2023-05-10 is sent.
                if (gMaestraInfo.FechaPago.Year > 1900)
                {
                    _sParam.Add(new CLS_FieldValues(FieldName.FechaPago, gMaestraInfo.FechaPago.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date));
                }
                if (gMaestraInfo.FechaFacturacion.Year > 1900)
                {
                    _sParam.Add(new CLS_FieldValues(FieldName.FechaFacturacion, gMaestraInfo.FechaFacturacion.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date));
                }
                _sParam.Add(new CLS_FieldValues(FieldName.CanceladoContabilizado, gMaestraInfo.CanceladoContabilizado ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                _sParam.Add(new CLS_FieldValues(FieldName.Descuento, gMaestraInfo.Descuento.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                _sParam.Add(new CLS_FieldValues(FieldName.ISHPorcentaje, gMaestraInfo.ISHPorcentaje.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                _sParam.Add(new CLS_FieldValues(FieldName.ISHImporte, gMaestraInfo.ISHImporte.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                // A null LugarExpedicion is written as an empty string instead of calling ToString
                // on null.
                _sParam.Add(new CLS_FieldValues(FieldName.LugarExpedicion, gMaestraInfo.LugarExpedicion != null ? gMaestraInfo.LugarExpedicion.ToString() : string.Empty, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                // The lookup object is built fresh on each call and shares this instance's
                // connection string, so both the lookup and the write use the same database.
                CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA _oMaestra = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
                _oMaestra.ConnectionString = ConnectionString;
                // This overwrites the inherited headerTableName field on every call, so the field
                // always reflects the most recent update attempt.
                headerTableName = _oMaestra.GetHeaderTableName(BookName);
                // A null, empty or whitespace table name skips the write and falls through to
                // return 0.
                if (!string.IsNullOrWhiteSpace(headerTableName))
                        return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, _sParam, null, gMaestraInfo.ID, ConnectionString);
            }
            return 0;
        }


        /// <summary>
        /// Writes only the status columns EstatusSAT and FechaUltSAT, plus FechaIniSAT when the
        /// object has no initial date yet. It follows the same null check, table lookup and return
        /// rules as Update.
        /// </summary>
        public int UpdateStatus(CLS_gMaestraInfo gMaestraInfo)
        {
            if (gMaestraInfo != null)
            {
                List<CLS_FieldValues> _sParam = new List<CLS_FieldValues>();
                // Both status values are sent as Char text. FechaUltSAT is stored in whatever form
                // its ToString produces, not as a Date field.
                _sParam.Add(new CLS_FieldValues(FieldName.EstatusSAT, gMaestraInfo.EstatusSAT.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                _sParam.Add(new CLS_FieldValues(FieldName.FechaUltSAT, gMaestraInfo.FechaUltSAT.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                // When FechaIniSAT is null or renders as an empty string, the initial date is
                // seeded from FechaUltSAT, so a first check records both columns with the same
                // value. When the object already carries a FechaIniSAT, that column is not
                // included and keeps its stored value.
                if (gMaestraInfo.FechaIniSAT == null || gMaestraInfo.FechaIniSAT.ToString() == string.Empty)
                    _sParam.Add(new CLS_FieldValues(FieldName.FechaIniSAT, gMaestraInfo.FechaUltSAT.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA _oMaestra = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
                _oMaestra.ConnectionString = ConnectionString;
                headerTableName = _oMaestra.GetHeaderTableName(BookName);
                if (!string.IsNullOrWhiteSpace(headerTableName))
                    return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, _sParam, null, gMaestraInfo.ID, ConnectionString);
            }
            return 0;
        }

        #region "Update de Información Fiscal"

        /// <summary>
        /// Inside this body the parameter named FieldName is in scope under that simple name. Apart
        /// from that, it builds the same list as the single-argument Update and follows the same
        /// lookup, write and return steps.
        /// </summary>
        public override int Update(CLS_gMaestraInfo gMaestraInfo, CLS_gMaestraInfo.FieldNames FieldName)
        {

            if (gMaestraInfo != null)
            {
                List<CLS_FieldValues> _sParam = new List<CLS_FieldValues>();
                _sParam.Add(new CLS_FieldValues(FieldName.FechaTimbrado, gMaestraInfo.FechaTimbrado.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date));
                _sParam.Add(new CLS_FieldValues(FieldName.Folio, gMaestraInfo.Folio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                _sParam.Add(new CLS_FieldValues(FieldName.Iva, gMaestraInfo.Iva.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                _sParam.Add(new CLS_FieldValues(FieldName.Origen, gMaestraInfo.Origen, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                _sParam.Add(new CLS_FieldValues(FieldName.IdPDF, gMaestraInfo.IdPDF.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                _sParam.Add(new CLS_FieldValues(FieldName.RazonSocialEmisor, gMaestraInfo.RazonSocialEmisor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                _sParam.Add(new CLS_FieldValues(FieldName.RazonSocialReceptor, gMaestraInfo.RazonSocialReceptor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                _sParam.Add(new CLS_FieldValues(FieldName.RFCEmisor, gMaestraInfo.RFCEmisor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                _sParam.Add(new CLS_FieldValues(FieldName.RFCReceptor, gMaestraInfo.RFCReceptor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                _sParam.Add(new CLS_FieldValues(FieldName.Serie, gMaestraInfo.Serie, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                _sParam.Add(new CLS_FieldValues(FieldName.Subtotal, gMaestraInfo.Subtotal.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                _sParam.Add(new CLS_FieldValues(FieldName.Total, gMaestraInfo.Total.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                _sParam.Add(new CLS_FieldValues(FieldName.XML, gMaestraInfo.XML, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                _sParam.Add(new CLS_FieldValues(FieldName.ID, gMaestraInfo.ID.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.PrimaryKey));
                _sParam.Add(new CLS_FieldValues(FieldName.TipoComprobante, gMaestraInfo.TipoComprobante, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                _sParam.Add(new CLS_FieldValues(FieldName.AgrupacionId, gMaestraInfo.AgrupacionId.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                _sParam.Add(new CLS_FieldValues(FieldName.Año, gMaestraInfo.Año.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                _sParam.Add(new CLS_FieldValues(FieldName.Mes, gMaestraInfo.Mes, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                _sParam.Add(new CLS_FieldValues(FieldName.Cancelado, gMaestraInfo.Cancelado ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                _sParam.Add(new CLS_FieldValues(FieldName.Moneda, gMaestraInfo.Moneda, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                _sParam.Add(new CLS_FieldValues(FieldName.TipoDeCambio, gMaestraInfo.TipoDeCambio.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                _sParam.Add(new CLS_FieldValues(FieldName.Informacion, gMaestraInfo.Informacion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                _sParam.Add(new CLS_FieldValues(FieldName.IsValid, gMaestraInfo.IsValid ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                _sParam.Add(new CLS_FieldValues(FieldName.ClaveNomina, gMaestraInfo.ClaveNomina, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                _sParam.Add(new CLS_FieldValues(FieldName.TipoNomina, gMaestraInfo.TipoNomina, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                _sParam.Add(new CLS_FieldValues(FieldName.PeriodicidadPago, gMaestraInfo.PeriodicidadPago, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                // Same year-1900 cut-off as the other overload. Dates at or before that year are
                // omitted rather than written.
                if (gMaestraInfo.FechaPago.Year > 1900)
                {
                    _sParam.Add(new CLS_FieldValues(FieldName.FechaPago, gMaestraInfo.FechaPago.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date));
                }
                if (gMaestraInfo.FechaFacturacion.Year > 1900)
                {
                    _sParam.Add(new CLS_FieldValues(FieldName.FechaFacturacion, gMaestraInfo.FechaFacturacion.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date));
                }
                _sParam.Add(new CLS_FieldValues(FieldName.CanceladoContabilizado, gMaestraInfo.CanceladoContabilizado ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                _sParam.Add(new CLS_FieldValues(FieldName.Descuento, gMaestraInfo.Descuento.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                _sParam.Add(new CLS_FieldValues(FieldName.ISHPorcentaje, gMaestraInfo.ISHPorcentaje.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                _sParam.Add(new CLS_FieldValues(FieldName.ISHImporte, gMaestraInfo.ISHImporte.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                // A null LugarExpedicion becomes an empty string here too.
                _sParam.Add(new CLS_FieldValues(FieldName.LugarExpedicion, gMaestraInfo.LugarExpedicion != null ? gMaestraInfo.LugarExpedicion.ToString() : string.Empty, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Char));
                CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA _oMaestra = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
                _oMaestra.ConnectionString = ConnectionString;
                // As in the other update methods, this resets the inherited headerTableName before
                // the blank check below decides whether to write.
                headerTableName = _oMaestra.GetHeaderTableName(BookName);
                if (!string.IsNullOrWhiteSpace(headerTableName))
                    return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, _sParam, null, gMaestraInfo.ID, ConnectionString);

            }
            return 0;
        }



        /// <summary>
        /// Runs sgF_ResumenAnualFacturacion for one year and returns its rows as a DataTable. It
        /// uses the system connection string from GLOBAL.CONFIG, not this instance's
        /// ConnectionString, with a timeout argument of 900.
        /// </summary>
        public DataTable GetResumenAnual(Int32 Anio, String Origen)
        {
            // Keys carry the @ prefix used as stored procedure parameter names. Hashtable.Add
            // throws on a repeated key, so each parameter is added exactly once.
            Hashtable sParam = new Hashtable();


            // A null or empty Origen is replaced with "T" before it is sent. For example, passing
            // "" sends @Origen = "T".
            if (String.IsNullOrEmpty(Origen))
                Origen = "T";

            sParam.Add("@Anio", Anio);
            sParam.Add("@Origen", Origen);
            // GLOBAL.gUsuario is dereferenced here, so a current user must be set before any
            // report method is called.
            sParam.Add("@strUsuario", GLOBAL.gUsuario.Iniciales);


            return SqlHelper.GetTableFromStoredProcedure("sgF_ResumenAnualFacturacion", sParam, GLOBAL.CONFIG.SystemConnectionString, 900);
        }


        public DataTable GetResumenAnualPagos(Int32 Anio, String Origen, String FechaPago)
        {
            Hashtable sParam = new Hashtable();

            if (String.IsNullOrEmpty(Origen))
                Origen = "T";

            sParam.Add("@Anio", Anio);
            sParam.Add("@Origen", Origen);
            sParam.Add("@strUsuario", GLOBAL.gUsuario.Iniciales);
            // FechaPago is sent as the string the caller supplies, with no parsing or formatting
            // here.
            sParam.Add("@FechaPago", FechaPago);

            return SqlHelper.GetTableFromStoredProcedure("gpSGF_ExcelReportesFiscales", sParam, GLOBAL.CONFIG.SystemConnectionString, 900);
        }

        /// <summary>
        /// Same parameters as GetResumenAnualPagos, but it calls gpSGF_ExcelReportesFiscales2 with
        /// the same connection and timeout.
        /// </summary>
        public DataTable GetResumenAnualPagos2(Int32 Anio, String Origen, String FechaPago)
        {
            Hashtable sParam = new Hashtable();


            // There is no "T" default in this method, so a null or empty Origen reaches the stored
            // procedure unchanged. Hashtable accepts a null value.
            sParam.Add("@Anio", Anio);
            sParam.Add("@Origen", Origen);
            sParam.Add("@strUsuario", GLOBAL.gUsuario.Iniciales);
            sParam.Add("@FechaPago", FechaPago);

            return SqlHelper.GetTableFromStoredProcedure("gpSGF_ExcelReportesFiscales2", sParam, GLOBAL.CONFIG.SystemConnectionString, 900);
        }

        #endregion
    }
}
