/*
 * Stages one parsed tax receipt as new, unsaved rows in caller-supplied DataTables. These are the
 * master record, a receipt header, concept lines, transferred and withheld taxes, and optionally
 * payment complements with their related documents and taxes. Save3 fills them in a fixed
 * parent-before-child order. Each child row points back to its parent, either through idmaestra or
 * through the parent's counter minus one. idmaestra and idcomprob are passed by value and used
 * as-is. Every other key comes from a ref counter that advances once per row added, so the caller
 * can keep numbering across many receipts. Most text goes through Funciones.sqlEscape and then
 * Truncate before being stored.
 */
using System;
using System.Collections.Generic;
using System.Data;

using LORVAVEX.PROCNASA;
using static LORVAVEX.PROCNASA.GLOBAL;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;

using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer { public partial class CLS_gMaestraSAT_DAL : CLS_gMaestraDAL {
           /// <summary>
           /// Writes only into the given DataTables and returns String.Empty when it finishes, so
           /// the caller's results are the added rows and the advanced ref counters. idimptras,
           /// idimpret, idpago, idpagodoc, idpagoimp, idpagoimpret and idpagoimptras must hold the
           /// next free key for their table when the method is called, and they hold the next free
           /// key again afterwards. ImpuestosTrasladados and ImpuestosRetenidos are iterated
           /// without a null check, so they must be non-null, though they may be empty; Pagos may
           /// be null.
           /// </summary>
           public string Save3(CLS_gMaestraInfo MaestraInfo, CLS_gComprobanteInfo ComprobanteInfo,
            List<CLS_ImpuestosTrasladosInfo> ImpuestosTrasladados, List<CLS_ImpuestosRetencionesInfo> ImpuestosRetenidos,
            ref DataTable dtGmaestrasat, ref DataTable dtComprobantesH, ref DataTable dtComprobantesD,
            ref DataTable dtImpuestosTras, ref DataTable dtImpuestosRet,
            ref DataTable dtPagos, ref DataTable dtPagosDocs, ref DataTable dtPagosImpuestos, ref DataTable dtPagosTraslados, ref DataTable dtPagosRetenciones,
            int idmaestra, int idcomprob, ref int idimptras, ref int idimpret,
            ref int idpago, ref int idpagodoc, ref int idpagoimp, ref int idpagoimpret, ref int idpagoimptras,
            List<CLS_PagoSATInfo> Pagos = null) {
            // Turns null text fields into empty strings before any row is built.
            // RazonSocialEmisor, RazonSocialReceptor and AcuseCancelado are later called with
            // .Replace, which would throw NullReferenceException on null. Only the fields listed
            // here are coalesced.
            MaestraInfo.RazonSocialEmisor = MaestraInfo.RazonSocialEmisor != null ? MaestraInfo.RazonSocialEmisor : string.Empty;
            MaestraInfo.RazonSocialReceptor = MaestraInfo.RazonSocialReceptor != null ? MaestraInfo.RazonSocialReceptor : string.Empty;
            MaestraInfo.Serie = MaestraInfo.Serie != null ? MaestraInfo.Serie : string.Empty;
            MaestraInfo.Folio = MaestraInfo.Folio != null ? MaestraInfo.Folio : string.Empty;
            MaestraInfo.Informacion = MaestraInfo.Informacion != null ? MaestraInfo.Informacion : string.Empty;
            // IsNullOrEmpty gives the same result as the null checks around it, because an empty
            // string is also replaced by string.Empty.
            MaestraInfo.AcuseCancelado = !string.IsNullOrEmpty(MaestraInfo.AcuseCancelado) ? MaestraInfo.AcuseCancelado : string.Empty;
            MaestraInfo.ClaveNomina = MaestraInfo.ClaveNomina != null ? MaestraInfo.ClaveNomina : string.Empty;
            MaestraInfo.TipoNomina = MaestraInfo.TipoNomina != null ? MaestraInfo.TipoNomina : string.Empty;
            MaestraInfo.PeriodicidadPago = MaestraInfo.PeriodicidadPago != null ? MaestraInfo.PeriodicidadPago : string.Empty;

            // A DateTime whose year is 1 is the value of default(DateTime). For that value the
            // literal text "NULL" is stored instead of a formatted date. Example: an unset
            // FechaPago gives "NULL", while a set one gives the text produced by
            // Info_Data.SQL_fechaHora.
            string FechaPago = MaestraInfo.FechaPago.ToString(Info_Data.SQL_fechaHora);
            FechaPago = MaestraInfo.FechaPago.Year == 1 ? "NULL" : FechaPago;

            // Each row variable is reused inside its loop; a fresh row comes from NewRow on every
            // pass, so rows already added are not overwritten.
            DataRow drGMR, drCH, drCD, drIT, drIR, drP, drPD, drPI, drPT, drPR;

            // The master row takes idmaestra as its own key. Every child table except the concept
            // lines links back to it by this same number, either in iidGMaestraSAT or in the
            // payment row's idPago.
            drGMR = dtGmaestrasat.NewRow();
            drGMR["iGMaestraSAT"] = idmaestra;
            drGMR["iusuarioc"] = 0;
            // The creation timestamp is stored as formatted text. DateTime.Now is read again for
            // each row, so rows from one call can carry slightly different times.
            drGMR["dtusuarioc"] = DateTime.Now.ToString(Info_Data.SQL_fechaHora);
            drGMR["iusuariom"] = gUsuario.Iniciales;
            drGMR["dtusuariom"] = 0;
            drGMR["iempresa"] = 0;
            drGMR["istatus"] = 1;
            drGMR["dtFechaTimbrado"] = MaestraInfo.FechaTimbrado.ToString(Info_Data.SQL_fechaHora);
            // Truncate receives a number that differs per column (100, 300, 500 and so on). Fields
            // without a Truncate call, such as xInformacion and sXML, are stored at full length.
            drGMR["sFolio"] = Truncate(MaestraInfo.Folio, 100);
            drGMR["sOrigen"] = Truncate(Funciones.sqlEscape(MaestraInfo.Origen), 100);
            drGMR["iIdPDF"] = MaestraInfo.IdPDF;

            // Removes every (char)0x5F character, then escapes, then truncates. Because of this
            // order, the length limit applies to the escaped text.
            drGMR["sRazonSocialEmisor"] = Truncate(Funciones.sqlEscape(MaestraInfo.RazonSocialEmisor.Replace(((char)0x5F).ToString(), "")), 500);
            drGMR["sRazonSocialReceptor"] = Truncate(Funciones.sqlEscape(MaestraInfo.RazonSocialReceptor.Replace(((char)0x5F).ToString(), "")), 500);
            drGMR["sRFCEmisor"] = Truncate(Funciones.sqlEscape(MaestraInfo.RFCEmisor), 300);
            drGMR["sRFCReceptor"] = Truncate(Funciones.sqlEscape(MaestraInfo.RFCReceptor), 300);
            drGMR["sSerie"] = Truncate(MaestraInfo.Serie, 100);
            drGMR["fSubTotal"] = MaestraInfo.Subtotal;
            drGMR["fTotal"] = MaestraInfo.Total;
            drGMR["sTipoDeComprobante"] = Funciones.sqlEscape(MaestraInfo.TipoComprobante);
            drGMR["iAgrupacionId"] = MaestraInfo.AgrupacionId;
            drGMR["iAño"] = MaestraInfo.Año;
            drGMR["iMes"] = MaestraInfo.Mes;
            // Booleans are stored as the strings "1" and "0", not as bool values.
            drGMR["bCancelado"] = MaestraInfo.Cancelado ? "1" : "0";
            drGMR["sMoneda"] = Truncate(Funciones.sqlEscape(MaestraInfo.Moneda), 500);
            drGMR["fTipoDeCambio"] = MaestraInfo.TipoDeCambio;
            drGMR["xInformacion"] = Funciones.sqlEscape(MaestraInfo.Informacion);
            drGMR["bCFDI"] = MaestraInfo.IsValid ? "1" : "0";
            drGMR["sClaveNomina"] = Truncate(Funciones.sqlEscape(Convert.ToString(MaestraInfo.ClaveNomina)), 300);
            drGMR["sTipoNomina"] = Truncate(Funciones.sqlEscape(Convert.ToString(MaestraInfo.TipoNomina)), 300);
            drGMR["sPeriodicidadPago"] = Truncate(Funciones.sqlEscape(Convert.ToString(MaestraInfo.PeriodicidadPago)), 300);
            // Receives either a formatted date or the literal "NULL" chosen above.
            drGMR["dtFechaPago"] = FechaPago;
            drGMR["dtfechaFacturacion"] = MaestraInfo.FechaFacturacion.ToString(Info_Data.SQL_fechaHora);
            drGMR["bCanceladoRegistrado"] = MaestraInfo.CanceladoContabilizado ? "1" : "0";
            drGMR["sacusecancelado"] = Funciones.sqlEscape(MaestraInfo.AcuseCancelado.Replace(((char)0x5F).ToString(), ""));
            drGMR["fIva"] = MaestraInfo.Iva;
            drGMR["sUUID"] = MaestraInfo.uuid;
            drGMR["fDescuento"] = MaestraInfo.Descuento;
            drGMR["fISHPorcentaje"] = MaestraInfo.ISHPorcentaje;
            drGMR["fISHImporte"] = MaestraInfo.ISHImporte;
            drGMR["sVersion"] = MaestraInfo.VersionCFDI;
            drGMR["sFormaDePago"] = MaestraInfo.FormaDePago;
            drGMR["sMetodoDePago"] = MaestraInfo.MetodoDePago;
            drGMR["sLugarExpedicion"] = MaestraInfo.LugarExpedicion;
            // XML is not part of the null-coalescing block above, so this .Replace call depends on
            // XML being set.
            drGMR["sXML"] = Funciones.sqlEscape(MaestraInfo.XML.Replace(((char)0x5F).ToString(), ""));
            dtGmaestrasat.Rows.Add(drGMR);

            // The receipt header row is keyed by idcomprob. It links to the master row through
            // iidGMaestraSAT, which is set to idmaestra.
            drCH = dtComprobantesH.NewRow();
            drCH["iGMaestraSAT"] = idcomprob;
            drCH["iusuarioc"] = 0;
            drCH["dtusuarioc"] = DateTime.Now.ToString(Info_Data.SQL_fechaHora);
            drCH["iusuariom"] = gUsuario.Iniciales;
            drCH["dtusuariom"] = 0;
            drCH["iempresa"] = 0;
            drCH["istatus"] = 1;
            drCH["sCantidadConLetra"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.CantidadConLetra), 500);
            drCH["sCondiciones"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.CondicionesDePago), 255);
            drCH["fDescuento"] = ComprobanteInfo.Descuento;
            drCH["sEmisorCalle"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.EmisorCalle), 500);
            drCH["sEmisorCodigoPostal"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.EmisorCodigoPostal), 300);
            drCH["sEmisorColonia"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.EmisorColonia), 500);
            drCH["sEmisorEstado"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.EmisorEstado), 500);
            drCH["sEmisorMunicipio"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.EmisorMunicipio), 500);
            drCH["sEmisorNoExterior"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.EmisorNoExterior), 500);
            drCH["sEmisorPais"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.EmisorPais), 500);
            drCH["sEmisorRazonSocial"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.EmisorRazonSocial), 500);
            drCH["sEmisorRFC"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.EmisorRFC), 500);
            // Unlike the master row, this date is assigned as the raw value and not formatted with
            // Info_Data.SQL_fechaHora.
            drCH["dtFechaTimbrado"] = ComprobanteInfo.FechaTimbrado;
            drCH["sFolio"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.Folio), 255);
            drCH["sFormaDePago"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.FormaDePago), 500);
            drCH["iidGMaestraSAT"] = idmaestra;
            drCH["fIva"] = ComprobanteInfo.Iva;
            drCH["sNoCertificadoSAT"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.NoCertificadoSAT), 500);
            drCH["sReceptorCalle"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorCalle), 500);
            drCH["sReceptorCodigoPostal"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorCodigoPostal), 500);
            drCH["sReceptorColonia"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorColonia), 500);
            drCH["sReceptorEstado"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorEstado), 500);
            drCH["sReceptorMunicipio"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorMunicipio), 500);
            drCH["sReceptorNoExterior"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorNoExterior), 500);
            drCH["sReceptorPais"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorPais), 500);
            drCH["sReceptorRazonSocial"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorRazonSocial), 500);
            drCH["sReceptorRFC"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorRFC), 500);
            drCH["sSelloDigitalCFD"] = Funciones.sqlEscape(ComprobanteInfo.SelloCFD);
            drCH["sSelloDigitalSAT"] = Funciones.sqlEscape(ComprobanteInfo.SelloSAT);
            drCH["sSerie"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.Serie), 255);
            drCH["fSubTotal"] = ComprobanteInfo.Subtotal;
            drCH["fTotal"] = ComprobanteInfo.Total;
            drCH["sUUID"] = Funciones.sqlEscape(ComprobanteInfo.UUID);
            drCH["sConfirmacion"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.Confirmacion), 255);
            drCH["sCfdiRelacionadoTipoRelacion"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoTipoRelacion), 255);
            drCH["sCfdiRelacionadoUUID"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.CfdiRelacionadoUUID), 255);
            drCH["sReceptorResidenciafiscal"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorResidenciafiscal), 255);
            drCH["sReceptorNumregidtrib"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorNumregidtrib), 255);
            drCH["sReceptorUsoCFDI"] = Truncate(Funciones.sqlEscape(ComprobanteInfo.ReceptorUsoCFDI), 255);
            dtComprobantesH.Rows.Add(drCH);

            // Concept lines are optional; a null or empty Detalle list adds no rows.
            if (ComprobanteInfo.Detalle != null && ComprobanteInfo.Detalle.Count > 0) {
                foreach (CLS_gComprobanteDetalleInfo Detalle in ComprobanteInfo.Detalle) {
                    drCD = dtComprobantesD.NewRow();
                    // Every concept row takes idcomprob as its iGMaestraSAT value, so all lines of
                    // one receipt share that number. No counter is advanced here.
                    drCD["iGMaestraSAT"] = idcomprob;
                    drCD["iusuarioc"] = 0;
                    drCD["dtusuarioc"] = DateTime.Now.ToString(Info_Data.SQL_fechaHora);
                    drCD["iusuariom"] = gUsuario.Iniciales;
                    // Concept rows set iempresa to 1, while every other table in this method gets
                    // 0. Concept rows also leave dtusuariom and istatus unset.
                    drCD["iempresa"] = 1;
                    drCD["fCantidad"] = Detalle.Cantidad;
                    drCD["sConcepto"] = Truncate(Funciones.sqlEscape(Detalle.Descripcion), 500);
                    drCD["fImporte"] = Detalle.Importe;
                    drCD["sNoIdentificacion"] = Truncate(Funciones.sqlEscape(Detalle.NoIdentificacion), 500);
                    drCD["sUnidad"] = Truncate(Funciones.sqlEscape(Detalle.Unidad), 500);
                    drCD["fValorUnitario"] = Detalle.valorUnitario;
                    drCD["sClave"] = Truncate(Funciones.sqlEscape(Detalle.Clave), 500);
                    drCD["sClaveProdServ"] = Truncate(Funciones.sqlEscape(Detalle.ClaveProdServ), 500);
                    drCD["sClaveUnidad"] = Truncate(Funciones.sqlEscape(Detalle.ClaveUnidad), 500);
                    // Each concept row carries a single transferred-tax set (the Tras_ columns)
                    // and a single withheld-tax set (the Ret_ columns) as flat columns, not as
                    // separate child rows.
                    drCD["fDescuentoC"] = Detalle.DescuentoC;
                    drCD["fTras_Base"] = Detalle.Tras_Base;
                    drCD["sTras_Impuesto"] = Truncate(Funciones.sqlEscape(Detalle.Tras_Impuesto), 500);
                    drCD["sTras_TipoFactor"] = Truncate(Funciones.sqlEscape(Detalle.Tras_TipoFactor), 500);
                    drCD["fTras_TasaoCuota"] = Detalle.Tras_TasaoCuota;
                    drCD["fTras_Importe"] = Detalle.Tras_Importe;
                    drCD["fRet_Base"] = Detalle.Ret_Base;
                    drCD["sRet_Impuesto"] = Truncate(Funciones.sqlEscape(Detalle.Ret_Impuesto), 500);
                    drCD["sRet_TipoFactor"] = Truncate(Funciones.sqlEscape(Detalle.Ret_TipoFactor), 500);
                    drCD["fRet_TasaoCuota"] = Detalle.Ret_TasaoCuota;
                    drCD["fRet_Importe"] = Detalle.Ret_Importe;
                    dtComprobantesD.Rows.Add(drCD);
                }
            }

            // Adds one row per transferred tax, keyed by idimptras and linked to the master row
            // through idmaestra.
            foreach (CLS_ImpuestosTrasladosInfo Traslados in ImpuestosTrasladados) {
                drIT = dtImpuestosTras.NewRow();
                drIT["iGMaestraSAT"] = idimptras;
                drIT["iusuarioc"] = 0;
                drIT["dtusuarioc"] = DateTime.Now.ToString(Info_Data.SQL_fechaHora);
                drIT["iusuariom"] = gUsuario.Iniciales;
                drIT["dtusuariom"] = 0;
                drIT["iempresa"] = 0;
                drIT["istatus"] = 1;
                drIT["iidGMaestraSAT"] = idmaestra;
                drIT["sImpuesto"] = Truncate(Funciones.sqlEscape(Traslados.impuesto), 250);
                drIT["fTasa"] = Traslados.tasa;
                drIT["fImporte"] = Traslados.importe;
                dtImpuestosTras.Rows.Add(drIT);
                // The counter is advanced after each add, so the keys run in a row. Example:
                // idimptras = 10 with two taxes gives keys 10 and 11, and the caller sees 12.
                idimptras++;
            }

            // Withheld taxes follow the same key-and-link pattern with idimpret, but they store no
            // rate column.
            foreach (CLS_ImpuestosRetencionesInfo Retenciones in ImpuestosRetenidos) {
                drIR = dtImpuestosRet.NewRow();
                drIR["iGMaestraSAT"] = idimpret;
                drIR["iusuarioc"] = 0;
                drIR["dtusuarioc"] = DateTime.Now.ToString(Info_Data.SQL_fechaHora);
                drIR["iusuariom"] = gUsuario.Iniciales;
                drIR["dtusuariom"] = 0;
                drIR["iempresa"] = 0;
                drIR["istatus"] = 1;
                drIR["iidGMaestraSAT"] = idmaestra;
                drIR["sImpuesto"] = Truncate(Funciones.sqlEscape(Retenciones.impuesto), 250);
                drIR["fImporte"] = Retenciones.importe;
                dtImpuestosRet.Rows.Add(drIR);
                idimpret++;
            }

            // Payment complements are processed only when Pagos holds at least one entry. Each
            // payment's children are written before the next payment starts.
            if (Pagos != null && Pagos.Count > 0) {
                foreach (CLS_PagoSATInfo Pago in Pagos) {
                    drP = dtPagos.NewRow();
                    // The payment row takes the current idpago as its key.
                    drP["iGMaestraSAT"] = idpago;
                    drP["iusuarioc"] = 0;
                    drP["dtusuarioc"] = DateTime.Now.ToString(Info_Data.SQL_fechaHora);
                    drP["iusuariom"] = gUsuario.Iniciales;
                    drP["dtusuariom"] = 0;
                    drP["iempresa"] = 0;
                    drP["istatus"] = 1;
                    drP["sCadPago"] = Funciones.sqlEscape(Pago.CadPago);
                    drP["sCertPago"] = Truncate(Funciones.sqlEscape(Pago.CertPago), 500);
                    drP["sCtaBeneficiario"] = Truncate(Funciones.sqlEscape(Pago.CtaBeneficiario), 50);
                    drP["sCtaOrdenante"] = Truncate(Funciones.sqlEscape(Pago.CtaOrdenante), 50);
                    // The payment date is stored as escaped text from the entity, not formatted
                    // through Info_Data.SQL_fechaHora like the master dates.
                    drP["dtFechaPago"] = Funciones.sqlEscape(Pago.FechaPago);
                    drP["sFormaDePagoP"] = Truncate(Funciones.sqlEscape(Pago.FormaDePagoP), 50);
                    drP["sMonedaP"] = Truncate(Funciones.sqlEscape(Pago.MonedaP), 50);
                    // Monto passes through the same text escaping and Truncate as the string
                    // fields.
                    drP["fMonto"] = Truncate(Funciones.sqlEscape(Pago.Monto), 50);
                    drP["sNomBancoOrdExt"] = Truncate(Funciones.sqlEscape(Pago.NomBancoOrdExt), 300);
                    drP["sNumOperacion"] = Truncate(Funciones.sqlEscape(Pago.NumOperacion), 100);
                    // In payment rows, idPago holds idmaestra, the master key. In the child tables
                    // below, idPago holds the key of the payment or payment-tax parent instead.
                    drP["idPago"] = idmaestra;
                    drP["sRFC"] = Truncate(Funciones.sqlEscape(Pago.RFC), 50);
                    drP["sRfcEmisorCtaBen"] = Truncate(Funciones.sqlEscape(Pago.RfcEmisorCtaBen), 50);
                    drP["sRfcEmisorCtaOrd"] = Truncate(Funciones.sqlEscape(Pago.RfcEmisorCtaOrd), 50);
                    drP["sSelloPago"] = Truncate(Funciones.sqlEscape(Pago.SelloPago), 500);
                    drP["sTipoCadPago"] = Truncate(Funciones.sqlEscape(Pago.TipoCadPago), 50);
                    drP["sTipoCambioP"] = Truncate(Funciones.sqlEscape(Pago.TipoCambioP), 50);
                    dtPagos.Rows.Add(drP);
                    // idpago is advanced right after the payment row is added, so the children
                    // below reach this payment's key as idpago - 1. Example: idpago = 5 gives a
                    // payment keyed 5, idpago becomes 6, and its documents get idPago = 5.
                    idpago++;
                    // Documentos is iterated outside the try block below, so an exception here
                    // leaves the method with the payment row already added.
                    foreach (CLS_DoctoRelacionadoSATInfo Doc in Pago.Documentos) {
                        drPD = dtPagosDocs.NewRow();
                        drPD["iGMaestraSAT"] = idpagodoc;
                        drPD["iusuarioc"] = 0;
                        drPD["dtusuarioc"] = DateTime.Now.ToString(Info_Data.SQL_fechaHora);
                        drPD["iusuariom"] = gUsuario.Iniciales;
                        drPD["dtusuariom"] = 0;
                        drPD["iempresa"] = 0;
                        drPD["istatus"] = 1;
                        drPD["sFolio"] = Truncate(Funciones.sqlEscape(Doc.Folio), 50);
                        drPD["sIdDocumento"] = Truncate(Funciones.sqlEscape(Doc.IdDocumento), 50);
                        drPD["sImpPagado"] = Truncate(Funciones.sqlEscape(Doc.ImpPagado), 50);
                        drPD["sImpSaldoAnt"] = Truncate(Funciones.sqlEscape(Doc.ImpSaldoAnt), 50);
                        drPD["sImpSaldoInsoluto"] = Truncate(Funciones.sqlEscape(Doc.ImpSaldoInsoluto), 50);
                        drPD["sMetodoDePagoDR"] = Truncate(Funciones.sqlEscape(Doc.MetodoDePagoDR), 50);
                        drPD["sMonedaDR"] = Truncate(Funciones.sqlEscape(Doc.MonedaDR), 50);
                        drPD["sNumParcialidad"] = Truncate(Funciones.sqlEscape(Doc.NumParcialidad), 50);
                        // idpago - 1 is the key of the payment row added just above.
                        drPD["idPago"] = idpago - 1;
                        drPD["sSerie"] = Truncate(Funciones.sqlEscape(Doc.Serie), 50);
                        drPD["sTipoCambioDR"] = Truncate(Funciones.sqlEscape(Doc.TipoCambioDR), 50);
                        dtPagosDocs.Rows.Add(drPD);
                        idpagodoc++;
                    }

                    // Any exception raised while walking this payment's Impuestos, Retenciones or
                    // Traslados is caught and ignored. Rows added before the exception stay in the
                    // tables and the counters keep their advanced values. Processing then moves on
                    // to the next payment.
                    try {
                        foreach (CLS_ImpuestosSATInfo Imp in Pago.Impuestos) {
                            drPI = dtPagosImpuestos.NewRow();
                            // Each payment-tax group gets its own key from idpagoimp and points to
                            // its payment through idpago - 1.
                            drPI["iGMaestraSAT"] = idpagoimp;
                            drPI["iusuarioc"] = 0;
                            drPI["dtusuarioc"] = DateTime.Now.ToString(Info_Data.SQL_fechaHora);
                            drPI["iusuariom"] = gUsuario.Iniciales;
                            drPI["dtusuariom"] = 0;
                            drPI["iempresa"] = 0;
                            drPI["istatus"] = 1;
                            drPI["idPago"] = idpago - 1;
                            // The totals are stored as escaped text, not numbers, here and in the
                            // withheld and transferred rows below.
                            drPI["sTotalImpuestosRetenidos"] = Funciones.sqlEscape(Imp.TotalImpuestosRetenidos);
                            drPI["sTotalImpuestosTrasladados"] = Funciones.sqlEscape(Imp.TotalImpuestosTrasladados);
                            dtPagosImpuestos.Rows.Add(drPI);
                            // The advance happens before the retention and transfer loops, so
                            // those rows use idpagoimp - 1 to reach this tax group. Example:
                            // idpagoimp = 3 gives a group keyed 3, the counter becomes 4, and its
                            // children get idPago = 3.
                            idpagoimp++;

                            foreach (CLS_RetencionSATInfo Ret in Imp.Retenciones) {
                                drPR = dtPagosRetenciones.NewRow();
                                // Withheld-tax rows under a payment are keyed by idpagoimpret, and
                                // idPago holds the parent tax group's key, not the payment's key.
                                drPR["iGMaestraSAT"] = idpagoimpret;
                                drPR["iusuarioc"] = 0;
                                drPR["dtusuarioc"] = DateTime.Now.ToString(Info_Data.SQL_fechaHora);
                                drPR["iusuariom"] = gUsuario.Iniciales;
                                drPR["dtusuariom"] = 0;
                                drPR["iempresa"] = 0;
                                drPR["istatus"] = 1;
                                drPR["idPago"] = idpagoimp - 1;
                                drPR["sImporte"] = Funciones.sqlEscape(Ret.Importe);
                                drPR["sImpuesto"] = Funciones.sqlEscape(Ret.Impuesto);
                                dtPagosRetenciones.Rows.Add(drPR);
                                // idpagoimpret advances once per row, across all tax groups and
                                // payments in this call.
                                idpagoimpret++;
                            }

                            // Transferred-tax rows under a payment follow the same pattern with
                            // idpagoimptras. They also store the rate or quota and the factor
                            // type.
                            foreach (CLS_TrasladoSATInfo Tras in Imp.Traslados) {
                                drPT = dtPagosTraslados.NewRow();
                                drPT["iGMaestraSAT"] = idpagoimptras;
                                drPT["iusuarioc"] = 0;
                                drPT["dtusuarioc"] = DateTime.Now.ToString(Info_Data.SQL_fechaHora);
                                drPT["iusuariom"] = gUsuario.Iniciales;
                                drPT["dtusuariom"] = 0;
                                drPT["iempresa"] = 0;
                                drPT["istatus"] = 1;
                                // idpagoimp - 1 still names the current tax group, because
                                // idpagoimp changes only when the next group starts.
                                drPT["idPago"] = idpagoimp - 1;
                                drPT["sImporte"] = Funciones.sqlEscape(Tras.Importe);
                                drPT["sImpuesto"] = Funciones.sqlEscape(Tras.Impuesto);
                                drPT["sTasaOCuota"] = Funciones.sqlEscape(Tras.TasaOCuota);
                                drPT["sTipoFactor"] = Funciones.sqlEscape(Tras.TipoFactor);
                                dtPagosTraslados.Rows.Add(drPT);
                                idpagoimptras++;
                            }
                        }
                    } catch (Exception) {

                    }
                }
            }

            // Returns String.Empty whenever the method completes; the work is carried in the
            // modified tables and counters.
            return String.Empty;
		}
	}
}
