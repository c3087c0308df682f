/*
 * Turns a parsed comprobante into rows of the class's shared DataSets. For each comprobante there
 * is one header row, one row per concept, per-concept tax rows linked to their concept by a GUID,
 * comprobante-level transfer and withholding rows, third-party rows, and relation rows with one
 * child row per related UUID. InsertComprobante33 returns the header number, and the other Insert
 * methods take it as noReg to tie their rows back to that header. Row numbers come from the target
 * table's Rows.Count + 1, so they stay consecutive only while rows are appended and never removed.
 * The "Comprobante 3.2" region instead fills auxiliary tables in aditionalsDataSet, and each
 * method there acts only when its origen argument matches a specific constant.
 */
using System;
using System.Data;
using LORVAVEX.PROCNASA;
using System.Linq;
using CFDlibSerializer.Entities.Cfd40;
using CFDLib.Entities.Complementos.Nomina12;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        /// <summary>
        /// Builds and appends the header row and returns its number (Rows.Count + 1), e.g. 5 if the
        /// header table already held 4 rows. The number is read before the row is added, so it
        /// equals the new row's 1-based position. Besides the comprobante it needs dsQR to hold at
        /// least one row in the QR table, because certificate number, PAC RFC, SAT seal and
        /// certification date come from row 0. It also needs the concepts table to hold at least
        /// noProceso rows, and that row's value must parse as a double.
        /// </summary>
        private Int32 InsertComprobante33(Comprobante e, DataSet dsQR, Int32 noProceso)
        {
            try
            {
                DataRow band;

                // Computed from the current count before the add, so the caller can later use
                // noReg - 1 as this row's index.
                Int32 noReg = dataSet.Tables[Const.NombreTablaComprobante].Rows.Count + 1;

                band = dataSet.Tables[Const.NombreTablaComprobante].NewRow();
                band[Const.CampoNoSolicitud] = DBNull.Value;
                band[Const.CampoNoReg] = noReg;
                // Uses local time, taken separately for each row, so rows written in one import
                // can carry slightly different timestamps.
                band[Const.CampoFechaAlta] = DateTime.Now;
                band[Const.CampoEstatus] = DBNull.Value;
                // Reads the login of the current user from global state, as every row writer in
                // this file does.
                band[Const.CampoUsuario] = GLOBAL.gUsuario.Login;
                band[Const.CampoOrigen] = DBNull.Value;
                band[Const.CampoCarpeta] = DBNull.Value;
                band[Const.CampoValido] = 0;
                band[Const.CampoUUID] = 0;
                band[Const.CampoTodoOk] = 1;
                band[Const.CampoCondiciones] = e.CondicionesDePago;
                band[Const.CampoDescuento] = e.Descuento;
                band[Const.CampoLocalidad] = DBNull.Value;
                band[Const.CampoMunicipio] = DBNull.Value;
                band[Const.CampoCalle] = DBNull.Value;
                band[Const.CampoCodigoPostal] = DBNull.Value;
                band[Const.CampoColonia] = DBNull.Value;
                band[Const.CampoLugarExpedicion] = DBNull.Value;
                band[Const.CampoDomicilioEmisor] = DBNull.Value;
                band[Const.CampoNombreEmisor] = e.Emisor.Nombre;
                band[Const.CampoRfcEmisor] = e.Emisor.Rfc;
                band[Const.CampoFormaPago] = e.FormaPago;
                band[Const.CampoNoCertificado] = e.NoCertificado;
                band[Const.CampoNoExterior] = DBNull.Value;
                band[Const.CampoNoInterior] = DBNull.Value;
                band[Const.CampoEstado] = DBNull.Value;
                band[Const.CampoPais] = DBNull.Value;
                band[Const.CampoNumReferencia] = DBNull.Value;
                band[Const.CampoMoneda] = DBNull.Value;
                band[Const.CampoDomicilioReceptor] = DBNull.Value;
                band[Const.CampoNombreReceptor] = e.Receptor.Nombre;
                band[Const.CampoRFCReceptor] = e.Receptor.Rfc;
                band[Const.CampoFolio] = e.Folio;
                band[Const.CampoSerie] = e.Serie;
                band[Const.CampoConfirmacion] = e.Confirmacion;
                // Only the first relation group goes into the header: its TipoRelacion and its
                // UUIDs joined with Const.Separator. All groups, including the first, are written
                // in detail by InsertRelatedCfdiRows.
                if (e.CfdiRelacionados.Count > 0)
                {
                    band[Const.CampoTipoRelacion] = (e.CfdiRelacionados.Count > 0 ? e.CfdiRelacionados.ElementAt(0).TipoRelacion.ToString() : string.Empty);
                    band[Const.CampoCfdisRelacionadosUUID] += string.Join(Const.Separator, e.CfdiRelacionados.ElementAt(0).CfdiRelacionado.Select(x => x.UUID).ToArray());
                }
                band[Const.CampoFolioFiscalFactor] = e.Receptor.ResidenciaFiscal;
                band[Const.CampoNumRegIdTrib] = e.Receptor.NumRegIdTrib;
                band[Const.CampoUsoCFDI] = e.Receptor.UsoCFDI;
                // Takes row 0 of the QR table without checking it exists, so an empty QR table
                // throws here and surfaces as the wrapped Exception.
                band[Const.CampoNoCertificadoSAT] = dsQR.Tables[Const.NombreTablaQR].Rows[0][Const.CampoNoCertificadoSAT].ToString();
                band[Const.CampoRfcPac] = dsQR.Tables[Const.NombreTablaQR].Rows[0][Const.CampoRfcPac].ToString();
                // The process number is stored on the header and also used on the next line as a
                // 1-based index into the concepts table: noProceso 3 reads row index 2.
                band[Const.CampoRelacionConceptos] = noProceso;
                band[Const.CampoCfdiSFuenteDolar] = Convert.ToDouble(dataSet.Tables[Const.NombreTablaConceptos].Rows[noProceso - 1][Const.CampoCfdiSFuenteDolar].ToString());
                band[Const.CampoSubTotal] = e.SubTotal;
                band[Const.CampoTotal] = e.Total;
                band[Const.CampoSelloSAT] = dsQR.Tables[Const.NombreTablaQR].Rows[0][Const.CampoSelloSAT].ToString();
                band[Const.CampoFechaCertificacionSAT] = dsQR.Tables[Const.NombreTablaQR].Rows[0][Const.CampoFechaCertificacion].ToString();
                // The three global-information columns are set only when that node is present;
                // otherwise they keep the column defaults of the new row.
                if (e.InformacionGlobal != null)
                {
                    band[Const.CampoPeriodicidadGlobal] = e.InformacionGlobal?.Periodicidad;
                    band[Const.CampoMesesGlobal] = e.InformacionGlobal?.Meses;
                    band[Const.CampoAnioGlobal] = e.InformacionGlobal?.Año;
                }
                // A null or empty value is stored as an empty string rather than left null.
                band[Const.CampoFactorAdquisitivo] = (!string.IsNullOrEmpty(e.Emisor.FacAtrAdquirente) ? e.Emisor.FacAtrAdquirente : string.Empty);
                band[Const.CampoExportacion] = e.Exportacion;
                band[Const.CampoDomicilioFiscalReceptor] = e.Receptor.DomicilioFiscalReceptor;
                // The enum's text has Const.StringTipoNegativo removed before storing. The same
                // treatment is applied to TipoRelacion in InsertRelatedCfdiRows.
                band[Const.CampoRegimenFiscalReceptor] = e.Receptor.RegimenFiscalReceptor.ToString().Replace(Const.StringTipoNegativo, string.Empty);

                band.Table.Rows.Add(band);
                return noReg;
            }
            catch (Exception ex)
            {
                // Rethrows as a plain Exception with only the message, so callers lose the
                // original exception type and stack trace. The same pattern closes every method in
                // this file.
                throw new Exception(ex.Message);
            }
        }


        /// <summary>
        /// Appends one row per concept, all linked to the header by noReg. Each concept gets a
        /// fresh GUID in CampoIdentificador, and InsertConceptTaxRows stamps that GUID on the
        /// concept's tax rows so the two tables can be joined. The concept row itself holds only
        /// the first transfer and first withholding, plus per-concept IVA and IEPS totals summed
        /// over all transfers.
        /// </summary>
        private void InsertConceptRows(Comprobante e, Int32 noReg)
        {
            try
            {
                DataRow band;
                ComprobanteConceptoImpuestosTraslado bandImpuestoTraslado;
                ComprobanteConceptoImpuestosRetencion bandImpuestoRetenido;

                foreach (ComprobanteConcepto dr in e.Conceptos)
                {
                    // A new GUID per concept is the only link between this row and its rows in the
                    // concept-tax relation table, because those rows store NoConcepto as 0.
                    Guid identificador = Guid.NewGuid();
                    // Numbered from the table's current count, so each concept in the loop gets
                    // the next number, e.g. 7, 8, 9 after six existing rows.
                    Int32 noRegConceptos = dataSet.Tables[Const.NombreTablaConceptos].Rows.Count + 1;

                    band = dataSet.Tables[Const.NombreTablaConceptos].NewRow();
                    band[Const.CampoNoRegConceptos] = noRegConceptos;
                    band[Const.CampoNoSolicitud] = DBNull.Value;
                    band[Const.CampoNoReg] = noReg;
                    band[Const.CampoFechaAlta] = DateTime.Now;
                    band[Const.CampoCarpeta] = DBNull.Value;
                    band[Const.CampoOrigen] = DBNull.Value;
                    band[Const.CampoUsuario] = GLOBAL.gUsuario.Login;
                    band[Const.CampoValido] = 1;
                    band[Const.CampoDescripcion] = dr.Descripcion;
                    band[Const.CampoNoIdentificacion] = dr.NoIdentificacion;
                    band[Const.CampoUnidad] = dr.Unidad;
                    band[Const.CampoNumeroOperacionAduanal] = DBNull.Value;
                    band[Const.CampoClaveProdServ] = dr.ClaveProdServ;
                    band[Const.CampoClaveUnidad] = dr.ClaveUnidad;
                    band[Const.CampoCantidad] = dr.Cantidad;
                    band[Const.CampoImporte] = dr.Importe;
                    band[Const.CampoValorUnitario] = dr.ValorUnitario;
                    band[Const.CampoDescuento] = dr.Descuento;
                    band[Const.CampoIdentificador] = identificador.ToString();

                    // Reused accumulator: first for the IVA total, then reset at the reset line
                    // below for the IEPS total.
                    Double importe = 0;
                    if (dr.Impuestos != null)
                    {
                        if (dr.Impuestos.Traslados != null && dr.Impuestos.Traslados.Count > 0)
                        {
                            // Only the first transfer fills the flat tax columns; any further
                            // transfers appear only in the relation table and in the IVA/IEPS sums
                            // below.
                            bandImpuestoTraslado = dr.Impuestos.Traslados.ElementAt(0);
                            band[Const.CampoImpuesto] = bandImpuestoTraslado.Impuesto;
                            band[Const.CampoTipoFactor] = bandImpuestoTraslado.TipoFactor;
                            band[Const.CampoBase] = bandImpuestoTraslado.Base;
                            band[Const.CampoTasaOCuota] = bandImpuestoTraslado.TasaOCuota;
                            band[Const.CampoImporteImpuesto] = bandImpuestoTraslado.Importe;
                        }

                        // As with transfers, only the first withholding fills the flat withholding
                        // columns.
                        if (dr.Impuestos.Retenciones != null && dr.Impuestos.Retenciones.Count > 0)
                        {
                            bandImpuestoRetenido = dr.Impuestos.Retenciones.ElementAt(0);
                            band[Const.CampoImpuestoRetenido] = bandImpuestoRetenido.Impuesto;
                            band[Const.CampoTipoFactorImpuestoRetenido] = bandImpuestoRetenido.TipoFactor;
                            band[Const.CampoBaseImpuestoRetenido] = bandImpuestoRetenido.Base;
                            band[Const.CampoTasaOCuotaImpuestoRetenido] = bandImpuestoRetenido.TasaOCuota;
                            band[Const.CampoImporteImpuestoRetenido] = bandImpuestoRetenido.Importe;
                        }

                        // Sums every transfer whose tax code text equals Const.StringIVA; two IVA
                        // transfers of 16.00 and 4.00 give 20.0. The Traslados null check guards
                        // the foreach, which would throw on a null collection.
                        if (dr.Impuestos.Traslados != null)
                        foreach (ComprobanteConceptoImpuestosTraslado rowTraslado in dr.Impuestos.Traslados)
                        {
                            if (rowTraslado.Impuesto.ToString() == Const.StringIVA)
                            {
                                importe += Convert.ToDouble(rowTraslado.Importe);
                            }
                        }
                    }

                    // A sum of zero is stored as DBNull, so a concept without IVA and one whose
                    // IVA amounts add to exactly 0 look the same in the table.
                    if (importe == 0)
                    {
                        band[Const.CampoImporteIVA] = DBNull.Value;
                    }
                    else
                    {
                        band[Const.CampoImporteIVA] = importe;
                    }

                    // Resets the accumulator so the IEPS total does not include the IVA amounts
                    // just added.
                    importe = 0;
                    // Same summation as for IVA, now matching Const.StringIEPS, with the null
                    // checks repeated because this block is outside the earlier Impuestos guard.
                    if (dr.Impuestos != null && dr.Impuestos.Traslados != null)
                    {
                        foreach (ComprobanteConceptoImpuestosTraslado rowTraslado in dr.Impuestos.Traslados)
                        {
                            if (rowTraslado.Impuesto.ToString() == Const.StringIEPS)
                            {
                                importe += Convert.ToDouble(rowTraslado.Importe);
                            }
                        }
                    }

                    // As with IVA, a zero IEPS total is stored as DBNull.
                    if (importe == 0)
                    {
                        band[Const.CampoImporteIEPS] = DBNull.Value;
                    }
                    else
                    {
                        band[Const.CampoImporteIEPS] = importe;
                    }
                    band[Const.CampoObjetoImpuesto] = dr.ObjetoImp;

                    // The concept row is added before its tax rows are written; the two are linked
                    // only through the GUID, not through row order.
                    band.Table.Rows.Add(band);
                    // Needed because InsertConceptTaxRows dereferences Impuestos without its own
                    // null check.
                    if (dr.Impuestos != null)
                    {
                        InsertConceptTaxRows(dr, identificador.ToString());
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Appends one transfer-tax row per comprobante-level transfer, each linked to the header
        /// by CampoNoRegImpuestos = noReg. Both NoRegistro and NoReg get the same running number
        /// from the transfer table's count. Nothing is written when Impuestos is null. When
        /// Impuestos is present, Traslados must be non-null, because the foreach would otherwise
        /// throw.
        /// </summary>
        private void InsertComprobanteTrasladoRows(Comprobante e, Int32 noReg)
        {
            try
            {
                Int32 noRegComp = dataSet.Tables[Const.NombreTablaComprobante].Rows.Count;

                if (e.Impuestos != null)
                {
                    foreach (ComprobanteImpuestosTraslado rowTraslado in e.Impuestos.Traslados)
                    {
                        // Recounted on each pass, so consecutive transfers get consecutive
                        // numbers, e.g. 1 and 2 in an empty table.
                        Int32 noReg4Tables = dataSet.Tables[Const.NombreTablaImpuestoTrasladado].Rows.Count;
                        DataRow band = dataSet.Tables[Const.NombreTablaImpuestoTrasladado].NewRow();
                        band[Const.CampoNoRegistro] = noReg4Tables + 1;
                        band[Const.CampoNoSolicitud] = DBNull.Value;
                        band[Const.CampoNoReg] = noReg4Tables + 1;
                        band[Const.CampoFechaAlta] = DateTime.Now;
                        band[Const.CampoEstatus] = DBNull.Value;
                        band[Const.CampoCarpeta] = DBNull.Value;
                        band[Const.CampoOrigen] = DBNull.Value;
                        band[Const.CampoUsuario] = GLOBAL.gUsuario.Login;
                        band[Const.CampoValido] = 0;
                        band[Const.CampoConsecutivo] = 0;
                        band[Const.CampoTodoOk] = 1;
                        band[Const.CampoImpuesto] = rowTraslado.Impuesto;
                        band[Const.CampoTipoFactor] = rowTraslado.TipoFactor;
                        band[Const.CampoNoRegImpuestos] = noReg;
                        band[Const.CampoTasaOCuota] = rowTraslado.TasaOCuota;
                        band[Const.CampoImporte] = rowTraslado.Importe;
                        band[Const.CampoBase] = rowTraslado.Base;
                        band.Table.Rows.Add(band);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Same pattern as the transfer method but for withholdings, writing to the withholding
        /// table. Only the tax code and amount are stored per row; no factor type, base or rate is
        /// set. As with transfers, Retenciones must be non-null when Impuestos is present.
        /// </summary>
        private void InsertComprobanteRetencionRows(Comprobante e, Int32 noReg)
        {
            try
            {
                Int32 noRegRetencion = dataSet.Tables[Const.NombreTablaComprobante].Rows.Count;

                if (e.Impuestos != null)
                {
                    foreach (ComprobanteImpuestosRetencion rowRetencion in e.Impuestos.Retenciones)
                    {
                        // Recounted per row, so each withholding gets the next 1-based number in
                        // its table.
                        Int32 noReg4Tables = dataSet.Tables[Const.NombreTablaImpuestoRetenido].Rows.Count;
                        DataRow band = dataSet.Tables[Const.NombreTablaImpuestoRetenido].NewRow();
                        band[Const.CampoNoRegistro] = noReg4Tables + 1;
                        band[Const.CampoNoSolicitud] = DBNull.Value;
                        band[Const.CampoNoReg] = noReg4Tables + 1;
                        band[Const.CampoFechaAlta] = DateTime.Now;
                        band[Const.CampoEstatus] = DBNull.Value;
                        band[Const.CampoCarpeta] = DBNull.Value;
                        band[Const.CampoOrigen] = DBNull.Value;
                        band[Const.CampoUsuario] = GLOBAL.gUsuario.Login;
                        band[Const.CampoValido] = 0;
                        band[Const.CampoConsecutivo] = 0;
                        band[Const.CampoTodoOk] = 1;
                        band[Const.CampoImpuesto] = rowRetencion.Impuesto;
                        band[Const.CampoNoRegImpuestos] = noReg;
                        band[Const.CampoImporte] = rowRetencion.Importe;
                        band.Table.Rows.Add(band);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Writes every transfer and every withholding of one concept into a single relation table.
        /// Each row is distinguished by CampoTipoTabla (Const.StringImpuestoTrasladado or
        /// Const.StringImpuestoRetenido) and tied to its concept through the guid argument. The
        /// caller must ensure e.Impuestos is not null, since both branches read its collections
        /// directly. A concept with two transfers and one withholding adds three rows, numbered
        /// from the table's count at each step.
        /// </summary>
        private void InsertConceptTaxRows(ComprobanteConcepto e, string guid)
        {
            try
            {
                DataRow band, band2;
                Int32 RegistroImpuesto;
                if (e.Impuestos.Traslados != null && e.Impuestos.Traslados.Count > 0)
                {
                    foreach (ComprobanteConceptoImpuestosTraslado rowTraslado in e.Impuestos.Traslados)
                    {
                        // Recounted per tax line, so rows from both loops share one increasing
                        // sequence.
                        RegistroImpuesto = dataSet.Tables[Const.NombreTablaRelacionConceptoImpuesto].Rows.Count;
                        band = dataSet.Tables[Const.NombreTablaRelacionConceptoImpuesto].NewRow();
                        band[Const.CampoNoRegistro] = RegistroImpuesto + 1;
                        band[Const.CampoNoSolicitud] = DBNull.Value;
                        band[Const.CampoNoReg] = RegistroImpuesto + 1;
                        band[Const.CampoFechaAlta] = DateTime.Now;
                        band[Const.CampoEstatus] = DBNull.Value;
                        band[Const.CampoCarpeta] = DBNull.Value;
                        band[Const.CampoOrigen] = DBNull.Value;
                        band[Const.CampoUsuario] = GLOBAL.gUsuario.Login;
                        band[Const.CampoValido] = 0;
                        band[Const.CampoConsecutivo] = 0;
                        band[Const.CampoTodoOk] = 1;
                        // NoConcepto is always 0 here; the concept link is carried by the GUID
                        // written to CampoIdentificador.
                        band[Const.CampoNoConcepto] = 0;
                        band[Const.CampoImpuesto] = rowTraslado.Impuesto;
                        band[Const.CampoTipoTabla] = Const.StringImpuestoTrasladado;
                        band[Const.CampoTipoFactor] = rowTraslado.TipoFactor;
                        band[Const.CampoBase] = rowTraslado.Base;
                        band[Const.CampoImporte] = rowTraslado.Importe;
                        band[Const.CampoTasaOCuota] = rowTraslado.TasaOCuota;
                        band[Const.CampoIdentificador] = guid;
                        band.Table.Rows.Add(band);
                    }
                }
                if (e.Impuestos.Retenciones != null && e.Impuestos.Retenciones.Count > 0)
                {
                    // Withholdings use the same table and columns as transfers; only the
                    // CampoTipoTabla value differs.
                    foreach (ComprobanteConceptoImpuestosRetencion rowTraslado in e.Impuestos.Retenciones)
                    {
                        RegistroImpuesto = dataSet.Tables[Const.NombreTablaRelacionConceptoImpuesto].Rows.Count;
                        band2 = dataSet.Tables[Const.NombreTablaRelacionConceptoImpuesto].NewRow();
                        band2[Const.CampoNoRegistro] = RegistroImpuesto + 1;
                        band2[Const.CampoNoSolicitud] = DBNull.Value;
                        band2[Const.CampoNoReg] = RegistroImpuesto + 1;
                        band2[Const.CampoFechaAlta] = DateTime.Now;
                        band2[Const.CampoEstatus] = DBNull.Value;
                        band2[Const.CampoCarpeta] = DBNull.Value;
                        band2[Const.CampoOrigen] = DBNull.Value;
                        band2[Const.CampoUsuario] = GLOBAL.gUsuario.Login;
                        band2[Const.CampoValido] = 0;
                        band2[Const.CampoConsecutivo] = 0;
                        band2[Const.CampoTodoOk] = 1;
                        band2[Const.CampoNoConcepto] = 0;
                        band2[Const.CampoImpuesto] = rowTraslado.Impuesto;
                        band2[Const.CampoTipoTabla] = Const.StringImpuestoRetenido;
                        band2[Const.CampoTipoFactor] = rowTraslado.TipoFactor;
                        band2[Const.CampoBase] = rowTraslado.Base;
                        band2[Const.CampoImporte] = rowTraslado.Importe;
                        band2[Const.CampoTasaOCuota] = rowTraslado.TasaOCuota;
                        band2[Const.CampoIdentificador] = guid;
                        band2.Table.Rows.Add(band2);
                    }
                }

            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Walks the concepts and appends a third-party row for each one that carries
        /// ACuentaTerceros data; concepts without it are skipped. Every row stores the header
        /// number noReg in CampoNoRegistroConceptos, so the rows link to the comprobante but not to
        /// a specific concept.
        /// </summary>
        private void InsertCfdiRelacionados(Comprobante e, Int32 noReg)
        {
            try
            {
                foreach (ComprobanteConcepto rowACuentaTer in e.Conceptos)
                {
                    if (rowACuentaTer.ACuentaTerceros != null)
                    {
                        // Recounted per row, so rows from several concepts get consecutive numbers
                        // in this table.
                        Int32 noReg4Tables = dataSet.Tables[Const.NombreTablaACuentaTerceros].Rows.Count;
                        DataRow band = dataSet.Tables[Const.NombreTablaACuentaTerceros].NewRow();
                        band[Const.CampoNoRegistro] = noReg4Tables + 1;
                        band[Const.CampoNoSolicitud] = DBNull.Value;
                        band[Const.CampoNoReg] = noReg4Tables + 1;
                        band[Const.CampoFechaAlta] = DateTime.Now;
                        band[Const.CampoEstatus] = DBNull.Value;
                        band[Const.CampoCarpeta] = DBNull.Value;
                        band[Const.CampoOrigen] = DBNull.Value;
                        band[Const.CampoUsuario] = GLOBAL.gUsuario.Login;
                        band[Const.CampoValido] = 0;
                        band[Const.CampoConsecutivo] = 0;
                        band[Const.CampoTodoOk] = 1;
                        band[Const.CampoNoRegistroConceptos] = noReg;
                        band[Const.CampoNombreTerceros] = rowACuentaTer.ACuentaTerceros.NombreACuentaTerceros;
                        band[Const.CampoRfcTerceros] = rowACuentaTer.ACuentaTerceros.RfcACuentaTerceros;
                        band[Const.CampoRegimenFiscalTerceros] = rowACuentaTer.ACuentaTerceros.RegimenFiscalACuentaTerceros;
                        band[Const.CampoFiscalTerceros] = rowACuentaTer.ACuentaTerceros.DomicilioFiscalACuentaTerceros;
                        band.Table.Rows.Add(band);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// For each relation group with a non-null TipoRelacion, appends one parent row to the
        /// relation table and then one child row per non-null related UUID in the related-CFDI
        /// table. Parent and children both carry noReg and a value read from the header row. It
        /// must run after InsertComprobante33, because it reads the header at index noReg - 1,
        /// which matches only while header rows are numbered by position.
        /// </summary>
        private void InsertRelatedCfdiRows(Comprobante e, Int32 noReg)
        {
            try
            {
                DataRow band, band2;
                Int32 RegistroImpuesto;
                Int32 RegistroRelacionado;
                // Reads this header's stored value by index noReg - 1 from a table named by
                // literal string, and copies it to every parent and child row written below.
                string noRegComprobante = dataSet.Tables["Bas_CFDEncabezado"].Rows[noReg - 1]["RfcProveedorCertificacion"].ToString();
                foreach (ComprobanteCfdiRelacionados rowTraslado in e.CfdiRelacionados)
                {
                    // Null groups and groups without a relation type are skipped, so they produce
                    // no parent row and none of their UUIDs are stored.
                    if (rowTraslado != null)
                    {
                        if (rowTraslado.TipoRelacion != null)
                        {
                            // Parent number is count + 1: with 2 existing rows the new parent is
                            // 3, at index 2.
                            RegistroImpuesto = dataSet.Tables[Const.NombreTablaCFDIRelacion].Rows.Count + 1;
                            band = dataSet.Tables[Const.NombreTablaCFDIRelacion].NewRow();
                            band[Const.CampoNoRegistro] = RegistroImpuesto;
                            band[Const.CampoNoSolicitud] = DBNull.Value;
                            band[Const.CampoNoReg] = RegistroImpuesto;
                            band[Const.CampoFechaAlta] = DateTime.Now;
                            band[Const.CampoEstatus] = DBNull.Value;
                            band[Const.CampoCarpeta] = DBNull.Value;
                            band[Const.CampoOrigen] = DBNull.Value;
                            band[Const.CampoUsuario] = GLOBAL.gUsuario.Login;
                            band[Const.CampoValido] = 0;
                            band[Const.CampoConsecutivo] = 0;
                            band[Const.CampoTodoOk] = 1;
                            band[Const.CampoTipoTabla] = rowTraslado.TipoRelacion.ToString().Replace(Const.StringTipoNegativo, string.Empty);
                            band[Const.CampoNoRegistroComprobante] = noRegComprobante;
                            band[Const.CampoNoRegistroConceptos] = noReg;
                            band.Table.Rows.Add(band);
                            // Children are written right after their parent is added, so the
                            // parent is the last row of its table during this loop.
                            foreach (ComprobanteCfdiRelacionadosCfdiRelacionado relacionado in rowTraslado.CfdiRelacionado)
                            {
                                if (relacionado != null)
                                {
                                    RegistroRelacionado = dataSet.Tables[Const.NombreTablaCFDIRelacionados].Rows.Count + 1;
                                    band2 = dataSet.Tables[Const.NombreTablaCFDIRelacionados].NewRow();
                                    band2[Const.CampoNoRegistro] = RegistroRelacionado;
                                    band2[Const.CampoNoSolicitud] = DBNull.Value;
                                    band2[Const.CampoNoReg] = RegistroRelacionado;
                                    band2[Const.CampoFechaAlta] = DateTime.Now;
                                    band2[Const.CampoEstatus] = DBNull.Value;
                                    band2[Const.CampoCarpeta] = DBNull.Value;
                                    band2[Const.CampoOrigen] = DBNull.Value;
                                    band2[Const.CampoUsuario] = GLOBAL.gUsuario.Login;
                                    band2[Const.CampoValido] = 0;
                                    band2[Const.CampoConsecutivo] = 0;
                                    band2[Const.CampoTodoOk] = 1;
                                    // Stores the parent's number on the child as its link, e.g. 3
                                    // for every UUID under the parent just added.
                                    band2[Const.CampoFolioFiscalFactor] = RegistroImpuesto;
                                    // Reads the relation type back from the parent at index
                                    // RegistroImpuesto - 1, which is the row added above as long
                                    // as the relation table has only ever been appended to.
                                    band2[Const.CampoTipoRelacion] = dataSet.Tables[Const.NombreTablaCFDIRelacion].Rows[RegistroImpuesto - 1][Const.CampoTipoTabla].ToString();
                                    band2[Const.CampoNoRegistroComprobante] = noRegComprobante;
                                    band2[Const.CampoNoRegistroConceptos] = noReg;
                                    band2[Const.CampoCfdisRelacionados] = relacionado.UUID;
                                    band2.Table.Rows.Add(band2);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        #region "Comprobante 3.2"

        /// <summary>
        /// Adds one issuer row to the issuance-place table of aditionalsDataSet, but only when
        /// origen equals Const.TablaEmisorLugExp; any other value does nothing. The issuer name
        /// fills both the name and the business-name columns. Address fields use null-conditional
        /// access, so a missing fiscal address gives null for every address column instead of
        /// throwing.
        /// </summary>
        private void AddEmisorRow33(CFDlibSerializer.Entities.Cfd32.Comprobante e, string origen)
        {
            try
            {
                if (origen == Const.TablaEmisorLugExp)
                {
                    DataRow band = aditionalsDataSet.Tables[Const.NombreTablaLugarExpedicion].NewRow();
                    band[Const.CampoRFC] = e.Emisor.rfc;
                    band[Const.CampoNombre] = e.Emisor.nombre;
                    band[Const.CampoRazon] = e.Emisor.nombre;
                    band[Const.CampoCalle] = e.Emisor.DomicilioFiscal?.calle;
                    band[Const.CampoCodigoPostal] = e.Emisor.DomicilioFiscal?.codigoPostal;
                    band[Const.CampoColonia] = e.Emisor.DomicilioFiscal?.colonia;
                    band[Const.CampoEstado] = e.Emisor.DomicilioFiscal?.estado;
                    band[Const.CampoLocalidad] = e.Emisor.DomicilioFiscal?.localidad;
                    band[Const.CampoMunicipio] = e.Emisor.DomicilioFiscal?.municipio;
                    band[Const.CampoNoExterior] = e.Emisor.DomicilioFiscal?.noExterior;
                    band[Const.CampoNoInterior] = e.Emisor.DomicilioFiscal?.noInterior;
                    band[Const.CampoPais] = e.Emisor.DomicilioFiscal?.pais;
                    band[Const.CampoReferencia] = e.Emisor.DomicilioFiscal?.referencia;
                    band.Table.Rows.Add(band);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Receptor counterpart of AddEmisorRow33: acts only when origen equals
        /// Const.TablaReceptorTemp and copies RFC, name (twice) and the optional address into the
        /// receptor temp table.
        /// </summary>
        private void AddReceptorRow33(CFDlibSerializer.Entities.Cfd32.Comprobante e, string origen)
        {
            try
            {
                if (origen == Const.TablaReceptorTemp)
                {
                    DataRow band = aditionalsDataSet.Tables[Const.NombreTablaReceptorTemp].NewRow();
                    band[Const.CampoRFC] = e.Receptor.rfc;
                    band[Const.CampoNombre] = e.Receptor.nombre;
                    band[Const.CampoRazon] = e.Receptor.nombre;
                    band[Const.CampoCalle] = e.Receptor.Domicilio?.calle;
                    band[Const.CampoCodigoPostal] = e.Receptor.Domicilio?.codigoPostal;
                    band[Const.CampoColonia] = e.Receptor.Domicilio?.colonia;
                    band[Const.CampoEstado] = e.Receptor.Domicilio?.estado;
                    band[Const.CampoLocalidad] = e.Receptor.Domicilio?.localidad;
                    band[Const.CampoMunicipio] = e.Receptor.Domicilio?.municipio;
                    band[Const.CampoNoExterior] = e.Receptor.Domicilio?.noExterior;
                    band[Const.CampoNoInterior] = e.Receptor.Domicilio?.noInterior;
                    band[Const.CampoPais] = e.Receptor.Domicilio?.pais;
                    band[Const.CampoReferencia] = e.Receptor.Domicilio?.referencia;
                    band.Table.Rows.Add(band);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Adds one payroll row to the payroll temp table, only when origen equals
        /// Const.TablaNominaTemp and BuildPayrollEntity returns a non-null entity. The receptor's
        /// RFC and name and the issuer's data come from the comprobante. The employee fields come
        /// from the entity's Receptor and are left unset when that part is null. TipoNomina is
        /// always written as 0.
        /// </summary>
        private void AddNominaReceptorRow33(DataSet comprobantes, CFDlibSerializer.Entities.Cfd32.Comprobante e, string origen)
        {
            try
            {
                if (origen == Const.TablaNominaTemp)
                {
                    NominaEntity RowNomina = BuildPayrollEntity(comprobantes, e);
                    if (RowNomina != null)
                    {
                        DataRow band = aditionalsDataSet.Tables[Const.NombreTablaNominaTemp].NewRow();
                        band[Const.CampoRFC] = e.Receptor.rfc;
                        band[Const.CampoNombreReceptor] = e.Receptor.nombre;
                        if (RowNomina.Receptor != null)
                        {
                            band[Const.CampoNumEmpleado] = RowNomina.Receptor.NumEmpleado;
                            band[Const.CampoCURP] = RowNomina.Receptor.Curp;
                            band[Const.CampoDepartemento] = RowNomina.Receptor.Departamento;
                            band[Const.CampoPuesto] = RowNomina.Receptor.Puesto;
                            band[Const.CampoAntiguedad] = RowNomina.Receptor.Antigüedad;
                            band[Const.CampoNumSeguridadSocial] = RowNomina.Receptor.NumSeguridadSocial;
                            band[Const.CampoRiesgoPuesto] = RowNomina.Receptor.RiesgoPuesto;
                            band[Const.CampoTipoRegimen] = RowNomina.Receptor.TipoRegimen;
                            band[Const.CampoTipoJornada] = RowNomina.Receptor.TipoJornada;
                            band[Const.CampoTipoContrato] = RowNomina.Receptor.TipoContrato;
                            band[Const.CampoSindicalizado] = RowNomina.Receptor.Sindicalizado;
                            // The start date goes through ValidDate before storing rather than
                            // being copied directly.
                            band[Const.CampoFechaInicioRelLaboral] = ValidDate(RowNomina.Receptor.FechaInicioRelLaboral);
                            band[Const.CampoPeriodicidadPago] = RowNomina.Receptor.PeriodicidadPago;
                            band[Const.CampoSalarioBaseCotApor] = RowNomina.Receptor.SalarioBaseCotApor;
                            band[Const.CampoSalarioDiarioIntegrado] = RowNomina.Receptor.SalarioDiarioIntegrado;
                            band[Const.CampoCuentaBancaria] = RowNomina.Receptor.CuentaBancaria;
                            band[Const.CampoBanco] = RowNomina.Receptor.Banco;
                            band[Const.CampoClaveEntFed] = RowNomina.Receptor.ClaveEntFed;
                        }
                        band[Const.CampoRFCEmisor] = e.Emisor.rfc;
                        band[Const.CampoNombreEmisor] = e.Emisor.nombre;
                        band[Const.CampoMetodoPago] = e.metodoDePago;
                        band[Const.CampoTipoNomina] = 0;
                        band.Table.Rows.Add(band);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Adds one row per concept to the origin-amount table, gated on Const.TablaReceptorTemp,
        /// the same origen value that AddReceptorRow33 checks. A blank or whitespace-only
        /// identification becomes Const.StringSiguiente; otherwise it is trimmed, so "  A12 " is
        /// stored as "A12".
        /// </summary>
        private void AddConceptRows33(CFDlibSerializer.Entities.Cfd32.Comprobante e, string origen)
        {
            try
            {
                if (origen == Const.TablaReceptorTemp)
                {
                    foreach (CFDlibSerializer.Entities.Cfd32.ComprobanteConcepto dr in e.Conceptos)
                    {
                        DataRow band = aditionalsDataSet.Tables[Const.NombreTablaOrigenImporte].NewRow();
                        band[Const.CampoNoIdentificacion] = (!string.IsNullOrWhiteSpace(dr.noIdentificacion) ? dr.noIdentificacion.Trim() : Const.StringSiguiente);
                        band[Const.CampoDescripcion] = dr.descripcion;
                        band[Const.CampoUnidad] = dr.unidad;
                        band[Const.CampoValorUnitario] = dr.valorUnitario;
                        band.Table.Rows.Add(band);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Adds one row per concept to the concept catalogue, gated on Const.TablaEmisorLugExp like
        /// AddEmisorRow33. It applies the same identification rule as AddConceptRows33 and also
        /// stores the issuer's RFC and name on each row, so catalogue entries can be grouped by
        /// issuer.
        /// </summary>
        private void AddConceptEmisorRows33(CFDlibSerializer.Entities.Cfd32.Comprobante e, string origen)
        {
            try
            {
                if (origen == Const.TablaEmisorLugExp)
                {
                    foreach (CFDlibSerializer.Entities.Cfd32.ComprobanteConcepto dr in e.Conceptos)
                    {
                        DataRow band = aditionalsDataSet.Tables[Const.NombreTablaCatalogoConcepto].NewRow();
                        band[Const.CampoNoIdentificacion] = (!string.IsNullOrWhiteSpace(dr.noIdentificacion) ? dr.noIdentificacion.Trim() : Const.StringSiguiente);
                        band[Const.CampoDescripcion] = dr.descripcion;
                        band[Const.CampoUnidad] = dr.unidad;
                        band[Const.CampoValorUnitario] = dr.valorUnitario;
                        band[Const.CampoRFC] = e.Emisor.rfc;
                        band[Const.CampoNombre] = e.Emisor.nombre;
                        band.Table.Rows.Add(band);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        #endregion
    }
}
