/*
 * Writes each item of Nomina12 to the database, building one SQL batch per entity in a
 * StringBuilder and running it through SqlHelper.ExecuteDatatable. Each batch holds the
 * MaestraInfo record, the ComprobanteInfo header and its detail lines, the transferred and
 * retained tax lists and, when the entity qualifies, the text returned by BuildNomina12String.
 * MaestraInfo, ComprobanteInfo and ComprobanteNomina are shared across iterations and rewritten in
 * place. The uuid, totals and payroll fields therefore carry from one entity to the next, and the
 * caller's objects keep the last entity's values. The first batch whose result row holds a
 * non-empty value in the looked-up column ends the method with that value; otherwise it returns an
 * empty string.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
    using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.DataLayer;
    using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
    using LORVAVEX.PROCNASA;
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Text;
    using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2;
    using CFDLib.Entities.Complementos.Nomina12;

    public partial class CLS_gMaestraSAT_DAL : CLS_gMaestraDAL
    {
        /// <summary>
        /// Returns the non-empty value read back from the first batch that yields one. It returns
        /// an empty string when VersionNomina does not match, when Nomina12 is empty, or when every
        /// batch returns an empty value. Nomina12 must be non-null whenever VersionNomina matches,
        /// because the loop enumerates it directly. The table-name arguments go into the text as
        /// given, without sqlEscape.
        /// </summary>
        public string Save5(CLS_gMaestraInfo MaestraInfo, CLS_gComprobanteInfo ComprobanteInfo, List<CLS_ImpuestosTrasladosInfo> ImpuestosTrasladados, List<CLS_ImpuestosRetencionesInfo> ImpuestosRetenidos, string ImpuestosTrasladadosTableName, string ImpuestosRetenidosTableName, string ComprobanteHeaderTableName, string ComprobanteDetailTableName, List<NominaEntity> Nomina12 = null, string gReciboSATTablename = "", Comprobante ComprobanteNomina = null, string VersionNomina = null)
        {
            // A new builder is made for every entity, so each database call carries only that
            // entity's statements.
            StringBuilder sQuery;
            // Supplies the column names; the same instance feeds the name-value list and the
            // separate column list, so both use the same names.
            CLS_gMaestraSATFieldNames names = new CLS_gMaestraSATFieldNames();
            // Counts entities already sent. It advances only after a batch returns an empty value,
            // so it equals the position of the current entity in Nomina12.
            int nominaIndex = 0;
            // Keeps the uuid as it was on entry, so every derived identifier starts from the same
            // base.
            string cadena = string.Empty;
            // Any other version, including null, skips all work and returns an empty string
            // without touching the database.
            if (VersionNomina == StringLookup.wk(996471435))
            {
                // Captured before the loop because MaestraInfo.uuid is overwritten from the second
                // entity on. Formatting from cadena rather than the current uuid keeps suffixes
                // from piling up: index 2 is built from the original value, not from the one made
                // for index 1.
                cadena = MaestraInfo.uuid;
                foreach (NominaEntity entity in Nomina12)
                {
                    // The opening lines of every batch are fixed lookup text, identical for each
                    // entity.
                    sQuery = new StringBuilder(StringLookup.wk(996580627));
                    sQuery.AppendLine();
                    sQuery.AppendLine(StringLookup.wk(996580648));
                    sQuery.AppendLine(StringLookup.wk(996579601));
                    sQuery.AppendLine(StringLookup.wk(996635713));
                    sQuery.AppendLine(StringLookup.wk(996590301));
                    sQuery.AppendLine(StringLookup.wk(996590284));
                    // The first entity keeps the incoming uuid; later ones get an identifier
                    // formatted from cadena and nominaIndex. ComprobanteInfo.UUID receives the
                    // same value so both records carry one identifier.
                    if (nominaIndex > 0)
                    {
                        MaestraInfo.uuid = string.Format(StringLookup.wk(996499184), cadena, nominaIndex);
                        ComprobanteInfo.UUID = MaestraInfo.uuid;
                    }
                    // Null string fields become empty, so the later Replace and sqlEscape calls
                    // never run on null. These assignments have no further effect after the first
                    // pass because the object is shared.
                    MaestraInfo.RazonSocialEmisor = (MaestraInfo.RazonSocialEmisor != null) ? MaestraInfo.RazonSocialEmisor : string.Empty;
                    MaestraInfo.RazonSocialReceptor = (MaestraInfo.RazonSocialReceptor != null) ? MaestraInfo.RazonSocialReceptor : string.Empty;
                    MaestraInfo.Serie = (MaestraInfo.Serie != null) ? MaestraInfo.Serie : string.Empty;
                    MaestraInfo.Folio = (MaestraInfo.Folio != null) ? MaestraInfo.Folio : string.Empty;
                    MaestraInfo.Informacion = (MaestraInfo.Informacion != null) ? MaestraInfo.Informacion : string.Empty;
                    // Written differently from its neighbours but with the same effect: null or
                    // empty both end up as an empty string.
                    MaestraInfo.AcuseCancelado = !string.IsNullOrEmpty(MaestraInfo.AcuseCancelado) ? MaestraInfo.AcuseCancelado : string.Empty;
                    MaestraInfo.ClaveNomina = (MaestraInfo.ClaveNomina != null) ? MaestraInfo.ClaveNomina : string.Empty;
                    MaestraInfo.TipoNomina = (MaestraInfo.TipoNomina != null) ? MaestraInfo.TipoNomina : string.Empty;
                    MaestraInfo.PeriodicidadPago = (MaestraInfo.PeriodicidadPago != null) ? MaestraInfo.PeriodicidadPago : string.Empty;
                    MaestraInfo.Subtotal = Convert.ToDouble(entity.TotalPercepciones + entity.TotalOtrosPagos);
                    MaestraInfo.Descuento = Convert.ToDouble(entity.TotalDeducciones);
                    MaestraInfo.Total = Convert.ToDouble((entity.TotalPercepciones + entity.TotalOtrosPagos) - entity.TotalDeducciones);
                    // Payroll fields are refreshed only when the entity has a Receptor and its
                    // Version equals the lookup value tested against VersionNomina. When the check
                    // fails, these fields keep whatever MaestraInfo already holds, which after the
                    // first pass can be values set for an earlier entity.
                    if ((entity.Receptor != null) && (entity.Version == StringLookup.wk(996471435)))
                    {
                        MaestraInfo.FechaPago = entity.FechaPago;
                        MaestraInfo.PeriodicidadPago = entity.Receptor.PeriodicidadPago;
                        // Reads the first detail line with no bounds check, so
                        // ComprobanteInfo.Detalle must be non-null and hold at least one item for
                        // any entity that passes the check above.
                        MaestraInfo.TipoNomina = ComprobanteInfo.Detalle[0].Descripcion;
                        // The key combines the receptor RFC, the employee number, both period
                        // dates in the same format, the uuid with one lookup string removed and
                        // TipoNomina with another removed. Because the uuid already carries the
                        // per-entity suffix, two entities for the same employee and period still
                        // get different keys.
                        MaestraInfo.ClaveNomina = string.Format(StringLookup.wk(996525357), new object[] { MaestraInfo.RFCReceptor, entity.Receptor.NumEmpleado, entity.FechaInicialPago.ToString(StringLookup.wk(996471337)), entity.FechaFinalPago.ToString(StringLookup.wk(996471337)), MaestraInfo.uuid.Replace(StringLookup.wk(996499170), string.Empty), MaestraInfo.TipoNomina.Replace(StringLookup.wk(996533749), string.Empty) });
                    }
                    // A FechaPago in year 1 is the unset DateTime value, so a fixed lookup string
                    // is written in its place. Any other date is formatted and then wrapped by a
                    // second format string; the result is used in both the name-value list and the
                    // value list.
                    string fechaPago = MaestraInfo.FechaPago.ToString(StringLookup.wk(996439066)); fechaPago = (MaestraInfo.FechaPago.Year == 1) ? StringLookup.wk(996580638) : string.Format(StringLookup.wk(996580714), fechaPago);
                    // Origen, TipoComprobante and the current uuid are escaped and formatted into
                    // the text that opens the MaestraInfo section.
                    sQuery.AppendLine(string.Format(StringLookup.wk(996638111), Funciones.sqlEscape(MaestraInfo.Origen), Funciones.sqlEscape(MaestraInfo.TipoComprobante), Funciones.sqlEscape(MaestraInfo.uuid)));
                    sQuery.AppendLine(StringLookup.wk(996575104));
                    sQuery.AppendLine(StringLookup.wk(996590636));
                    sQuery.AppendLine(StringLookup.wk(996575142));
                    // Each column is written as a name, an opening lookup and a value. Text values
                    // go through sqlEscape and share one opening and closing pair. Numeric values
                    // such as IdPDF use another pair and are appended with their default string
                    // conversion, without escaping. Dates are formatted, not escaped.
                    sQuery.Append(names.FechaTimbrado + StringLookup.wk(996575047) + MaestraInfo.FechaTimbrado.ToString(StringLookup.wk(996439066)) + StringLookup.wk(996575100));
                    sQuery.Append(names.Folio + StringLookup.wk(996575047) + Funciones.sqlEscape(MaestraInfo.Folio) + StringLookup.wk(996575100));
                    sQuery.Append(names.Origen + StringLookup.wk(996575047) + Funciones.sqlEscape(MaestraInfo.Origen) + StringLookup.wk(996575100));
                    sQuery.Append(names.IdPDF + StringLookup.wk(996575091) + MaestraInfo.IdPDF + StringLookup.wk(996420163));
                    // RazonSocialEmisor, RazonSocialReceptor, AcuseCancelado and XML all have the
                    // same lookup string replaced by another before escaping. The value list
                    // further down repeats each replacement, so both places write the same text.
                    sQuery.Append(names.RazonSocialEmisor + StringLookup.wk(996575047) + Funciones.sqlEscape(MaestraInfo.RazonSocialEmisor.Replace(StringLookup.wk(996456288), StringLookup.wk(996439642))) + StringLookup.wk(996575100));
                    sQuery.Append(names.RazonSocialReceptor + StringLookup.wk(996575047) + Funciones.sqlEscape(MaestraInfo.RazonSocialReceptor.Replace(StringLookup.wk(996456288), StringLookup.wk(996439642))) + StringLookup.wk(996575100));
                    sQuery.Append(names.RFCEmisor + StringLookup.wk(996575047) + Funciones.sqlEscape(MaestraInfo.RFCEmisor) + StringLookup.wk(996575100));
                    sQuery.Append(names.RFCReceptor + StringLookup.wk(996575047) + Funciones.sqlEscape(MaestraInfo.RFCReceptor) + StringLookup.wk(996575100));
                    sQuery.Append(names.Serie + StringLookup.wk(996575047) + Funciones.sqlEscape(MaestraInfo.Serie) + StringLookup.wk(996575100));
                    sQuery.Append(names.Subtotal + StringLookup.wk(996575091) + MaestraInfo.Subtotal + StringLookup.wk(996420163));
                    sQuery.Append(names.Total + StringLookup.wk(996575091) + MaestraInfo.Total + StringLookup.wk(996420163));
                    sQuery.Append(names.TipoComprobante + StringLookup.wk(996575047) + Funciones.sqlEscape(MaestraInfo.TipoComprobante) + StringLookup.wk(996575100));
                    sQuery.Append(names.AgrupacionId + StringLookup.wk(996575091) + MaestraInfo.AgrupacionId + StringLookup.wk(996420163));
                    sQuery.Append(names.Año + StringLookup.wk(996575091) + MaestraInfo.Año + StringLookup.wk(996420163));
                    sQuery.Append(names.Mes + StringLookup.wk(996575047) + Funciones.sqlEscape(Convert.ToString(MaestraInfo.Mes)) + StringLookup.wk(996575100));
                    // Booleans pass through a format string and become one of two lookup values,
                    // the first for true. The same pair is used for IsValid and
                    // CanceladoContabilizado and in the value list.
                    sQuery.Append(string.Format(StringLookup.wk(996575081), names.Cancelado, (MaestraInfo.Cancelado ? StringLookup.wk(996436818) : StringLookup.wk(996436961))));
                    sQuery.Append(names.Moneda + StringLookup.wk(996575047) + Funciones.sqlEscape(MaestraInfo.Moneda) + StringLookup.wk(996575100));
                    sQuery.Append(names.TipoDeCambio + StringLookup.wk(996575091) + MaestraInfo.TipoDeCambio + StringLookup.wk(996420163));
                    sQuery.Append(names.Informacion + StringLookup.wk(996575047) + Funciones.sqlEscape(MaestraInfo.Informacion) + StringLookup.wk(996575100));
                    sQuery.Append(string.Format(StringLookup.wk(996575081), names.IsValid, (MaestraInfo.IsValid ? StringLookup.wk(996436818) : StringLookup.wk(996436961))));
                    sQuery.Append(names.ClaveNomina + StringLookup.wk(996575047) + Funciones.sqlEscape(Convert.ToString(MaestraInfo.ClaveNomina)) + StringLookup.wk(996575100));
                    sQuery.Append(names.TipoNomina + StringLookup.wk(996575047) + Funciones.sqlEscape(Convert.ToString(MaestraInfo.TipoNomina)) + StringLookup.wk(996575100));
                    sQuery.Append(names.PeriodicidadPago + StringLookup.wk(996575047) + Funciones.sqlEscape(Convert.ToString(MaestraInfo.PeriodicidadPago)) + StringLookup.wk(996575100));
                    // Uses the prepared fechaPago rather than the raw date, so the year-1
                    // substitution applies here.
                    sQuery.Append(names.FechaPago + StringLookup.wk(996575091) + fechaPago + StringLookup.wk(996420163));
                    sQuery.Append(names.FechaFacturacion + StringLookup.wk(996575047) + MaestraInfo.FechaFacturacion.ToString(StringLookup.wk(996439066)) + StringLookup.wk(996575100));
                    sQuery.Append(string.Format(StringLookup.wk(996575081), names.CanceladoContabilizado, (MaestraInfo.CanceladoContabilizado ? StringLookup.wk(996436818) : StringLookup.wk(996436961))));
                    sQuery.Append(names.AcuseCancelado + StringLookup.wk(996575047) + Funciones.sqlEscape(MaestraInfo.AcuseCancelado.Replace(StringLookup.wk(996456288), StringLookup.wk(996439642))) + StringLookup.wk(996575100));
                    sQuery.Append(names.Iva + StringLookup.wk(996575091) + MaestraInfo.Iva + StringLookup.wk(996420163));
                    sQuery.Append(names.uuid + StringLookup.wk(996575047) + Funciones.sqlEscape(MaestraInfo.uuid) + StringLookup.wk(996575100));
                    sQuery.Append(names.Descuento + StringLookup.wk(996575091) + MaestraInfo.Descuento + StringLookup.wk(996420163));
                    sQuery.Append(names.ISHPorcentaje + StringLookup.wk(996575091) + MaestraInfo.ISHPorcentaje + StringLookup.wk(996420163));
                    sQuery.Append(names.ISHImporte + StringLookup.wk(996575091) + MaestraInfo.ISHImporte + StringLookup.wk(996420163));
                    sQuery.Append(names.VersionCFDI + StringLookup.wk(996575047) + Funciones.sqlEscape(Convert.ToString(MaestraInfo.VersionCFDI)) + StringLookup.wk(996575100));
                    sQuery.Append(names.FormaDePago + StringLookup.wk(996575047) + Funciones.sqlEscape(Convert.ToString(MaestraInfo.FormaDePago)) + StringLookup.wk(996575100));
                    sQuery.Append(names.MetodoDePago + StringLookup.wk(996575047) + Funciones.sqlEscape(Convert.ToString(MaestraInfo.MetodoDePago)) + StringLookup.wk(996575100));
                    sQuery.Append(names.LugarExpedicion + StringLookup.wk(996575047) + Funciones.sqlEscape(Convert.ToString(MaestraInfo.LugarExpedicion)) + StringLookup.wk(996575100));
                    sQuery.Append(names.XML + StringLookup.wk(996575047) + Funciones.sqlEscape(MaestraInfo.XML.Replace(StringLookup.wk(996456288), StringLookup.wk(996439642))) + StringLookup.wk(996575100));
                    // Ends the list with the current local time and the global user's initials.
                    // DateTime.Now is read again for the value list, so the two times can differ
                    // slightly.
                    sQuery.Append(StringLookup.wk(996575000) + DateTime.Now.ToString(StringLookup.wk(996439066)) + StringLookup.wk(996574981) + LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales + StringLookup.wk(996456288));
                    // Pairs the uuid column name with the current, possibly suffixed uuid, so this
                    // entity's text refers to its own identifier rather than the one received.
                    sQuery.AppendLine(StringLookup.wk(996575024) + names.uuid + StringLookup.wk(996526040) + Funciones.sqlEscape(MaestraInfo.uuid) + StringLookup.wk(996456288));
                    sQuery.AppendLine(StringLookup.wk(996590959));
                    sQuery.AppendLine(StringLookup.wk(996575011));
                    sQuery.AppendLine(StringLookup.wk(996590636));
                    sQuery.AppendLine(string.Format(StringLookup.wk(996573400), BookName));
                    sQuery.AppendLine(StringLookup.wk(996573352));
                    // These 37 column names, from FechaTimbrado to LugarExpedicion, line up
                    // one-to-one with the value appends that follow, with uuid and XML sitting
                    // between Total and TipoComprobante. Adding a field means adding it at the
                    // same position here, in the value list and in the name-value list above.
                    sQuery.Append(names.FechaTimbrado + StringLookup.wk(996420163) + names.Folio + StringLookup.wk(996420163) + names.Origen + StringLookup.wk(996420163) + names.IdPDF + StringLookup.wk(996420163) + names.RazonSocialEmisor + StringLookup.wk(996420163));
                    sQuery.Append(names.RazonSocialReceptor + StringLookup.wk(996420163) + names.RFCEmisor + StringLookup.wk(996420163) + names.RFCReceptor + StringLookup.wk(996420163) + names.Serie + StringLookup.wk(996420163) + names.Subtotal + StringLookup.wk(996420163));
                    sQuery.Append(names.Total + StringLookup.wk(996420163) + names.uuid + StringLookup.wk(996420163) + names.XML + StringLookup.wk(996420163) + names.TipoComprobante + StringLookup.wk(996420163) + names.AgrupacionId + StringLookup.wk(996420163));
                    sQuery.Append(names.Año + StringLookup.wk(996420163) + names.Mes + StringLookup.wk(996420163) + names.Cancelado + StringLookup.wk(996420163) + names.Moneda + StringLookup.wk(996420163) + names.TipoDeCambio + StringLookup.wk(996420163));
                    sQuery.Append(names.Informacion + StringLookup.wk(996420163) + names.IsValid + StringLookup.wk(996420163) + names.ClaveNomina + StringLookup.wk(996420163) + names.TipoNomina + StringLookup.wk(996420163) + names.PeriodicidadPago + StringLookup.wk(996420163));
                    sQuery.Append(names.FechaPago + StringLookup.wk(996420163) + names.FechaFacturacion + StringLookup.wk(996420163) + names.CanceladoContabilizado + StringLookup.wk(996420163) + names.AcuseCancelado + StringLookup.wk(996420163) + names.Descuento + StringLookup.wk(996420163) + names.ISHPorcentaje + StringLookup.wk(996420163) + names.ISHImporte + StringLookup.wk(996420163) + names.Iva + StringLookup.wk(996420163) + names.VersionCFDI + StringLookup.wk(996420163) + names.FormaDePago + StringLookup.wk(996420163) + names.MetodoDePago + StringLookup.wk(996420163) + names.LugarExpedicion + StringLookup.wk(996420163));
                    sQuery.Append(StringLookup.wk(996573255));
                    sQuery.AppendLine(StringLookup.wk(996573194));
                    // The lookups between values depend on whether each value and its neighbour
                    // are text or numeric. Moving a column therefore means moving its surrounding
                    // lookups with it.
                    sQuery.Append(StringLookup.wk(996456288) + MaestraInfo.FechaTimbrado.ToString(StringLookup.wk(996439066)) + StringLookup.wk(996477457) + Funciones.sqlEscape(MaestraInfo.Folio) + StringLookup.wk(996477457) + Funciones.sqlEscape(MaestraInfo.Origen) + StringLookup.wk(996575100) + MaestraInfo.IdPDF + StringLookup.wk(996486957) + Funciones.sqlEscape(MaestraInfo.RazonSocialEmisor.Replace(StringLookup.wk(996456288), StringLookup.wk(996439642))) + StringLookup.wk(996575100));
                    sQuery.Append(StringLookup.wk(996456288) + Funciones.sqlEscape(MaestraInfo.RazonSocialReceptor.Replace(StringLookup.wk(996456288), StringLookup.wk(996439642))) + StringLookup.wk(996477457) + Funciones.sqlEscape(MaestraInfo.RFCEmisor) + StringLookup.wk(996477457) + Funciones.sqlEscape(MaestraInfo.RFCReceptor) + StringLookup.wk(996477457) + Funciones.sqlEscape(MaestraInfo.Serie) + StringLookup.wk(996575100) + MaestraInfo.Subtotal + StringLookup.wk(996420163));
                    sQuery.Append(MaestraInfo.Total + StringLookup.wk(996486957) + Funciones.sqlEscape(MaestraInfo.uuid) + StringLookup.wk(996477457) + Funciones.sqlEscape(MaestraInfo.XML.Replace(StringLookup.wk(996456288), StringLookup.wk(996439642))) + StringLookup.wk(996477457) + Funciones.sqlEscape(MaestraInfo.TipoComprobante) + StringLookup.wk(996575100) + MaestraInfo.AgrupacionId + StringLookup.wk(996420163));
                    sQuery.Append(MaestraInfo.Año + StringLookup.wk(996486957) + Funciones.sqlEscape(Convert.ToString(MaestraInfo.Mes)) + StringLookup.wk(996575100) + (MaestraInfo.Cancelado ? StringLookup.wk(996436818) : StringLookup.wk(996436961)) + StringLookup.wk(996486957) + Funciones.sqlEscape(MaestraInfo.Moneda) + StringLookup.wk(996575100) + MaestraInfo.TipoDeCambio + StringLookup.wk(996420163));
                    sQuery.Append(StringLookup.wk(996456288) + Funciones.sqlEscape(MaestraInfo.Informacion) + StringLookup.wk(996575100) + (MaestraInfo.IsValid ? StringLookup.wk(996436818) : StringLookup.wk(996436961)) + StringLookup.wk(996486957) + Funciones.sqlEscape(Convert.ToString(MaestraInfo.ClaveNomina)) + StringLookup.wk(996477457) + Funciones.sqlEscape(Convert.ToString(MaestraInfo.TipoNomina)) + StringLookup.wk(996477457) + Funciones.sqlEscape(Convert.ToString(MaestraInfo.PeriodicidadPago)) + StringLookup.wk(996575100));
                    sQuery.Append(fechaPago + StringLookup.wk(996486957) + MaestraInfo.FechaFacturacion.ToString(StringLookup.wk(996439066)) + StringLookup.wk(996575100) + (MaestraInfo.CanceladoContabilizado ? StringLookup.wk(996436818) : StringLookup.wk(996436961)) + StringLookup.wk(996486957) + Funciones.sqlEscape(MaestraInfo.AcuseCancelado.Replace(StringLookup.wk(996456288), StringLookup.wk(996439642))) + StringLookup.wk(996575100) + MaestraInfo.Descuento + StringLookup.wk(996420163));
                    sQuery.Append(MaestraInfo.ISHPorcentaje + StringLookup.wk(996420163) + MaestraInfo.ISHImporte + StringLookup.wk(996420163) + MaestraInfo.Iva + StringLookup.wk(996486957) + Funciones.sqlEscape(Convert.ToString(MaestraInfo.VersionCFDI)) + StringLookup.wk(996477457) + Funciones.sqlEscape(Convert.ToString(MaestraInfo.FormaDePago)) + StringLookup.wk(996477457) + Funciones.sqlEscape(Convert.ToString(MaestraInfo.MetodoDePago)) + StringLookup.wk(996477457) + Funciones.sqlEscape(Convert.ToString(MaestraInfo.LugarExpedicion)) + StringLookup.wk(996575100));
                    // Ends the value list with the current time and the global user's initials, as
                    // the name-value list did.
                    sQuery.Append(StringLookup.wk(996573243) + DateTime.Now.ToString(StringLookup.wk(996439066)) + StringLookup.wk(996477457) + LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales + StringLookup.wk(996573227));
                    sQuery.AppendLine(StringLookup.wk(996573652));
                    sQuery.AppendLine(StringLookup.wk(996573644));
                    sQuery.AppendLine(StringLookup.wk(996590959));
                    // The header section uses ComprobanteHeaderTableName and ComprobanteInfo.UUID,
                    // which holds the suffixed uuid for every entity after the first.
                    sQuery.AppendLine(string.Format(StringLookup.wk(996573554), ComprobanteHeaderTableName, Funciones.sqlEscape(ComprobanteInfo.UUID)));
                    sQuery.AppendLine(StringLookup.wk(996573941));
                    sQuery.AppendLine(StringLookup.wk(996590636));
                    // Each header field follows as a column lookup and a value. Text values are
                    // escaped, Descuento goes through the same format unescaped, Iva, Subtotal and
                    // Total use another format, and FechaTimbrado uses its own date format.
                    sQuery.AppendLine(string.Format(StringLookup.wk(996573847), ComprobanteHeaderTableName, LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales));
                    sQuery.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468191), Funciones.sqlEscape(ComprobanteInfo.CantidadConLetra)));
                    sQuery.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468165), Funciones.sqlEscape(ComprobanteInfo.CondicionesDePago)));
                    sQuery.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996441877), ComprobanteInfo.Descuento));
                    sQuery.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468202), Funciones.sqlEscape(ComprobanteInfo.EmisorCalle)));
                    sQuery.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468117), Funciones.sqlEscape(Convert.ToString(ComprobanteInfo.EmisorCodigoPostal))));
                    sQuery.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468153), Funciones.sqlEscape(ComprobanteInfo.EmisorColonia)));
                    sQuery.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468130), Funciones.sqlEscape(ComprobanteInfo.EmisorEstado)));
                    sQuery.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468044), Funciones.sqlEscape(ComprobanteInfo.EmisorMunicipio)));
                    sQuery.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468083), Funciones.sqlEscape(ComprobanteInfo.EmisorNoExterior)));
                    sQuery.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996467993), Funciones.sqlEscape(ComprobanteInfo.EmisorPais)));
                    sQuery.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996467973), Funciones.sqlEscape(ComprobanteInfo.EmisorRazonSocial)));
                    sQuery.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468010), Funciones.sqlEscape(ComprobanteInfo.EmisorRFC)));
                    sQuery.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996441941), ComprobanteInfo.FechaTimbrado.ToString(StringLookup.wk(996573763))));
                    sQuery.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996442046), Funciones.sqlEscape(Convert.ToString(ComprobanteInfo.Folio))));
                    sQuery.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996441890), Funciones.sqlEscape(ComprobanteInfo.FormaDePago)));
                    // This column takes no value argument because its format string supplies the
                    // content alone. The later value list likewise has no value for it.
                    sQuery.Append(string.Format(StringLookup.wk(996573801), StringLookup.wk(996426572)));
                    sQuery.Append(string.Format(StringLookup.wk(996573712), StringLookup.wk(996429542), ComprobanteInfo.Iva));
                    sQuery.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468439), Funciones.sqlEscape(ComprobanteInfo.NoCertificadoSAT)));
                    sQuery.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468477), Funciones.sqlEscape(ComprobanteInfo.ReceptorCalle)));
                    sQuery.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468454), Funciones.sqlEscape(Convert.ToString(ComprobanteInfo.ReceptorCodigoPostal))));
                    sQuery.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468360), Funciones.sqlEscape(ComprobanteInfo.ReceptorColonia)));
                    sQuery.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468399), Funciones.sqlEscape(ComprobanteInfo.ReceptorEstado)));
                    sQuery.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468311), Funciones.sqlEscape(ComprobanteInfo.ReceptorMunicipio)));
                    sQuery.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468348), Funciones.sqlEscape(ComprobanteInfo.ReceptorNoExterior)));
                    sQuery.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468320), Funciones.sqlEscape(ComprobanteInfo.ReceptorPais)));
                    sQuery.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468234), Funciones.sqlEscape(ComprobanteInfo.ReceptorRazonSocial)));
                    sQuery.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468269), Funciones.sqlEscape(ComprobanteInfo.ReceptorRFC)));
                    sQuery.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468696), Funciones.sqlEscape(ComprobanteInfo.SelloCFD)));
                    sQuery.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468678), Funciones.sqlEscape(ComprobanteInfo.SelloSAT)));
                    sQuery.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996441997), Funciones.sqlEscape(Convert.ToString(ComprobanteInfo.Serie))));
                    sQuery.Append(string.Format(StringLookup.wk(996573712), StringLookup.wk(996429560), ComprobanteInfo.Subtotal));
                    sQuery.Append(string.Format(StringLookup.wk(996573712), StringLookup.wk(996441858), ComprobanteInfo.Total));
                    sQuery.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468724), Funciones.sqlEscape(ComprobanteInfo.Confirmacion)));
                    sQuery.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468638), Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoTipoRelacion)));
                    sQuery.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468616), Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoUUID)));
                    sQuery.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468651), Funciones.sqlEscape(ComprobanteInfo.ReceptorResidenciafiscal)));
                    sQuery.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468553), Funciones.sqlEscape(ComprobanteInfo.ReceptorNumregidtrib)));
                    // ReceptorUsoCFDI comes last and uses a different format. The next line closes
                    // the list with a lookup that is also used beside the detail table name.
                    sQuery.Append(string.Format(StringLookup.wk(996573758), StringLookup.wk(996468587), Funciones.sqlEscape(ComprobanteInfo.ReceptorUsoCFDI)));
                    sQuery.AppendLine(string.Format(StringLookup.wk(996573739), StringLookup.wk(996485697)));
                    sQuery.AppendLine(StringLookup.wk(996590959));
                    sQuery.AppendLine(StringLookup.wk(996575011));
                    sQuery.AppendLine(StringLookup.wk(996590636));
                    sQuery.AppendLine(string.Format(StringLookup.wk(996574152), StringLookup.wk(996428319)));
                    sQuery.AppendLine(string.Format(StringLookup.wk(996574036), ComprobanteHeaderTableName));
                    // Column names come three per line, in the order of the value groups below.
                    // The group with Subtotal and Total adds a third column, filled with
                    // ComprobanteInfo.UUID, that the name-value list above does not include.
                    sQuery.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996468191), StringLookup.wk(996468165), StringLookup.wk(996441877)));
                    sQuery.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996468202), StringLookup.wk(996468117), StringLookup.wk(996468153)));
                    sQuery.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996468130), StringLookup.wk(996468044), StringLookup.wk(996468083)));
                    sQuery.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996467993), StringLookup.wk(996467973), StringLookup.wk(996468010)));
                    sQuery.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996441941), StringLookup.wk(996442046), StringLookup.wk(996441890)));
                    sQuery.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996426572), StringLookup.wk(996429542), StringLookup.wk(996468439)));
                    sQuery.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996468477), StringLookup.wk(996468454), StringLookup.wk(996468360)));
                    sQuery.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996468399), StringLookup.wk(996468311), StringLookup.wk(996468348)));
                    sQuery.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996468320), StringLookup.wk(996468234), StringLookup.wk(996468269)));
                    sQuery.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996468696), StringLookup.wk(996468678), StringLookup.wk(996441997)));
                    sQuery.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996429560), StringLookup.wk(996441858), StringLookup.wk(996441955)));
                    sQuery.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996468724), StringLookup.wk(996468638), StringLookup.wk(996468616)));
                    sQuery.Append(string.Format(StringLookup.wk(996574010), StringLookup.wk(996468651), StringLookup.wk(996468553), StringLookup.wk(996468587)));
                    // The line of names is closed with the global user's initials before the
                    // values begin.
                    sQuery.AppendLine(string.Format(StringLookup.wk(996573991), LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales));
                    // Values are grouped in the same threes and order as the column names above,
                    // so a value moved in one block must be moved in the other.
                    sQuery.Append(string.Format(StringLookup.wk(996576496), new object[] { Funciones.sqlEscape(ComprobanteInfo.CantidadConLetra), Funciones.sqlEscape(ComprobanteInfo.CondicionesDePago), ComprobanteInfo.Descuento }));
                    sQuery.Append(string.Format(StringLookup.wk(996576409), new object[] { Funciones.sqlEscape(ComprobanteInfo.EmisorCalle), Funciones.sqlEscape(Convert.ToString(ComprobanteInfo.EmisorCodigoPostal)), Funciones.sqlEscape(ComprobanteInfo.EmisorColonia) }));
                    sQuery.Append(string.Format(StringLookup.wk(996576409), new object[] { Funciones.sqlEscape(ComprobanteInfo.EmisorEstado), Funciones.sqlEscape(ComprobanteInfo.EmisorMunicipio), Funciones.sqlEscape(ComprobanteInfo.EmisorNoExterior) }));
                    sQuery.Append(string.Format(StringLookup.wk(996576409), new object[] { Funciones.sqlEscape(ComprobanteInfo.EmisorPais), Funciones.sqlEscape(ComprobanteInfo.EmisorRazonSocial), Funciones.sqlEscape(ComprobanteInfo.EmisorRFC) }));
                    sQuery.Append(string.Format(StringLookup.wk(996576409), new object[] { ComprobanteInfo.FechaTimbrado.ToString(StringLookup.wk(996573763)), Funciones.sqlEscape(Convert.ToString(ComprobanteInfo.Folio)), Funciones.sqlEscape(ComprobanteInfo.FormaDePago) }));
                    // Only two values appear here because the column paired with the fixed-content
                    // field takes none.
                    sQuery.Append(string.Format(StringLookup.wk(996576384), new object[] { ComprobanteInfo.Iva, Funciones.sqlEscape(ComprobanteInfo.NoCertificadoSAT) }));
                    sQuery.Append(string.Format(StringLookup.wk(996576409), new object[] { Funciones.sqlEscape(ComprobanteInfo.ReceptorCalle), Funciones.sqlEscape(Convert.ToString(ComprobanteInfo.ReceptorCodigoPostal)), Funciones.sqlEscape(ComprobanteInfo.ReceptorColonia) }));
                    sQuery.Append(string.Format(StringLookup.wk(996576409), new object[] { Funciones.sqlEscape(ComprobanteInfo.ReceptorEstado), Funciones.sqlEscape(ComprobanteInfo.ReceptorMunicipio), Funciones.sqlEscape(ComprobanteInfo.ReceptorNoExterior) }));
                    sQuery.Append(string.Format(StringLookup.wk(996576409), new object[] { Funciones.sqlEscape(ComprobanteInfo.ReceptorPais), Funciones.sqlEscape(ComprobanteInfo.ReceptorRazonSocial), Funciones.sqlEscape(ComprobanteInfo.ReceptorRFC) }));
                    sQuery.Append(string.Format(StringLookup.wk(996576409), new object[] { Funciones.sqlEscape(ComprobanteInfo.SelloCFD), Funciones.sqlEscape(ComprobanteInfo.SelloSAT), Funciones.sqlEscape(Convert.ToString(ComprobanteInfo.Serie)) }));
                    // ComprobanteInfo.UUID is written here and carries the per-entity suffix for
                    // every entity after the first.
                    sQuery.Append(string.Format(StringLookup.wk(996576420), new object[] { ComprobanteInfo.Subtotal, ComprobanteInfo.Total, Funciones.sqlEscape(ComprobanteInfo.UUID) }));
                    sQuery.Append(string.Format(StringLookup.wk(996576409), new object[] { Funciones.sqlEscape(ComprobanteInfo.Confirmacion), Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoTipoRelacion), Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoUUID) }));
                    sQuery.Append(string.Format(StringLookup.wk(996576335), new object[] { Funciones.sqlEscape(ComprobanteInfo.ReceptorResidenciafiscal), Funciones.sqlEscape(ComprobanteInfo.ReceptorNumregidtrib), Funciones.sqlEscape(ComprobanteInfo.ReceptorUsoCFDI) }));
                    sQuery.AppendLine(StringLookup.wk(996576373));
                    sQuery.AppendLine(StringLookup.wk(996573644));
                    sQuery.AppendLine(StringLookup.wk(996590959));
                    // Formatted with the detail table name. The detail lines follow only when
                    // Detalle is non-null and non-empty; otherwise none are written.
                    sQuery.AppendLine(string.Format(StringLookup.wk(996576267), ComprobanteDetailTableName, StringLookup.wk(996485697)));
                    if ((ComprobanteInfo.Detalle != null) && (ComprobanteInfo.Detalle.Count > 0))
                    {
                        foreach (CLS_gComprobanteDetalleInfo detalleInfo in ComprobanteInfo.Detalle)
                        {
                            // Each detail line gets its own statement with the detail table name
                            // and the global user's initials, with column groups and value groups
                            // in matching order.
                            sQuery.AppendLine(string.Format(StringLookup.wk(996576735), ComprobanteDetailTableName));
                            sQuery.Append(string.Format(StringLookup.wk(996576661), StringLookup.wk(996466876), StringLookup.wk(996436455)));
                            sQuery.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996417691), StringLookup.wk(996420110), StringLookup.wk(996420566)));
                            sQuery.Append(string.Format(StringLookup.wk(996477022), StringLookup.wk(996420553)));
                            sQuery.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996466861), StringLookup.wk(996420597), StringLookup.wk(996420577)));
                            sQuery.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996466777), StringLookup.wk(996466753), StringLookup.wk(996466798)));
                            sQuery.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996466711), StringLookup.wk(996466750), StringLookup.wk(996466725)));
                            sQuery.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996467178), StringLookup.wk(996467094), StringLookup.wk(996467134)));
                            sQuery.Append(string.Format(StringLookup.wk(996576646), StringLookup.wk(996467108), StringLookup.wk(996467018)));
                            sQuery.AppendLine(string.Format(StringLookup.wk(996576695), LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales));
                            sQuery.Append(string.Format(StringLookup.wk(996576631), detalleInfo.Cantidad, Funciones.sqlEscape(detalleInfo.Descripcion)));
                            // An empty or null NoIdentificacion is replaced by a fixed lookup
                            // string rather than an escaped empty value.
                            sQuery.Append(string.Format(StringLookup.wk(996576614), detalleInfo.Importe, !string.IsNullOrEmpty(detalleInfo.NoIdentificacion) ? Funciones.sqlEscape(detalleInfo.NoIdentificacion) : StringLookup.wk(996418003), Funciones.sqlEscape(Convert.ToString(detalleInfo.Unidad))));
                            sQuery.Append(string.Format(StringLookup.wk(996477022), detalleInfo.valorUnitario));
                            sQuery.Append(string.Format(StringLookup.wk(996576409), Funciones.sqlEscape(Convert.ToString(detalleInfo.Clave)), Funciones.sqlEscape(Convert.ToString(detalleInfo.ClaveProdServ)), Funciones.sqlEscape(Convert.ToString(detalleInfo.ClaveUnidad))));
                            // The line's transferred and retained tax fields follow: base, tax,
                            // factor type, rate and amount for each. Numbers are passed without
                            // escaping.
                            sQuery.Append(string.Format(StringLookup.wk(996576420), new object[] { detalleInfo.DescuentoC, detalleInfo.Tras_Base, Funciones.sqlEscape(Convert.ToString(detalleInfo.Tras_Impuesto)) }));
                            sQuery.Append(string.Format(StringLookup.wk(996576527), new object[] { Funciones.sqlEscape(Convert.ToString(detalleInfo.Tras_TipoFactor)), detalleInfo.Tras_TasaoCuota, detalleInfo.Tras_Importe }));
                            sQuery.Append(string.Format(StringLookup.wk(996576614), new object[] { detalleInfo.Ret_Base, Funciones.sqlEscape(Convert.ToString(detalleInfo.Ret_Impuesto)), Funciones.sqlEscape(Convert.ToString(detalleInfo.Ret_TipoFactor)) }));
                            sQuery.Append(string.Format(StringLookup.wk(996576570), detalleInfo.Ret_TasaoCuota, detalleInfo.Ret_Importe));
                        }
                    }
                    // Both tax table names get the same surrounding text once per batch, before
                    // any rows and even when the lists are empty.
                    sQuery.AppendLine(StringLookup.wk(996576554) + ImpuestosTrasladadosTableName + StringLookup.wk(996576983));
                    sQuery.AppendLine(StringLookup.wk(996576554) + ImpuestosRetenidosTableName + StringLookup.wk(996576983));
                    // ImpuestosTrasladados and ImpuestosRetenidos are enumerated directly, so both
                    // must be non-null. The same lists are written again for every entity in
                    // Nomina12.
                    foreach (CLS_ImpuestosTrasladosInfo info2 in ImpuestosTrasladados)
                    {
                        // Each transferred tax is its own statement holding impuesto, tasa and
                        // importe, then the current time and the global user's initials.
                        sQuery.AppendLine(string.Format(StringLookup.wk(996577009), StringLookup.wk(996417701)));
                        sQuery.AppendLine(StringLookup.wk(996576840) + ImpuestosTrasladadosTableName + StringLookup.wk(996576885));
                        sQuery.Append(StringLookup.wk(996576877));
                        sQuery.Append(StringLookup.wk(996576792));
                        sQuery.Append(StringLookup.wk(996576776));
                        sQuery.Append(StringLookup.wk(996576828));
                        sQuery.Append(StringLookup.wk(996576813));
                        sQuery.AppendLine(StringLookup.wk(996577255));
                        sQuery.Append(StringLookup.wk(996577174) + Funciones.sqlEscape(Convert.ToString(info2.impuesto)) + StringLookup.wk(996575100) + info2.tasa + StringLookup.wk(996420163) + info2.importe + StringLookup.wk(996420163));
                        sQuery.Append(StringLookup.wk(996577155) + DateTime.Now.ToString(StringLookup.wk(996439066)) + StringLookup.wk(996477457) + LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales + StringLookup.wk(996577199));
                        // The closing parenthesis is a literal here, whereas the retained block
                        // ends with a lookup string.
                        sQuery.Append(')');
                        sQuery.AppendLine(StringLookup.wk(996573644));
                    }
                    // The retained block drops one column piece and the tasa value that the
                    // transferred block has, writing only impuesto and importe. Every piece goes
                    // through AppendLine, so each sits on its own line.
                    foreach (CLS_ImpuestosRetencionesInfo info3 in ImpuestosRetenidos)
                    {
                        sQuery.AppendLine(string.Format(StringLookup.wk(996577009), StringLookup.wk(996419517)));
                        sQuery.AppendLine(StringLookup.wk(996576840) + ImpuestosRetenidosTableName + StringLookup.wk(996576885));
                        sQuery.AppendLine(StringLookup.wk(996576877));
                        sQuery.AppendLine(StringLookup.wk(996576792));
                        sQuery.AppendLine(StringLookup.wk(996576828));
                        sQuery.AppendLine(StringLookup.wk(996576813));
                        sQuery.AppendLine(StringLookup.wk(996577255));
                        sQuery.AppendLine(StringLookup.wk(996577174) + Funciones.sqlEscape(Convert.ToString(info3.impuesto)) + StringLookup.wk(996575100) + info3.importe + StringLookup.wk(996420163));
                        sQuery.AppendLine(StringLookup.wk(996577155) + DateTime.Now.ToString(StringLookup.wk(996439066)) + StringLookup.wk(996477457) + LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales + StringLookup.wk(996577199));
                        sQuery.AppendLine(StringLookup.wk(996573652));
                        sQuery.AppendLine(StringLookup.wk(996573644));
                    }
                    try
                    {
                        // Repeats the Receptor and Version check used for the payroll fields, so
                        // only entities that refreshed those fields get the extra text from
                        // BuildNomina12String.
                        if ((entity.Receptor != null) && (entity.Version == StringLookup.wk(996471435)))
                        {
                            // ComprobanteNomina is shared across entities and must be non-null
                            // here. Its totals are overwritten with this entity's values, using
                            // the same arithmetic as MaestraInfo.
                            ComprobanteNomina.total = (entity.TotalPercepciones + entity.TotalOtrosPagos) - entity.TotalDeducciones;
                            ComprobanteNomina.subTotal = entity.TotalPercepciones + entity.TotalOtrosPagos;
                            // BuildNomina12String receives MaestraInfo after this entity's uuid,
                            // totals and payroll fields are set, so the call must stay after those
                            // assignments.
                            string query = BuildNomina12String(MaestraInfo, ComprobanteHeaderTableName, entity, gReciboSATTablename, ComprobanteNomina);
                            sQuery.AppendLine(query);
                        }
                    }
                    catch (Exception exception)
                    {
                        // Any failure while building the extra text, including a null
                        // ComprobanteNomina, is rethrown as a plain Exception. Its message is a
                        // lookup prefix followed by the original message; only the message text is
                        // carried over.
                        throw new Exception(StringLookup.wk(996579401) + exception.Message);
                    }
                    // Fixed closing text ends the batch and is identical for every entity.
                    sQuery.AppendLine(StringLookup.wk(996636254));
                    sQuery.AppendLine(StringLookup.wk(996580777));
                    sQuery.AppendLine(StringLookup.wk(996590547));
                    sQuery.AppendLine(StringLookup.wk(996590533));
                    sQuery.AppendLine(StringLookup.wk(996636262));
                    sQuery.AppendLine(StringLookup.wk(996580695));
                    sQuery.AppendLine(StringLookup.wk(996579682));
                    // The whole batch runs in one call per entity on the base class
                    // ConnectionString. Later entities are not sent until this call returns.
                    DataTable table = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sQuery.ToString(), base.ConnectionString, 999);
                    // Reads the looked-up column of the first row, so the result needs at least
                    // one row. A non-empty value stops the loop and returns that value, leaving
                    // any remaining entities unsent; an empty value moves on to the next entity.
                    if (table.Rows[0][StringLookup.wk(996497270)].ToString() != string.Empty)
                    {
                        return table.Rows[0][StringLookup.wk(996497270)].ToString();
                    }
                    // Advanced only on the empty-result path, so the next entity gets the next
                    // suffix.
                    nominaIndex++;
                }
            }
            // Reached when the version does not match, the list is empty, or every batch returned
            // an empty value.
            return string.Empty;
        }
    }
}
