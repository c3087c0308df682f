/*
 * Persists one document to the database by building a single SQL batch in a StringBuilder and
 * running it with one ExecuteScalar call, whose first value becomes the Int32 result. The batch
 * covers, in order: the master record from MaestraInfo; the header record and one row per detail
 * line from ComprobanteInfo; one row per transferred and per retained tax; and, when Pagos has
 * entries, a nested set of payment, related-document, payment-tax, retention and transfer rows.
 * Nearly all SQL text comes from StringLookup.wk fragments. The C# code supplies only table names
 * from CLS_MAESTRA, master column names from CLS_gMaestraSATFieldNames, escaped entity values, and
 * a time-and-user stamp from DateTime.Now and GLOBAL.gUsuario.Iniciales. Nothing is sent until the
 * final call, so an exception while building leaves the database untouched.
 */
using System;
using System.Collections.Generic;
using System.Text;
using LORVAVEX.PROCNASA.DataAccess;
using LORVAVEX.PROCNASA;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;


namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    public partial class CLS_gMaestraSAT_DAL : CLS_gMaestraDAL
    {
        /// <summary>
        /// Mutates MaestraInfo in place, turning null text fields into empty strings, and returns
        /// whatever the batch's first scalar converts to as Int32. MaestraInfo, its XML,
        /// ComprobanteInfo, ImpuestosTrasladados and ImpuestosRetenidos must all be non-null,
        /// because the code dereferences or enumerates them without checks; empty lists simply add
        /// no rows. Pagos may be null or empty. When it has entries, every pago's Documentos and
        /// Impuestos, and every Impuestos entry's Retenciones and Traslados, must also be non-null.
        /// </summary>
        public Int32 Save(CLS_gMaestraInfo MaestraInfo, CLS_gComprobanteInfo ComprobanteInfo, List<CLS_ImpuestosTrasladosInfo> ImpuestosTrasladados, List<CLS_ImpuestosRetencionesInfo> ImpuestosRetenidos, List<CLS_PagoSATInfo> Pagos = null)
        {
            // Accumulates the whole batch. The order of appends is the order in which the database
            // receives the statements, so moving a block changes what runs first.
            StringBuilder s = new StringBuilder();
            // Supplies column names only for the master update and insert. The header, detail, tax
            // and payment statements take their column names from looked-up fragments instead.
            CLS_gMaestraSATFieldNames fieldNames = new CLS_gMaestraSATFieldNames();
            CLS_MAESTRA theclMaestra = new CLS_MAESTRA();
            // Both tax table names are resolved once through CLS_MAESTRA. The same keys, 996417701
            // and 996419517, are passed again as format arguments at the start of each per-row tax
            // statement, so a key change has to be made in both places.
            string impuestosTrasladadosTableName = theclMaestra.GetHeaderTableName(StringLookup.wk(996417701));
            string impuestosRetenidosTableName = theclMaestra.GetHeaderTableName(StringLookup.wk(996419517));

            // These fields are forced to non-null before any SQL is built. RazonSocialEmisor,
            // RazonSocialReceptor and AcuseCancelado later have Replace called on them, which
            // throws NullReferenceException on a null instance. The rest go to sqlEscape or
            // Convert.ToString. The caller's object keeps the empty strings after the call
            // returns.
            MaestraInfo.RazonSocialEmisor = MaestraInfo.RazonSocialEmisor != null ? MaestraInfo.RazonSocialEmisor : string.Empty;
            MaestraInfo.RazonSocialReceptor = MaestraInfo.RazonSocialReceptor != null ? MaestraInfo.RazonSocialReceptor : string.Empty;
            MaestraInfo.Serie = MaestraInfo.Serie != null ? MaestraInfo.Serie : string.Empty;
            MaestraInfo.Folio = MaestraInfo.Folio != null ? MaestraInfo.Folio : string.Empty;
            MaestraInfo.Informacion = MaestraInfo.Informacion != null ? MaestraInfo.Informacion : string.Empty;
            // Tests IsNullOrEmpty rather than null, but the outcome matches its neighbours: null
            // becomes empty and empty stays empty.
            MaestraInfo.AcuseCancelado = !string.IsNullOrEmpty(MaestraInfo.AcuseCancelado) ? MaestraInfo.AcuseCancelado : string.Empty;
            MaestraInfo.ClaveNomina = MaestraInfo.ClaveNomina != null ? MaestraInfo.ClaveNomina : string.Empty;
            MaestraInfo.TipoNomina = MaestraInfo.TipoNomina != null ? MaestraInfo.TipoNomina : string.Empty;
            MaestraInfo.PeriodicidadPago = MaestraInfo.PeriodicidadPago != null ? MaestraInfo.PeriodicidadPago : string.Empty;
            MaestraInfo.FormaDePago = MaestraInfo.FormaDePago != null ? MaestraInfo.FormaDePago : string.Empty;
            MaestraInfo.MetodoDePago = MaestraInfo.MetodoDePago != null ? MaestraInfo.MetodoDePago : string.Empty;

            // Formatted with key 996439066, the same format used for every master date and for the
            // time stamps written with each row.
            string FechaPagoMaestra = MaestraInfo.FechaPago.ToString(StringLookup.wk(996439066));
            // An unassigned DateTime is 0001-01-01, so Year == 1 marks an unset FechaPago. That
            // value is written as fragment 996574890 instead of as a formatted date. FechaTimbrado
            // and FechaFacturacion get no such check and are always formatted.
            FechaPagoMaestra = MaestraInfo.FechaPago.Year == 1 ? StringLookup.wk(996574890) : FechaPagoMaestra;


            // Leading fragments of the master section. Only one of them takes data,
            // SqlText(MaestraInfo.uuid), and the update condition further down names that same
            // uuid again.
            s.AppendLine(StringLookup.wk(996574799));
            s.AppendLine(StringLookup.wk(996574824));
            s.AppendLine(StringLookup.wk(996574728));
            s.AppendLine(StringLookup.wk(996590301));
            s.AppendLine(StringLookup.wk(996590284));
            s.AppendLine(string.Format(StringLookup.wk(996574756), SqlText(MaestraInfo.uuid)));
            s.AppendLine(StringLookup.wk(996575104));
            s.AppendLine(StringLookup.wk(996590636));

            //Update a tabla gMaestra
            s.AppendLine(StringLookup.wk(996575142));
            // Each assignment is self-contained. Text values sit between fragments 996575047 and
            // 996575100, numbers are concatenated with their default ToString text between
            // 996575091 and 996420163, and flags go through template 996575081. Order here is
            // free, so adding a column to the update takes one Append in the matching style.
            s.Append(fieldNames.FechaTimbrado + StringLookup.wk(996575047) + MaestraInfo.FechaTimbrado.ToString(StringLookup.wk(996439066)) + StringLookup.wk(996575100));
            s.Append(fieldNames.Folio + StringLookup.wk(996575047) + Funciones.sqlEscape(MaestraInfo.Folio) + StringLookup.wk(996575100));
            s.Append(fieldNames.Origen + StringLookup.wk(996575047) + Funciones.sqlEscape(MaestraInfo.Origen) + StringLookup.wk(996575100));
            s.Append(fieldNames.IdPDF + StringLookup.wk(996575091) + MaestraInfo.IdPDF + StringLookup.wk(996420163));
            // Replace runs before sqlEscape: every occurrence of fragment 996456288 is swapped for
            // 996439642, and the escaper only sees the result. The insert applies the identical
            // Replace to the same three fields and to XML.
            s.Append(fieldNames.RazonSocialEmisor + StringLookup.wk(996575047) + Funciones.sqlEscape(MaestraInfo.RazonSocialEmisor.Replace(StringLookup.wk(996456288), StringLookup.wk(996439642))) + StringLookup.wk(996575100));
            s.Append(fieldNames.RazonSocialReceptor + StringLookup.wk(996575047) + Funciones.sqlEscape(MaestraInfo.RazonSocialReceptor.Replace(StringLookup.wk(996456288), StringLookup.wk(996439642))) + StringLookup.wk(996575100));
            s.Append(fieldNames.RFCEmisor + StringLookup.wk(996575047) + Funciones.sqlEscape(MaestraInfo.RFCEmisor) + StringLookup.wk(996575100));
            s.Append(fieldNames.RFCReceptor + StringLookup.wk(996575047) + Funciones.sqlEscape(MaestraInfo.RFCReceptor) + StringLookup.wk(996575100));
            s.Append(fieldNames.Serie + StringLookup.wk(996575047) + Funciones.sqlEscape(MaestraInfo.Serie) + StringLookup.wk(996575100));
            s.Append(fieldNames.Subtotal + StringLookup.wk(996575091) + MaestraInfo.Subtotal + StringLookup.wk(996420163));
            s.Append(fieldNames.Total + StringLookup.wk(996575091) + MaestraInfo.Total + StringLookup.wk(996420163));
            s.Append(fieldNames.TipoComprobante + StringLookup.wk(996575047) + Funciones.sqlEscape(MaestraInfo.TipoComprobante) + StringLookup.wk(996575100));
            s.Append(fieldNames.AgrupacionId + StringLookup.wk(996575091) + MaestraInfo.AgrupacionId + StringLookup.wk(996420163));
            s.Append(fieldNames.Año + StringLookup.wk(996575091) + MaestraInfo.Año + StringLookup.wk(996420163));
            s.Append(fieldNames.Mes + StringLookup.wk(996575047) + SqlText(MaestraInfo.Mes) + StringLookup.wk(996575100));
            // Booleans are never written directly. True maps to fragment 996436818 and false to
            // 996436961, the same pair used for every flag in both the update and the insert.
            s.Append(string.Format(StringLookup.wk(996575081), fieldNames.Cancelado, MaestraInfo.Cancelado ? StringLookup.wk(996436818) : StringLookup.wk(996436961)));
            s.Append(fieldNames.Moneda + StringLookup.wk(996575047) + Funciones.sqlEscape(MaestraInfo.Moneda) + StringLookup.wk(996575100));
            s.Append(fieldNames.TipoDeCambio + StringLookup.wk(996575091) + MaestraInfo.TipoDeCambio + StringLookup.wk(996420163));
            s.Append(fieldNames.Informacion + StringLookup.wk(996575047) + Funciones.sqlEscape(MaestraInfo.Informacion) + StringLookup.wk(996575100));
            s.Append(string.Format(StringLookup.wk(996575081), fieldNames.IsValid, MaestraInfo.IsValid ? StringLookup.wk(996436818) : StringLookup.wk(996436961)));
            // ClaveNomina, TipoNomina and PeriodicidadPago pass through Convert.ToString before
            // escaping. After the normalization at the top they are non-null strings.
            s.Append(fieldNames.ClaveNomina + StringLookup.wk(996575047) + Funciones.sqlEscape(Convert.ToString(MaestraInfo.ClaveNomina)) + StringLookup.wk(996575100));
            s.Append(fieldNames.TipoNomina + StringLookup.wk(996575047) + Funciones.sqlEscape(Convert.ToString(MaestraInfo.TipoNomina)) + StringLookup.wk(996575100));
            s.Append(fieldNames.PeriodicidadPago + StringLookup.wk(996575047) + Funciones.sqlEscape(Convert.ToString(MaestraInfo.PeriodicidadPago)) + StringLookup.wk(996575100));
            // Uses the precomputed FechaPagoMaestra, so the Year-1 substitution applies equally
            // here and in the insert.
            s.Append(fieldNames.FechaPago + StringLookup.wk(996575047) + FechaPagoMaestra + StringLookup.wk(996575100));
            s.Append(fieldNames.FechaFacturacion + StringLookup.wk(996575047) + MaestraInfo.FechaFacturacion.ToString(StringLookup.wk(996439066)) + StringLookup.wk(996575100));
            s.Append(string.Format(StringLookup.wk(996575081), fieldNames.CanceladoContabilizado, MaestraInfo.CanceladoContabilizado ? StringLookup.wk(996436818) : StringLookup.wk(996436961)));
            s.Append(fieldNames.AcuseCancelado + StringLookup.wk(996575047) + Funciones.sqlEscape(MaestraInfo.AcuseCancelado.Replace(StringLookup.wk(996456288), StringLookup.wk(996439642))) + StringLookup.wk(996575100));
            s.Append(fieldNames.Iva + StringLookup.wk(996575091) + MaestraInfo.Iva + StringLookup.wk(996420163));
            s.Append(fieldNames.uuid + StringLookup.wk(996575047) + SqlText(MaestraInfo.uuid) + StringLookup.wk(996575100));
            s.Append(fieldNames.Descuento + StringLookup.wk(996575091) + MaestraInfo.Descuento + StringLookup.wk(996420163));
            s.Append(fieldNames.ISHPorcentaje + StringLookup.wk(996575091) + MaestraInfo.ISHPorcentaje + StringLookup.wk(996420163));
            s.Append(fieldNames.ISHImporte + StringLookup.wk(996575091) + MaestraInfo.ISHImporte + StringLookup.wk(996420163));
            s.Append(fieldNames.VersionCFDI + StringLookup.wk(996575047) + SqlText(MaestraInfo.VersionCFDI) + StringLookup.wk(996575100));
            // XML is the one Replace target that is not normalized beforehand, so a null
            // MaestraInfo.XML throws here, before any SQL is sent.
            s.Append(fieldNames.XML + StringLookup.wk(996575047) + Funciones.sqlEscape(MaestraInfo.XML.Replace(StringLookup.wk(996456288), StringLookup.wk(996439642))) + StringLookup.wk(996575100));
            s.Append(fieldNames.FormaDePago + StringLookup.wk(996575047) + Funciones.sqlEscape(MaestraInfo.FormaDePago) + StringLookup.wk(996575100));
            s.Append(fieldNames.MetodoDePago + StringLookup.wk(996575047) + Funciones.sqlEscape(MaestraInfo.MetodoDePago) + StringLookup.wk(996575100));
            // Stamps the current local time, in the shared date format, together with
            // GLOBAL.gUsuario.Iniciales. Iniciales is read without a check, so a user must be
            // loaded in GLOBAL before saving.
            s.Append(StringLookup.wk(996575000) + DateTime.Now.ToString(StringLookup.wk(996439066)) + StringLookup.wk(996574981) + GLOBAL.gUsuario.Iniciales + StringLookup.wk(996456288));
            // Pairs fieldNames.uuid with SqlText(MaestraInfo.uuid), the same value given to the
            // leading fragment. This ties the update to this record's uuid, which is also
            // reassigned to that same value in the SET list.
            s.AppendLine(StringLookup.wk(996575024) + fieldNames.uuid + StringLookup.wk(996526040) + SqlText(MaestraInfo.uuid) + StringLookup.wk(996456288));
            // This three-fragment sequence (996590959, 996575011, 996590636) also separates the
            // header update from the header insert, giving both records the same
            // update-then-insert layout. Any choice between the two sections happens inside the
            // SQL text, because the C# always appends both.
            s.AppendLine(StringLookup.wk(996590959));
            s.AppendLine(StringLookup.wk(996575011));
            s.AppendLine(StringLookup.wk(996590636));

            //Insert a tabla gMaestra
            s.AppendLine(string.Format(StringLookup.wk(996573400), BookName));
            s.AppendLine(StringLookup.wk(996573352));
            // Columns here and values in the row that follows are matched purely by position: 36
            // entity fields from FechaTimbrado to MetodoDePago, then the trailing fragment and
            // stamp values. Unlike the update, adding or reordering a field means editing both
            // lists identically. Here uuid and XML come right after Total, not near the end as
            // they do in the update.
            s.Append(fieldNames.FechaTimbrado + StringLookup.wk(996420163) + fieldNames.Folio + StringLookup.wk(996420163) + fieldNames.Origen + StringLookup.wk(996420163) + fieldNames.IdPDF + StringLookup.wk(996420163) + fieldNames.RazonSocialEmisor + StringLookup.wk(996420163));
            s.Append(fieldNames.RazonSocialReceptor + StringLookup.wk(996420163) + fieldNames.RFCEmisor + StringLookup.wk(996420163) + fieldNames.RFCReceptor + StringLookup.wk(996420163) + fieldNames.Serie + StringLookup.wk(996420163) + fieldNames.Subtotal + StringLookup.wk(996420163));
            s.Append(fieldNames.Total + StringLookup.wk(996420163) + fieldNames.uuid + StringLookup.wk(996420163) + fieldNames.XML + StringLookup.wk(996420163) + fieldNames.TipoComprobante + StringLookup.wk(996420163) + fieldNames.AgrupacionId + StringLookup.wk(996420163));
            s.Append(fieldNames.Año + StringLookup.wk(996420163) + fieldNames.Mes + StringLookup.wk(996420163) + fieldNames.Cancelado + StringLookup.wk(996420163) + fieldNames.Moneda + StringLookup.wk(996420163) + fieldNames.TipoDeCambio + StringLookup.wk(996420163));
            s.Append(fieldNames.Informacion + StringLookup.wk(996420163) + fieldNames.IsValid + StringLookup.wk(996420163) + fieldNames.ClaveNomina + StringLookup.wk(996420163) + fieldNames.TipoNomina + StringLookup.wk(996420163) + fieldNames.PeriodicidadPago + StringLookup.wk(996420163));
            s.Append(fieldNames.FechaPago + StringLookup.wk(996420163) + fieldNames.FechaFacturacion + StringLookup.wk(996420163) + fieldNames.CanceladoContabilizado + StringLookup.wk(996420163) + fieldNames.AcuseCancelado + StringLookup.wk(996420163) + fieldNames.Descuento + StringLookup.wk(996420163) + fieldNames.ISHPorcentaje + StringLookup.wk(996420163) + fieldNames.ISHImporte + StringLookup.wk(996420163) + fieldNames.Iva + StringLookup.wk(996420163) + fieldNames.VersionCFDI + StringLookup.wk(996420163) + fieldNames.FormaDePago + StringLookup.wk(996420163) + fieldNames.MetodoDePago + StringLookup.wk(996420163));
            s.Append(StringLookup.wk(996573255));
            s.AppendLine(StringLookup.wk(996573194));
            // Value row in the same order as the column list. Text goes through sqlEscape or
            // SqlText, numbers such as IdPDF, Subtotal and Total are concatenated as they are, and
            // flags use the same true/false fragments as the update.
            s.Append(StringLookup.wk(996456288) + MaestraInfo.FechaTimbrado.ToString(StringLookup.wk(996439066)) + StringLookup.wk(996477457) + Funciones.sqlEscape(MaestraInfo.Folio) + StringLookup.wk(996477457) + Funciones.sqlEscape(MaestraInfo.Origen) + StringLookup.wk(996575100) + MaestraInfo.IdPDF + StringLookup.wk(996486957) + Funciones.sqlEscape(MaestraInfo.RazonSocialEmisor.Replace(StringLookup.wk(996456288), StringLookup.wk(996439642))) + StringLookup.wk(996575100));
            s.Append(StringLookup.wk(996456288) + Funciones.sqlEscape(MaestraInfo.RazonSocialReceptor.Replace(StringLookup.wk(996456288), StringLookup.wk(996439642))) + StringLookup.wk(996477457) + Funciones.sqlEscape(MaestraInfo.RFCEmisor) + StringLookup.wk(996477457) + Funciones.sqlEscape(MaestraInfo.RFCReceptor) + StringLookup.wk(996477457) + Funciones.sqlEscape(MaestraInfo.Serie) + StringLookup.wk(996575100) + MaestraInfo.Subtotal + StringLookup.wk(996420163));
            s.Append(MaestraInfo.Total + StringLookup.wk(996486957) + SqlText(MaestraInfo.uuid) + StringLookup.wk(996477457) + Funciones.sqlEscape(MaestraInfo.XML.Replace(StringLookup.wk(996456288), StringLookup.wk(996439642))) + StringLookup.wk(996477457) + Funciones.sqlEscape(MaestraInfo.TipoComprobante) + StringLookup.wk(996575100) + MaestraInfo.AgrupacionId + StringLookup.wk(996420163));
            s.Append(MaestraInfo.Año + StringLookup.wk(996486957) + SqlText(MaestraInfo.Mes) + StringLookup.wk(996575100) + (MaestraInfo.Cancelado ? StringLookup.wk(996436818) : StringLookup.wk(996436961)) + StringLookup.wk(996486957) + Funciones.sqlEscape(MaestraInfo.Moneda) + StringLookup.wk(996575100) + MaestraInfo.TipoDeCambio + StringLookup.wk(996420163));
            s.Append(StringLookup.wk(996456288) + Funciones.sqlEscape(MaestraInfo.Informacion) + StringLookup.wk(996575100) + (MaestraInfo.IsValid ? StringLookup.wk(996436818) : StringLookup.wk(996436961)) + StringLookup.wk(996486957) + Funciones.sqlEscape(Convert.ToString(MaestraInfo.ClaveNomina)) + StringLookup.wk(996477457) + Funciones.sqlEscape(Convert.ToString(MaestraInfo.TipoNomina)) + StringLookup.wk(996477457) + Funciones.sqlEscape(Convert.ToString(MaestraInfo.PeriodicidadPago)) + StringLookup.wk(996575100));
            s.Append(StringLookup.wk(996456288) + FechaPagoMaestra + StringLookup.wk(996477457) + MaestraInfo.FechaFacturacion.ToString(StringLookup.wk(996439066)) + StringLookup.wk(996575100) + (MaestraInfo.CanceladoContabilizado ? StringLookup.wk(996436818) : StringLookup.wk(996436961)) + StringLookup.wk(996486957) + Funciones.sqlEscape(MaestraInfo.AcuseCancelado.Replace(StringLookup.wk(996456288), StringLookup.wk(996439642))) + StringLookup.wk(996575100) + MaestraInfo.Descuento + StringLookup.wk(996420163) + MaestraInfo.ISHPorcentaje + StringLookup.wk(996420163) + MaestraInfo.ISHImporte + StringLookup.wk(996420163) + MaestraInfo.Iva + StringLookup.wk(996486957) + SqlText(MaestraInfo.VersionCFDI) + StringLookup.wk(996477457) + Funciones.sqlEscape(MaestraInfo.FormaDePago) + StringLookup.wk(996477457) + Funciones.sqlEscape(MaestraInfo.MetodoDePago) + StringLookup.wk(996575100));
            // The new row receives the current local time and the current user's Iniciales, built
            // the same way as the stamp in the update.
            s.Append(StringLookup.wk(996573243) + DateTime.Now.ToString(StringLookup.wk(996439066)) + StringLookup.wk(996477457) + GLOBAL.gUsuario.Iniciales + StringLookup.wk(996573227));
            s.AppendLine(StringLookup.wk(996573652));
            s.AppendLine(StringLookup.wk(996573644));
            s.AppendLine(StringLookup.wk(996590959));


            // Header and detail tables both resolve from key 996428319. That key is also passed
            // raw, unresolved, to the opening fragment of the header insert.
            string header = theclMaestra.GetHeaderTableName(StringLookup.wk(996428319));
            string detail = theclMaestra.GetDetailTableName(StringLookup.wk(996428319));

            s.AppendLine(StringLookup.wk(996573568));
            s.AppendLine(StringLookup.wk(996573526));
            // The header section opens with a fragment that takes the resolved header table and
            // MaestraInfo.uuid, mirroring the master's leading block.
            s.AppendLine(string.Format(StringLookup.wk(996573554), header, SqlText(MaestraInfo.uuid)));
            s.AppendLine(StringLookup.wk(996573941));
            s.AppendLine(StringLookup.wk(996590636));
            // Template 996573783 takes a column fragment plus a text value, while 996573712 takes
            // the numeric ones (Iva, Subtotal, Total) unescaped. The column given to 996573801
            // receives no ComprobanteInfo value, so its value lives in the template. The last pair
            // uses 996573758 instead, so a new column belongs before it.
            s.AppendLine(string.Format(StringLookup.wk(996573847), header, GLOBAL.gUsuario.Iniciales));
            s.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468191), Funciones.sqlEscape(ComprobanteInfo.CantidadConLetra)));
            s.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468165), Funciones.sqlEscape(ComprobanteInfo.CondicionesDePago)));
            s.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996441877), ComprobanteInfo.Descuento));
            s.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468202), Funciones.sqlEscape(ComprobanteInfo.EmisorCalle)));
            s.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468117), SqlText(ComprobanteInfo.EmisorCodigoPostal)));
            s.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468153), Funciones.sqlEscape(ComprobanteInfo.EmisorColonia)));
            s.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468130), Funciones.sqlEscape(ComprobanteInfo.EmisorEstado)));
            s.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468044), Funciones.sqlEscape(ComprobanteInfo.EmisorMunicipio)));
            s.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468083), Funciones.sqlEscape(ComprobanteInfo.EmisorNoExterior)));
            s.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996467993), Funciones.sqlEscape(ComprobanteInfo.EmisorPais)));
            s.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996467973), Funciones.sqlEscape(ComprobanteInfo.EmisorRazonSocial)));
            s.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468010), Funciones.sqlEscape(ComprobanteInfo.EmisorRFC)));
            // FechaTimbrado uses format key 996573763 here and in the header insert, not the
            // 996439066 format used for the master's dates.
            s.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996441941), ComprobanteInfo.FechaTimbrado.ToString(StringLookup.wk(996573763))));
            s.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996442046), SqlText(ComprobanteInfo.Folio)));
            s.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996441890), Funciones.sqlEscape(ComprobanteInfo.FormaDePago)));
            s.Append(string.Format(StringLookup.wk(996573801), StringLookup.wk(996426572)));
            s.Append(string.Format(StringLookup.wk(996573712), StringLookup.wk(996429542), ComprobanteInfo.Iva));
            s.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468439), Funciones.sqlEscape(ComprobanteInfo.NoCertificadoSAT)));
            s.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468477), Funciones.sqlEscape(ComprobanteInfo.ReceptorCalle)));
            s.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468454), SqlText(ComprobanteInfo.ReceptorCodigoPostal)));
            s.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468360), Funciones.sqlEscape(ComprobanteInfo.ReceptorColonia)));
            s.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468399), Funciones.sqlEscape(ComprobanteInfo.ReceptorEstado)));
            s.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468311), Funciones.sqlEscape(ComprobanteInfo.ReceptorMunicipio)));
            s.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468348), Funciones.sqlEscape(ComprobanteInfo.ReceptorNoExterior)));
            s.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468320), Funciones.sqlEscape(ComprobanteInfo.ReceptorPais)));
            s.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468234), Funciones.sqlEscape(ComprobanteInfo.ReceptorRazonSocial)));
            s.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468269), Funciones.sqlEscape(ComprobanteInfo.ReceptorRFC)));
            s.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468696), Funciones.sqlEscape(ComprobanteInfo.SelloCFD)));
            s.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468678), Funciones.sqlEscape(ComprobanteInfo.SelloSAT)));
            s.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996441997), SqlText(ComprobanteInfo.Serie)));
            s.Append(string.Format(StringLookup.wk(996573712), StringLookup.wk(996429560), ComprobanteInfo.Subtotal));
            s.Append(string.Format(StringLookup.wk(996573712), StringLookup.wk(996441858), ComprobanteInfo.Total));
            s.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468724), SqlText(ComprobanteInfo.Confirmacion)));
            s.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468638), SqlText(ComprobanteInfo.CfdiRelacionadoTipoRelacion)));
            s.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468616), SqlText(ComprobanteInfo.CfdiRelacionadoUUID)));
            s.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468651), SqlText(ComprobanteInfo.ReceptorResidenciafiscal)));
            s.Append(string.Format(StringLookup.wk(996573783), StringLookup.wk(996468553), SqlText(ComprobanteInfo.ReceptorNumregidtrib)));
            s.Append(string.Format(StringLookup.wk(996573758), StringLookup.wk(996468587), SqlText(ComprobanteInfo.ReceptorUsoCFDI)));
            // Ends the header update with fragment 996485697. That fragment is also the second
            // argument of the detail-table statement emitted after the header insert.
            s.AppendLine(string.Format(StringLookup.wk(996573739), StringLookup.wk(996485697)));
            s.AppendLine(StringLookup.wk(996590959));
            s.AppendLine(StringLookup.wk(996575011));
            s.AppendLine(StringLookup.wk(996590636));
            // Opens the header insert. The first fragment receives key 996428319 itself, and the
            // next one the resolved header table name.
            s.AppendLine(string.Format(StringLookup.wk(996574152), StringLookup.wk(996428319)));
            s.AppendLine(string.Format(StringLookup.wk(996574036), header));
            // Column names go in triples through template 996573965 and values in triples through
            // 996576409, lining up group by group for 39 columns in all. The final groups use
            // different templates (996574010 for names, 996576335 for values), so a new column
            // must go before them.
            s.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996468191), StringLookup.wk(996468165), StringLookup.wk(996441877)));
            s.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996468202), StringLookup.wk(996468117), StringLookup.wk(996468153)));
            s.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996468130), StringLookup.wk(996468044), StringLookup.wk(996468083)));
            s.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996467993), StringLookup.wk(996467973), StringLookup.wk(996468010)));
            s.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996441941), StringLookup.wk(996442046), StringLookup.wk(996441890)));
            s.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996426572), StringLookup.wk(996429542), StringLookup.wk(996468439)));
            s.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996468477), StringLookup.wk(996468454), StringLookup.wk(996468360)));
            s.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996468399), StringLookup.wk(996468311), StringLookup.wk(996468348)));
            s.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996468320), StringLookup.wk(996468234), StringLookup.wk(996468269)));
            s.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996468696), StringLookup.wk(996468678), StringLookup.wk(996441997)));
            s.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996429560), StringLookup.wk(996441858), StringLookup.wk(996441955)));
            s.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996468724), StringLookup.wk(996468638), StringLookup.wk(996468616)));
            s.Append(string.Format(StringLookup.wk(996574010), StringLookup.wk(996468651), StringLookup.wk(996468553), StringLookup.wk(996468587)));
            // Closes the column list with a template that embeds GLOBAL.gUsuario.Iniciales; the
            // value groups follow.
            s.AppendLine(string.Format(StringLookup.wk(996573991), GLOBAL.gUsuario.Iniciales));
            s.Append(string.Format(StringLookup.wk(996576496), Funciones.sqlEscape(ComprobanteInfo.CantidadConLetra), Funciones.sqlEscape(ComprobanteInfo.CondicionesDePago), ComprobanteInfo.Descuento));
            s.Append(string.Format(StringLookup.wk(996576409), Funciones.sqlEscape(ComprobanteInfo.EmisorCalle), SqlText(ComprobanteInfo.EmisorCodigoPostal), Funciones.sqlEscape(ComprobanteInfo.EmisorColonia)));
            s.Append(string.Format(StringLookup.wk(996576409), Funciones.sqlEscape(ComprobanteInfo.EmisorEstado), Funciones.sqlEscape(ComprobanteInfo.EmisorMunicipio), Funciones.sqlEscape(ComprobanteInfo.EmisorNoExterior)));
            s.Append(string.Format(StringLookup.wk(996576409), Funciones.sqlEscape(ComprobanteInfo.EmisorPais), Funciones.sqlEscape(ComprobanteInfo.EmisorRazonSocial), Funciones.sqlEscape(ComprobanteInfo.EmisorRFC)));
            s.Append(string.Format(StringLookup.wk(996576409), ComprobanteInfo.FechaTimbrado.ToString(StringLookup.wk(996573763)), SqlText(ComprobanteInfo.Folio), Funciones.sqlEscape(ComprobanteInfo.FormaDePago)));
            // Template 996576384 takes only two values, Iva and NoCertificadoSAT, while its
            // matching column group names three. The first of those columns, 996426572, gets the
            // value built into the template, as it did in the update.
            s.Append(string.Format(StringLookup.wk(996576384), ComprobanteInfo.Iva, Funciones.sqlEscape(ComprobanteInfo.NoCertificadoSAT)));
            s.Append(string.Format(StringLookup.wk(996576409), Funciones.sqlEscape(ComprobanteInfo.ReceptorCalle), SqlText(ComprobanteInfo.ReceptorCodigoPostal), Funciones.sqlEscape(ComprobanteInfo.ReceptorColonia)));
            s.Append(string.Format(StringLookup.wk(996576409), Funciones.sqlEscape(ComprobanteInfo.ReceptorEstado), Funciones.sqlEscape(ComprobanteInfo.ReceptorMunicipio), Funciones.sqlEscape(ComprobanteInfo.ReceptorNoExterior)));
            s.Append(string.Format(StringLookup.wk(996576409), Funciones.sqlEscape(ComprobanteInfo.ReceptorPais), Funciones.sqlEscape(ComprobanteInfo.ReceptorRazonSocial), Funciones.sqlEscape(ComprobanteInfo.ReceptorRFC)));
            s.Append(string.Format(StringLookup.wk(996576409), Funciones.sqlEscape(ComprobanteInfo.SelloCFD), Funciones.sqlEscape(ComprobanteInfo.SelloSAT), SqlText(ComprobanteInfo.Serie)));
            // The inserted header row takes its uuid value from ComprobanteInfo.UUID, while the
            // header's leading fragment was given MaestraInfo.uuid. Column 996441955 appears only
            // in this insert, never in the header update.
            s.Append(string.Format(StringLookup.wk(996576420), ComprobanteInfo.Subtotal, ComprobanteInfo.Total, SqlText(ComprobanteInfo.UUID)));
            s.Append(string.Format(StringLookup.wk(996576409), Funciones.sqlEscape(ComprobanteInfo.Confirmacion), Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoTipoRelacion), Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoUUID)));
            s.Append(string.Format(StringLookup.wk(996576335), Funciones.sqlEscape(ComprobanteInfo.ReceptorResidenciafiscal), Funciones.sqlEscape(ComprobanteInfo.ReceptorNumregidtrib), Funciones.sqlEscape(ComprobanteInfo.ReceptorUsoCFDI)));
            s.AppendLine(StringLookup.wk(996576373));
            s.AppendLine(StringLookup.wk(996573644));
            s.AppendLine(StringLookup.wk(996590959));

            // Emitted once, before any detail row and even when Detalle is empty. It takes the
            // detail table and the same fragment 996485697 that closed the header update.
            s.AppendLine(string.Format(StringLookup.wk(996576267), detail, StringLookup.wk(996485697)));

            // A null or empty Detalle produces no detail statements; otherwise each entry gets its
            // own complete insert. For example, three detail lines yield three statements of 20
            // columns each.
            if (ComprobanteInfo.Detalle != null && ComprobanteInfo.Detalle.Count > 0)
            {
                foreach (CLS_gComprobanteDetalleInfo detalle in ComprobanteInfo.Detalle)
                {
                    s.AppendLine(string.Format(StringLookup.wk(996576735), detail));
                    // Column groups of 2, 3, 1, 3, 3, 3, 3 and 2 names match value groups of the
                    // same sizes. Single template 996477022 serves both a column name and
                    // valorUnitario. Pair template 996576646 marks the last name group, matched on
                    // the value side by 996576570.
                    s.Append(string.Format(StringLookup.wk(996576661), StringLookup.wk(996466876), StringLookup.wk(996436455)));
                    s.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996417691), StringLookup.wk(996420110), StringLookup.wk(996420566)));
                    s.Append(string.Format(StringLookup.wk(996477022), StringLookup.wk(996420553)));
                    s.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996466861), StringLookup.wk(996420597), StringLookup.wk(996420577)));
                    s.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996466777), StringLookup.wk(996466753), StringLookup.wk(996466798)));
                    s.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996466711), StringLookup.wk(996466750), StringLookup.wk(996466725)));
                    s.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996467178), StringLookup.wk(996467094), StringLookup.wk(996467134)));
                    s.Append(string.Format(StringLookup.wk(996576646), StringLookup.wk(996467108), StringLookup.wk(996467018)));
                    s.AppendLine(string.Format(StringLookup.wk(996576695), GLOBAL.gUsuario.Iniciales));
                    s.Append(string.Format(StringLookup.wk(996576631), detalle.Cantidad, Funciones.sqlEscape(detalle.Descripcion)));
                    // A null or empty NoIdentificacion is replaced by fragment 996418003 before
                    // escaping. Unidad and the code fields go through SqlText, while the amounts
                    // and rates are formatted by string.Format without escaping.
                    s.Append(string.Format(StringLookup.wk(996576614), detalle.Importe, Funciones.sqlEscape(!string.IsNullOrEmpty(detalle.NoIdentificacion) ? detalle.NoIdentificacion : StringLookup.wk(996418003)), SqlText(detalle.Unidad)));
                    s.Append(string.Format(StringLookup.wk(996477022), detalle.valorUnitario));
                    s.Append(string.Format(StringLookup.wk(996576409), SqlText(detalle.Clave), SqlText(detalle.ClaveProdServ), SqlText(detalle.ClaveUnidad)));
                    s.Append(string.Format(StringLookup.wk(996576420), detalle.DescuentoC, detalle.Tras_Base, SqlText(detalle.Tras_Impuesto)));
                    s.Append(string.Format(StringLookup.wk(996576527), SqlText(detalle.Tras_TipoFactor), detalle.Tras_TasaoCuota, detalle.Tras_Importe));
                    s.Append(string.Format(StringLookup.wk(996576614), detalle.Ret_Base, SqlText(detalle.Ret_Impuesto), SqlText(detalle.Ret_TipoFactor)));
                    s.Append(string.Format(StringLookup.wk(996576570), detalle.Ret_TasaoCuota, detalle.Ret_Importe));
                }
            }

            // Each tax table gets this fragment pair once, before its rows, whether or not either
            // list has entries.
            s.AppendLine(StringLookup.wk(996576554) + impuestosTrasladadosTableName + StringLookup.wk(996576983));
            s.AppendLine(StringLookup.wk(996576554) + impuestosRetenidosTableName + StringLookup.wk(996576983));

            // Enumerated without a null check; an empty list adds nothing. Each entry becomes its
            // own insert, opened by a fragment formatted with key 996417701, the same key that
            // resolved the table name.
            foreach (CLS_ImpuestosTrasladosInfo impTrasInfo in ImpuestosTrasladados)
            {
                s.AppendLine(string.Format(StringLookup.wk(996577009), StringLookup.wk(996417701)));
                s.AppendLine(StringLookup.wk(996576840) + impuestosTrasladadosTableName + StringLookup.wk(996576885));
                // Five column fragments are followed by the value row. It holds impuesto, tasa and
                // importe, all through SqlText, and then the local time and the user's Iniciales.
                s.Append(StringLookup.wk(996576877));
                s.Append(StringLookup.wk(996576792));
                s.Append(StringLookup.wk(996576776));
                s.Append(StringLookup.wk(996576828));
                s.Append(StringLookup.wk(996576813));
                s.AppendLine(StringLookup.wk(996577255));
                s.Append(StringLookup.wk(996577174) + SqlText(impTrasInfo.impuesto) + StringLookup.wk(996575100) + SqlText(impTrasInfo.tasa) + StringLookup.wk(996420163) + SqlText(impTrasInfo.importe) + StringLookup.wk(996420163));
                s.Append(StringLookup.wk(996577155) + DateTime.Now.ToString(StringLookup.wk(996439066)) + StringLookup.wk(996477457) + GLOBAL.gUsuario.Iniciales + StringLookup.wk(996577199));

                // The transfer row ends with a literal ')' character. The retention rows instead
                // close with fragment 996573652, the one that also follows the master insert.
                s.Append(')');
                s.AppendLine(StringLookup.wk(996573644));
            }

            // Same shape as the transfer loop with one column fragment fewer (996576776 is left
            // out) and no tasa value, so each retention row carries only impuesto and importe.
            // Every piece here goes through AppendLine and so lands on its own line.
            foreach (CLS_ImpuestosRetencionesInfo impRetInfo in ImpuestosRetenidos)
            {
                s.AppendLine(string.Format(StringLookup.wk(996577009), StringLookup.wk(996419517)));
                s.AppendLine(StringLookup.wk(996576840) + impuestosRetenidosTableName + StringLookup.wk(996576885));
                s.AppendLine(StringLookup.wk(996576877));
                s.AppendLine(StringLookup.wk(996576792));
                s.AppendLine(StringLookup.wk(996576828));
                s.AppendLine(StringLookup.wk(996576813));
                s.AppendLine(StringLookup.wk(996577255));
                s.AppendLine(StringLookup.wk(996577174) + SqlText(impRetInfo.impuesto) + StringLookup.wk(996575100) + SqlText(impRetInfo.importe) + StringLookup.wk(996420163));
                s.AppendLine(StringLookup.wk(996577155) + DateTime.Now.ToString(StringLookup.wk(996439066)) + StringLookup.wk(996477457) + GLOBAL.gUsuario.Iniciales + StringLookup.wk(996577199));

                s.AppendLine(StringLookup.wk(996573652));
                s.AppendLine(StringLookup.wk(996573644));
            }

            // The whole payment section, preamble included, is emitted only when Pagos holds at
            // least one entry.
            if (Pagos != null && Pagos.Count > 0)
            {
                // Five tables are resolved, one per payment level, each from its own key. Those
                // keys reappear as format arguments at the start of the matching per-row insert.
                string headerComplementoPago = theclMaestra.GetHeaderTableName(StringLookup.wk(996428768));
                string headerDoctoRelacionado = theclMaestra.GetHeaderTableName(StringLookup.wk(996428673));
                string headerImpuestos = theclMaestra.GetHeaderTableName(StringLookup.wk(996428630));
                string headerRetenciones = theclMaestra.GetHeaderTableName(StringLookup.wk(996428658));
                string headerTraslados = theclMaestra.GetHeaderTableName(StringLookup.wk(996428558));

                // Preamble emitted once for all payments. Several of its fragments are formatted
                // with the resolved table names: headerImpuestos twice, and headerRetenciones and
                // headerTraslados through the same template 996576192.
                s.AppendLine(StringLookup.wk(996577185));
                s.AppendLine(StringLookup.wk(996577150));
                s.AppendLine(StringLookup.wk(996577046));
                s.AppendLine(StringLookup.wk(996577074));
                s.AppendLine(StringLookup.wk(996575433));
                s.AppendLine(StringLookup.wk(996575390));
                s.AppendLine(StringLookup.wk(996575410));
                s.AppendLine(StringLookup.wk(996575301));
                s.AppendLine(StringLookup.wk(996575257));
                s.AppendLine(StringLookup.wk(996575277));
                s.AppendLine(StringLookup.wk(996575682));
                s.AppendLine(string.Format(StringLookup.wk(996575636), headerComplementoPago));
                s.AppendLine(StringLookup.wk(996575557));
                s.AppendLine(StringLookup.wk(996575595));
                s.AppendLine(StringLookup.wk(996575546));
                s.AppendLine(StringLookup.wk(996575957));
                s.AppendLine(string.Format(StringLookup.wk(996575902), headerImpuestos));
                s.AppendLine(StringLookup.wk(996575826));
                s.AppendLine(StringLookup.wk(996575855));
                s.AppendLine(StringLookup.wk(996575788));
                s.AppendLine(string.Format(StringLookup.wk(996576192), headerRetenciones));
                s.AppendLine(string.Format(StringLookup.wk(996576192), headerTraslados));
                s.AppendLine(StringLookup.wk(996576133));
                s.AppendLine(StringLookup.wk(996576126));
                s.AppendLine(StringLookup.wk(996576111));
                s.AppendLine(StringLookup.wk(996576011));
                s.AppendLine(string.Format(StringLookup.wk(996576034), headerDoctoRelacionado));
                s.AppendLine(string.Format(StringLookup.wk(996576034), headerImpuestos));
                s.AppendLine(StringLookup.wk(996578543));
                s.AppendLine(StringLookup.wk(996424815));
                s.AppendLine(StringLookup.wk(996578489));
                s.AppendLine(StringLookup.wk(996578398));
                // Uses the same opening fragment 996576554 as the tax-table pair, here with the
                // payment table and closing fragment 996578430.
                s.AppendLine(StringLookup.wk(996576554) + headerComplementoPago + StringLookup.wk(996578430));

                // Rows are emitted depth-first: a payment, then each of its documents, then each
                // tax total followed by its retentions and then its transfers. For example, one
                // payment with two documents and one tax total holding one retention and two
                // transfers yields seven inserts, in the order P, D1, D2, I, R, T1, T2.
                foreach (CLS_PagoSATInfo pago in Pagos)
                {
                    // 17 columns in groups of 3, 3, 3, 3, 3 and 2 pair with value groups of the
                    // same sizes. The last group uses pair templates: 996576646 for names and
                    // 996579291 for values.
                    s.AppendLine(string.Format(StringLookup.wk(996578327), StringLookup.wk(996428768)));
                    s.AppendLine(string.Format(StringLookup.wk(996578789), headerComplementoPago));
                    s.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996578655), StringLookup.wk(996578638), StringLookup.wk(996578684)));
                    s.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996578659), StringLookup.wk(996474738), StringLookup.wk(996578573)));
                    s.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996578615), StringLookup.wk(996578598), StringLookup.wk(996579031)));
                    s.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996579071), StringLookup.wk(996459706), StringLookup.wk(996474278)));
                    s.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996579049), StringLookup.wk(996578960), StringLookup.wk(996578999)));
                    s.Append(string.Format(StringLookup.wk(996576646), StringLookup.wk(996578980), StringLookup.wk(996578895)));
                    s.AppendLine(string.Format(StringLookup.wk(996578938), GLOBAL.gUsuario.Iniciales));
                    // Each optional text becomes string.Empty when null or empty, so sqlEscape is
                    // never handed null here. Amount-like fields fall back to looked-up defaults
                    // instead.
                    s.Append(string.Format(StringLookup.wk(996576409), Funciones.sqlEscape(!string.IsNullOrEmpty(pago.CadPago) ? pago.CadPago : string.Empty), Funciones.sqlEscape(!string.IsNullOrEmpty(pago.CertPago) ? pago.CertPago : string.Empty), Funciones.sqlEscape(!string.IsNullOrEmpty(pago.CtaBeneficiario) ? pago.CtaBeneficiario : string.Empty)));
                    s.Append(string.Format(StringLookup.wk(996576409), Funciones.sqlEscape(!string.IsNullOrEmpty(pago.CtaOrdenante) ? pago.CtaOrdenante : string.Empty), Funciones.sqlEscape(!string.IsNullOrEmpty(pago.FechaPago) ? pago.FechaPago : string.Empty), Funciones.sqlEscape(!string.IsNullOrEmpty(pago.FormaDePagoP) ? pago.FormaDePagoP : string.Empty)));
                    // An empty Monto falls back to fragment 996436961, the same literal written
                    // for false flags in the master row.
                    s.Append(string.Format(StringLookup.wk(996576409), Funciones.sqlEscape(!string.IsNullOrEmpty(pago.MonedaP) ? pago.MonedaP : string.Empty), Funciones.sqlEscape(!string.IsNullOrEmpty(pago.Monto) ? pago.Monto : StringLookup.wk(996436961)), Funciones.sqlEscape(!string.IsNullOrEmpty(pago.NomBancoOrdExt) ? pago.NomBancoOrdExt : string.Empty)));
                    // The middle value is fragment 996578860, not a pago property. It fills column
                    // 996459706, which every child table also fills from a fixed fragment rather
                    // than from the entity.
                    s.Append(string.Format(StringLookup.wk(996578821), Funciones.sqlEscape(!string.IsNullOrEmpty(pago.NumOperacion) ? pago.NumOperacion : string.Empty), StringLookup.wk(996578860), Funciones.sqlEscape(!string.IsNullOrEmpty(pago.RFC) ? pago.RFC : string.Empty)));
                    s.Append(string.Format(StringLookup.wk(996576409), Funciones.sqlEscape(!string.IsNullOrEmpty(pago.RfcEmisorCtaBen) ? pago.RfcEmisorCtaBen : string.Empty), Funciones.sqlEscape(!string.IsNullOrEmpty(pago.RfcEmisorCtaOrd) ? pago.RfcEmisorCtaOrd : string.Empty), Funciones.sqlEscape(!string.IsNullOrEmpty(pago.SelloPago) ? pago.SelloPago : string.Empty)));
                    // An empty TipoCambioP falls back to 996436818, the literal used for true
                    // flags. Related documents treat an empty TipoCambioDR the same way.
                    s.Append(string.Format(StringLookup.wk(996579291), Funciones.sqlEscape(!string.IsNullOrEmpty(pago.TipoCadPago) ? pago.TipoCadPago : string.Empty), Funciones.sqlEscape(!string.IsNullOrEmpty(pago.TipoCambioP) ? pago.TipoCambioP : StringLookup.wk(996436818))));
                    s.AppendLine(StringLookup.wk(996579271));

                    // Documentos must be non-null for every saved payment. Each document becomes
                    // one 11-column insert, with column 996459706 filled by fragment 996577386.
                    foreach (CLS_DoctoRelacionadoSATInfo documento in pago.Documentos)
                    {
                        s.AppendLine(string.Format(StringLookup.wk(996579254), StringLookup.wk(996428673)));
                        s.AppendLine(string.Format(StringLookup.wk(996578789), headerDoctoRelacionado));
                        s.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996442046), StringLookup.wk(996579074), StringLookup.wk(996579117)));
                        s.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996577498), StringLookup.wk(996577477), StringLookup.wk(996577515)));
                        s.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996445964), StringLookup.wk(996577427), StringLookup.wk(996459706)));
                        s.Append(string.Format(StringLookup.wk(996576646), StringLookup.wk(996441997), StringLookup.wk(996446010)));
                        s.AppendLine(string.Format(StringLookup.wk(996577467), GLOBAL.gUsuario.Iniciales));
                        // ImpPagado, ImpSaldoAnt and ImpSaldoInsoluto default to 996436961 when
                        // empty, while the text fields default to string.Empty.
                        s.Append(string.Format(StringLookup.wk(996576409), Funciones.sqlEscape(!string.IsNullOrEmpty(documento.Folio) ? documento.Folio : string.Empty), Funciones.sqlEscape(!string.IsNullOrEmpty(documento.IdDocumento) ? documento.IdDocumento : string.Empty), Funciones.sqlEscape(!string.IsNullOrEmpty(documento.ImpPagado) ? documento.ImpPagado : StringLookup.wk(996436961))));
                        s.Append(string.Format(StringLookup.wk(996576409), Funciones.sqlEscape(!string.IsNullOrEmpty(documento.ImpSaldoAnt) ? documento.ImpSaldoAnt : StringLookup.wk(996436961)), Funciones.sqlEscape(!string.IsNullOrEmpty(documento.ImpSaldoInsoluto) ? documento.ImpSaldoInsoluto : StringLookup.wk(996436961)), Funciones.sqlEscape(!string.IsNullOrEmpty(documento.MetodoDePagoDR) ? documento.MetodoDePagoDR : string.Empty)));
                        s.Append(string.Format(StringLookup.wk(996577347), Funciones.sqlEscape(!string.IsNullOrEmpty(documento.MonedaDR) ? documento.MonedaDR : string.Empty), Funciones.sqlEscape(!string.IsNullOrEmpty(documento.NumParcialidad) ? documento.NumParcialidad : string.Empty), StringLookup.wk(996577386)));
                        s.Append(string.Format(StringLookup.wk(996579291), Funciones.sqlEscape(!string.IsNullOrEmpty(documento.Serie) ? documento.Serie : string.Empty), Funciones.sqlEscape(!string.IsNullOrEmpty(documento.TipoCambioDR) ? documento.TipoCambioDR : StringLookup.wk(996436818))));
                        s.AppendLine(StringLookup.wk(996577308));
                    }

                    // Impuestos must be non-null. Each entry inserts a three-column row: fixed
                    // fragment 996577386 (shared with the documents), then the retained total and
                    // the transferred total, each defaulting to 996436961 when empty.
                    foreach (CLS_ImpuestosSATInfo impuestosInfo in pago.Impuestos)
                    {
                        s.AppendLine(string.Format(StringLookup.wk(996577738), StringLookup.wk(996428630)));
                        s.AppendLine(string.Format(StringLookup.wk(996577612), headerImpuestos));
                        s.Append(string.Format(StringLookup.wk(996574010), StringLookup.wk(996459706), StringLookup.wk(996577541), StringLookup.wk(996577572)));
                        s.AppendLine(string.Format(StringLookup.wk(996577985), GLOBAL.gUsuario.Iniciales));
                        s.Append(string.Format(StringLookup.wk(996577983), StringLookup.wk(996577386), Funciones.sqlEscape(!string.IsNullOrEmpty(impuestosInfo.TotalImpuestosRetenidos) ? impuestosInfo.TotalImpuestosRetenidos : StringLookup.wk(996436961)), Funciones.sqlEscape(!string.IsNullOrEmpty(impuestosInfo.TotalImpuestosTrasladados) ? impuestosInfo.TotalImpuestosTrasladados : StringLookup.wk(996436961))));
                        s.AppendLine(StringLookup.wk(996577959));

                        // Retenciones is enumerated without a null check. Each retention inserts
                        // three columns: fixed fragment 996578155 first, then Importe (default
                        // 996436961) and Impuesto (default empty).
                        foreach (CLS_RetencionSATInfo retencion in impuestosInfo.Retenciones)
                        {
                            s.AppendLine(string.Format(StringLookup.wk(996577810), StringLookup.wk(996428658)));
                            s.AppendLine(string.Format(StringLookup.wk(996577612), headerRetenciones));
                            s.Append(string.Format(StringLookup.wk(996574010), StringLookup.wk(996459706), StringLookup.wk(996578194), StringLookup.wk(996578177)));
                            s.AppendLine(string.Format(StringLookup.wk(996578223), GLOBAL.gUsuario.Iniciales));
                            s.Append(string.Format(StringLookup.wk(996577983), StringLookup.wk(996578155), Funciones.sqlEscape(!string.IsNullOrEmpty(retencion.Importe) ? retencion.Importe : StringLookup.wk(996436961)), Funciones.sqlEscape(!string.IsNullOrEmpty(retencion.Impuesto) ? retencion.Impuesto : string.Empty)));
                            s.AppendLine(StringLookup.wk(996578069));
                        }

                        // Transfers reuse the retention's first three column fragments and its
                        // first value fragment, then add TasaOCuota and TipoFactor. Both of those
                        // default to 996436961 when empty, whereas Impuesto defaults to
                        // string.Empty.
                        foreach (CLS_TrasladoSATInfo traslado in impuestosInfo.Traslados)
                        {
                            s.AppendLine(string.Format(StringLookup.wk(996580607), StringLookup.wk(996428558)));
                            s.AppendLine(string.Format(StringLookup.wk(996577612), headerTraslados));
                            s.Append(string.Format(StringLookup.wk(996573965), StringLookup.wk(996459706), StringLookup.wk(996578194), StringLookup.wk(996578177)));
                            s.Append(string.Format(StringLookup.wk(996576646), StringLookup.wk(996580417), StringLookup.wk(996580461)));
                            s.AppendLine(string.Format(StringLookup.wk(996580377), GLOBAL.gUsuario.Iniciales));
                            s.Append(string.Format(StringLookup.wk(996580823), StringLookup.wk(996578155), Funciones.sqlEscape(!string.IsNullOrEmpty(traslado.Importe) ? traslado.Importe : StringLookup.wk(996436961)), Funciones.sqlEscape(!string.IsNullOrEmpty(traslado.Impuesto) ? traslado.Impuesto : string.Empty)));
                            s.Append(string.Format(StringLookup.wk(996579291), Funciones.sqlEscape(!string.IsNullOrEmpty(traslado.TasaOCuota) ? traslado.TasaOCuota : StringLookup.wk(996436961)), Funciones.sqlEscape(!string.IsNullOrEmpty(traslado.TipoFactor) ? traslado.TipoFactor : StringLookup.wk(996436961))));
                            s.AppendLine(StringLookup.wk(996580862));
                        }
                    }
                }
            }

            // Six closing fragments are appended once after every section, whether or not any
            // details or payments were present.
            s.AppendLine(StringLookup.wk(996580777));
            s.AppendLine(StringLookup.wk(996590547));
            s.AppendLine(StringLookup.wk(996590533));
            s.AppendLine(StringLookup.wk(996580695));
            s.AppendLine(StringLookup.wk(996590494));
            s.AppendLine(StringLookup.wk(996580675));


            // Runs the finished batch in one ExecuteScalar call on ConnectionString.
            // Convert.ToInt32 turns a null reference into 0 and throws for DBNull or non-numeric
            // text. No SQL reaches the database before this call.
            return Convert.ToInt32(SqlHelper.ExecuteScalar(s.ToString(), ConnectionString, 999));
        }
    }
}
