using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using LORVAVEX.PROCNASA;
using Nomina12 = CFDLib.Entities.Complementos.Nomina12;
using cfdv3_2 = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    public partial class CLS_gMaestraSAT_DAL : CLS_gMaestraDAL
    {
        #region Libro gMaestraSAT

        /// <summary>Libro de la maestra de comprobantes del SAT.</summary>
        public const string SATBookName = "gMaestraSAT";
        /// <summary>Campo del XML del comprobante en la maestra del SAT.</summary>
        public const string FieldNameXML = CLS_gMaestraSATFieldNames.DataBaseFieldName.XML;
        /// <summary>Campo del UUID en la maestra del SAT.</summary>
        public const string FieldNameUUIDSAT = CLS_gMaestraSATFieldNames.DataBaseFieldName.uuid;
        /// <summary>Tipo de comprobante de un CFDI de pago, como lo guarda CLS_IoXML_BAL.getTipoComprobante ("P" en minúsculas).</summary>
        public const string CfdTypePago = "p";
        /// <summary>Estatus ante el SAT de un comprobante cancelado.</summary>
        private const string EstatusCancelado = "Cancelado";
        /// <summary>Tabla de los CFDI cancelados que reporta el SAT en cada sesión de descarga (CLS_SATProcess_DAL.CANCTableName).</summary>
        private const string CANCTableName = "SATProcessCANC";

        private readonly CLS_gMaestraSATFieldNames _FieldNameSAT = new CLS_gMaestraSATFieldNames();

        public override string BookName
        {
            get { return SATBookName; }
        }

        public override CLS_gMaestraInfo.FieldNames FieldName
        {
            get { return _FieldNameSAT; }
        }

        /// <summary>Tabla física de la maestra del SAT en la base del proyecto.</summary>
        public static string DataBaseName
        {
            get { return new CLS_MAESTRA().GetHeaderTableName(SATBookName); }
        }

        #endregion

        #region Guardar comprobante

        /// <summary>
        /// Guarda un CFDI en los libros del SAT en una sola transacción: la maestra (por UUID, se cambia si ya está),
        /// el encabezado y los conceptos del comprobante, sus impuestos, el complemento de pagos y,
        /// con los scripts de sus piezas, la nómina (1.2 o 1.1), el comercio exterior, la addenda de número de orden,
        /// los vales de despensa y el estado de cuenta de combustible. IdgMaestra recibe el registro de la maestra.
        /// Los impuestos por concepto (ImpuestoProductoTableName) los lleva a su libro CLS_ImpuestoProductoDAL desde los UUID importados.
        /// Devuelve el mensaje de error, o vacío si se guardó.
        /// </summary>
        public string Save2(CLS_gMaestraInfo MaestraInfo, CLS_gComprobanteInfo ComprobanteInfo,
            List<CLS_ImpuestosTrasladosInfo> ImpuestosTrasladados, List<CLS_ImpuestosRetencionesInfo> ImpuestosRetenidos,
            string ImpuestosTrasladadosBookName, string ImpuestosRetenidosBookName,
            string ComprobanteHeaderTableName, string ComprobanteDetailTableName, string ImpuestoProductoTableName,
            string PagoTableName, string DoctoRelacionadoTableName, string ImpuestosPagoTableName, string RetencionTableName, string TrasladoTableName,
            ref int IdgMaestra, List<CLS_PagoSATInfo> Pagos, List<Nomina12.NominaEntity> Nomina12List, string gReciboSATTablename,
            cfdv3_2.Comprobante ComprobanteNomina, CFDLib.Entities.NominaEntity Nomina11,
            List<CLS_ComercioExteriorSATInfo> ComercioExteriorList, string ComercioExteriorTableName, string ComercioExtMercanciaTableName, string MercanciaDescEspecificaTableName,
            CLS_AddendaNumOrden_Info AddendanumOrden, string TableAddendanumOrden,
            CLS_ValesDeDespensa_Info ValesDeDespensa, string TableValesDeDespensa, string TableValesDeDespensaDET,
            CLS_EstadoDeCuentaCombustibleInfo EstadoDeCuentaCombustible, string TableEstadoDeCuentaCombustible)
        {
            try
            {
                CLS_MAESTRA maestra = new CLS_MAESTRA { ConnectionString = ConnectionString };
                List<string> scripts = new List<string>();
                if (Nomina12List != null)
                {
                    foreach (Nomina12.NominaEntity nomina in Nomina12List)
                    {
                        if (nomina != null && nomina.Receptor != null)
                            scripts.Add(BuildNomina12String(MaestraInfo, ComprobanteHeaderTableName, nomina, gReciboSATTablename, ComprobanteNomina));
                    }
                }
                if (Nomina11 != null && !string.IsNullOrEmpty(Nomina11.Version))
                    scripts.Add(BuildNomina11String(MaestraInfo, ComprobanteHeaderTableName, Nomina11, gReciboSATTablename, ComprobanteNomina));
                if (ComercioExteriorList != null && ComercioExteriorList.Count > 0 && !string.IsNullOrEmpty(ComercioExteriorTableName))
                    scripts.Add(BuildComplementoComercioExterior(ComercioExteriorList, ComercioExteriorTableName, ComercioExtMercanciaTableName, MercanciaDescEspecificaTableName));
                if (AddendanumOrden != null && !string.IsNullOrEmpty(AddendanumOrden.numOrden) && !string.IsNullOrEmpty(TableAddendanumOrden))
                    scripts.Add(BuildAddendanumOrden(AddendanumOrden, TableAddendanumOrden));
                if (ValesDeDespensa != null && !string.IsNullOrEmpty(ValesDeDespensa.UUID) && !string.IsNullOrEmpty(TableValesDeDespensa))
                    scripts.Add(BuildComplementoValesDeDespensa(ValesDeDespensa, TableValesDeDespensa, TableValesDeDespensaDET));
                if (EstadoDeCuentaCombustible != null && !string.IsNullOrEmpty(EstadoDeCuentaCombustible.UUID) && !string.IsNullOrEmpty(TableEstadoDeCuentaCombustible))
                    scripts.Add(BuildEstadoDeCuentaCombustible(EstadoDeCuentaCombustible, TableEstadoDeCuentaCombustible));

                IdgMaestra = SaveComprobante(maestra, MaestraInfo, ComprobanteInfo, ImpuestosTrasladados, ImpuestosRetenidos,
                    maestra.GetHeaderTableName(ImpuestosTrasladadosBookName), maestra.GetHeaderTableName(ImpuestosRetenidosBookName),
                    ComprobanteHeaderTableName, ComprobanteDetailTableName,
                    PagoTableName, DoctoRelacionadoTableName, ImpuestosPagoTableName, RetencionTableName, TrasladoTableName, Pagos, scripts);
                return string.Empty;
            }
            catch (Exception ex)
            {
                return string.Format("Error al guardar el comprobante {0}: {1}", MaestraInfo != null ? MaestraInfo.uuid : string.Empty, ex.Message);
            }
        }

        /// <summary>
        /// Guarda un CFDI de pago (complemento de recepción de pagos): la maestra, el comprobante y los pagos con sus
        /// documentos relacionados e impuestos. Devuelve el mensaje de error, o vacío si se guardó.
        /// </summary>
        public string Save2CP(CLS_gMaestraInfo MaestraInfo, CLS_gComprobanteInfo ComprobanteInfo,
            string PagoTableName, string DoctoRelacionadoTableName, string ImpuestosPagoTableName, string RetencionTableName, string TrasladoTableName,
            ref int IdgMaestra, List<CLS_PagoSATInfo> Pagos)
        {
            try
            {
                CLS_MAESTRA maestra = new CLS_MAESTRA { ConnectionString = ConnectionString };
                IdgMaestra = SaveComprobante(maestra, MaestraInfo, ComprobanteInfo, null, null, null, null,
                    maestra.GetHeaderTableName(CLS_gComprobanteSAT_BookName), maestra.GetDetailTableName(CLS_gComprobanteSAT_BookName),
                    PagoTableName, DoctoRelacionadoTableName, ImpuestosPagoTableName, RetencionTableName, TrasladoTableName, Pagos, null);
                return string.Empty;
            }
            catch (Exception ex)
            {
                return string.Format("Error al guardar el pago {0}: {1}", MaestraInfo != null ? MaestraInfo.uuid : string.Empty, ex.Message);
            }
        }

        /// <summary>Libro del encabezado y conceptos de los comprobantes del SAT.</summary>
        private const string CLS_gComprobanteSAT_BookName = "gComprobanteSATENC";

        private int SaveComprobante(CLS_MAESTRA Maestra, CLS_gMaestraInfo MaestraInfo, CLS_gComprobanteInfo ComprobanteInfo,
            List<CLS_ImpuestosTrasladosInfo> ImpuestosTrasladados, List<CLS_ImpuestosRetencionesInfo> ImpuestosRetenidos,
            string ImpuestosTrasladadosTableName, string ImpuestosRetenidosTableName,
            string ComprobanteHeaderTableName, string ComprobanteDetailTableName,
            string PagoTableName, string DoctoRelacionadoTableName, string ImpuestosPagoTableName, string RetencionTableName, string TrasladoTableName,
            List<CLS_PagoSATInfo> Pagos, List<string> Scripts)
        {
            CLS_gMaestraSATFieldNames names = _FieldNameSAT;
            string maestraTable = Maestra.GetHeaderTableName(BookName);
            using (SqlConnection cn = new SqlConnection(Maestra.ConnectionString))
            {
                cn.Open();
                using (SqlTransaction tran = cn.BeginTransaction())
                {
                    // Maestra: se cambia el registro del UUID o se agrega uno nuevo.
                    List<CLS_FieldValues> campos = MaestraValues(MaestraInfo, names);
                    object existente = Scalar(cn, tran, string.Format("SELECT TOP 1 {0} FROM {1} WHERE {2} = @UUID",
                        CLS_BookSql.QuoteName(names.ID), CLS_BookSql.QuoteName(maestraTable), CLS_BookSql.QuoteName(names.uuid)), new SqlParameter("@UUID", MaestraInfo.uuid ?? string.Empty));
                    int idMaestra;
                    if (existente != null)
                    {
                        idMaestra = Convert.ToInt32(existente);
                        Execute(cn, tran, CLS_BookSql.BuildUpdate(maestraTable, campos, names.ID, idMaestra));
                    }
                    else
                    {
                        using (SqlCommand cmd = CLS_BookSql.BuildInsert(maestraTable, campos, names.ID, true))
                        {
                            cmd.Connection = cn; cmd.Transaction = tran;
                            idMaestra = Convert.ToInt32(cmd.ExecuteScalar());
                        }
                    }

                    // Comprobante: encabezado y conceptos del UUID se reemplazan.
                    if (ComprobanteInfo != null && !string.IsNullOrEmpty(ComprobanteHeaderTableName))
                    {
                        CLS_gComprobanteSATFieldNames cNames = new CLS_gComprobanteSATFieldNames();
                        object idAnterior = Scalar(cn, tran, string.Format("SELECT TOP 1 {0} FROM {1} WHERE {2} = @Id",
                            CLS_BookSql.QuoteName(FieldNames.ID), CLS_BookSql.QuoteName(ComprobanteHeaderTableName), CLS_BookSql.QuoteName(cNames.IdgMaestra)), new SqlParameter("@Id", idMaestra));
                        if (idAnterior != null)
                        {
                            if (!string.IsNullOrEmpty(ComprobanteDetailTableName))
                                DeleteBy(cn, tran, ComprobanteDetailTableName, FieldNames.ID, idAnterior);
                            DeleteBy(cn, tran, ComprobanteHeaderTableName, FieldNames.ID, idAnterior);
                        }
                        int idComprobante;
                        using (SqlCommand cmd = CLS_BookSql.BuildInsert(ComprobanteHeaderTableName, ComprobanteValues(ComprobanteInfo, cNames, idMaestra), FieldNames.ID, true))
                        {
                            cmd.Connection = cn; cmd.Transaction = tran;
                            idComprobante = Convert.ToInt32(cmd.ExecuteScalar());
                        }
                        if (ComprobanteInfo.Detalle != null && !string.IsNullOrEmpty(ComprobanteDetailTableName))
                        {
                            CLS_gComprobanteDetalleInfo.FieldNames dNames = new CLS_gComprobanteDetalleInfo.FieldNames();
                            foreach (CLS_gComprobanteDetalleInfo detalle in ComprobanteInfo.Detalle)
                            {
                                InsertChild(cn, tran, ComprobanteDetailTableName, idComprobante, DetalleValues(detalle, dNames));
                            }
                        }
                    }

                    // Impuestos del comprobante.
                    if (ImpuestosTrasladados != null && !string.IsNullOrEmpty(ImpuestosTrasladadosTableName))
                    {
                        DeleteBy(cn, tran, ImpuestosTrasladadosTableName, CLS_ImpuestosTrasladosInfo.FieldNames.IdComprobante, idMaestra);
                        foreach (CLS_ImpuestosTrasladosInfo traslado in ImpuestosTrasladados)
                        {
                            Insert(cn, tran, ImpuestosTrasladadosTableName, new List<CLS_FieldValues>
                            {
                                new CLS_FieldValues(CLS_ImpuestosTrasladosInfo.FieldNames.IdComprobante, idMaestra, ModEnums.FieldType.Integer),
                                new CLS_FieldValues(CLS_ImpuestosTrasladosInfo.FieldNames.impuesto, traslado.impuesto),
                                new CLS_FieldValues(CLS_ImpuestosTrasladosInfo.FieldNames.tasa, (decimal)traslado.tasa, ModEnums.FieldType.Decimal),
                                new CLS_FieldValues(CLS_ImpuestosTrasladosInfo.FieldNames.importe, (decimal)traslado.importe, ModEnums.FieldType.Decimal),
                                new CLS_FieldValues(CLS_ImpuestosTrasladosInfo.FieldNames.tipoFactor, traslado.tipoFactor),
                                new CLS_FieldValues(CLS_ImpuestosTrasladosInfo.FieldNames.Base, (decimal)traslado.Base, ModEnums.FieldType.Decimal)
                            });
                        }
                    }
                    if (ImpuestosRetenidos != null && !string.IsNullOrEmpty(ImpuestosRetenidosTableName))
                    {
                        DeleteBy(cn, tran, ImpuestosRetenidosTableName, CLS_ImpuestosRetencionesInfo.FieldNames.IdComprobante, idMaestra);
                        foreach (CLS_ImpuestosRetencionesInfo retencion in ImpuestosRetenidos)
                        {
                            Insert(cn, tran, ImpuestosRetenidosTableName, new List<CLS_FieldValues>
                            {
                                new CLS_FieldValues(CLS_ImpuestosRetencionesInfo.FieldNames.IdComprobante, idMaestra, ModEnums.FieldType.Integer),
                                new CLS_FieldValues(CLS_ImpuestosRetencionesInfo.FieldNames.impuesto, retencion.impuesto),
                                new CLS_FieldValues(CLS_ImpuestosRetencionesInfo.FieldNames.importe, (decimal)retencion.importe, ModEnums.FieldType.Decimal)
                            });
                        }
                    }

                    // Complemento de pagos: cada pago con sus documentos relacionados e impuestos (retenciones y traslados).
                    if (Pagos != null && !string.IsNullOrEmpty(PagoTableName))
                    {
                        foreach (CLS_Pago pago in Pagos)
                        {
                            int idPago = Insert(cn, tran, PagoTableName, new List<CLS_FieldValues>
                            {
                                new CLS_FieldValues(CLS_PagoSATFieldsName.Fields.OperacionId, idMaestra, ModEnums.FieldType.Integer),
                                new CLS_FieldValues(CLS_PagoSATFieldsName.Fields.FechaPago, pago.FechaPago),
                                new CLS_FieldValues(CLS_PagoSATFieldsName.Fields.FormaDePagoP, pago.FormaDePagoP),
                                new CLS_FieldValues(CLS_PagoSATFieldsName.Fields.MonedaP, pago.MonedaP),
                                new CLS_FieldValues(CLS_PagoSATFieldsName.Fields.TipoCambioP, pago.TipoCambioP),
                                new CLS_FieldValues(CLS_PagoSATFieldsName.Fields.Monto, pago.Monto),
                                new CLS_FieldValues(CLS_PagoSATFieldsName.Fields.NumOperacion, pago.NumOperacion),
                                new CLS_FieldValues(CLS_PagoSATFieldsName.Fields.RfcEmisorCtaOrd, pago.RfcEmisorCtaOrd),
                                new CLS_FieldValues(CLS_PagoSATFieldsName.Fields.NomBancoOrdExt, pago.NomBancoOrdExt),
                                new CLS_FieldValues(CLS_PagoSATFieldsName.Fields.CtaOrdenante, pago.CtaOrdenante),
                                new CLS_FieldValues(CLS_PagoSATFieldsName.Fields.RfcEmisorCtaBen, pago.RfcEmisorCtaBen),
                                new CLS_FieldValues(CLS_PagoSATFieldsName.Fields.CtaBeneficiario, pago.CtaBeneficiario),
                                new CLS_FieldValues(CLS_PagoSATFieldsName.Fields.TipoCadPago, pago.TipoCadPago),
                                new CLS_FieldValues(CLS_PagoSATFieldsName.Fields.CertPago, pago.CertPago),
                                new CLS_FieldValues(CLS_PagoSATFieldsName.Fields.CadPago, pago.CadPago),
                                new CLS_FieldValues(CLS_PagoSATFieldsName.Fields.SelloPago, pago.SelloPago),
                                new CLS_FieldValues(CLS_PagoSATFieldsName.Fields.RFC, pago.RFC)
                            });
                            foreach (CLS_DoctoRelacionado documento in pago.Documentos ?? new List<CLS_DoctoRelacionado>())
                            {
                                Insert(cn, tran, DoctoRelacionadoTableName, new List<CLS_FieldValues>
                                {
                                    new CLS_FieldValues(CLS_DoctoRelacionadoSATFieldsName.Fields.OperacionId, idPago, ModEnums.FieldType.Integer),
                                    new CLS_FieldValues(CLS_DoctoRelacionadoSATFieldsName.Fields.IdDocumento, documento.IdDocumento),
                                    new CLS_FieldValues(CLS_DoctoRelacionadoSATFieldsName.Fields.Serie, documento.Serie),
                                    new CLS_FieldValues(CLS_DoctoRelacionadoSATFieldsName.Fields.Folio, documento.Folio),
                                    new CLS_FieldValues(CLS_DoctoRelacionadoSATFieldsName.Fields.MonedaDR, documento.MonedaDR),
                                    new CLS_FieldValues(CLS_DoctoRelacionadoSATFieldsName.Fields.TipoCambioDR, documento.TipoCambioDR),
                                    new CLS_FieldValues(CLS_DoctoRelacionadoSATFieldsName.Fields.MetodoDePagoDR, documento.MetodoDePagoDR),
                                    new CLS_FieldValues(CLS_DoctoRelacionadoSATFieldsName.Fields.NumParcialidad, documento.NumParcialidad),
                                    new CLS_FieldValues(CLS_DoctoRelacionadoSATFieldsName.Fields.ImpSaldoAnt, documento.ImpSaldoAnt),
                                    new CLS_FieldValues(CLS_DoctoRelacionadoSATFieldsName.Fields.ImpPagado, documento.ImpPagado),
                                    new CLS_FieldValues(CLS_DoctoRelacionadoSATFieldsName.Fields.ImpSaldoInsoluto, documento.ImpSaldoInsoluto)
                                });
                            }
                            foreach (CLS_Impuestos impuestos in pago.Impuestos ?? new List<CLS_Impuestos>())
                            {
                                int idImpuestos = Insert(cn, tran, ImpuestosPagoTableName, new List<CLS_FieldValues>
                                {
                                    new CLS_FieldValues(CLS_ImpuestosSATFieldsName.Fields.OperacionId, idPago, ModEnums.FieldType.Integer),
                                    new CLS_FieldValues(CLS_ImpuestosSATFieldsName.Fields.TotalImpuestosRetenidos, impuestos.TotalImpuestosRetenidos),
                                    new CLS_FieldValues(CLS_ImpuestosSATFieldsName.Fields.TotalImpuestosTrasladados, impuestos.TotalImpuestosTrasladados)
                                });
                                foreach (CLS_Retencion retencion in impuestos.Retenciones ?? new List<CLS_Retencion>())
                                {
                                    Insert(cn, tran, RetencionTableName, new List<CLS_FieldValues>
                                    {
                                        new CLS_FieldValues(CLS_RetencionSATFieldsName.Fields.OperacionId, idImpuestos, ModEnums.FieldType.Integer),
                                        new CLS_FieldValues(CLS_RetencionSATFieldsName.Fields.Impuesto, retencion.Impuesto),
                                        new CLS_FieldValues(CLS_RetencionSATFieldsName.Fields.Importe, retencion.Importe)
                                    });
                                }
                                foreach (CLS_Traslado traslado in impuestos.Traslados ?? new List<CLS_Traslado>())
                                {
                                    Insert(cn, tran, TrasladoTableName, new List<CLS_FieldValues>
                                    {
                                        new CLS_FieldValues(CLS_TrasladoSATFieldsName.Fields.OperacionId, idImpuestos, ModEnums.FieldType.Integer),
                                        new CLS_FieldValues(CLS_TrasladoSATFieldsName.Fields.Impuesto, traslado.Impuesto),
                                        new CLS_FieldValues(CLS_TrasladoSATFieldsName.Fields.TipoFactor, traslado.TipoFactor),
                                        new CLS_FieldValues(CLS_TrasladoSATFieldsName.Fields.TasaOCuota, traslado.TasaOCuota),
                                        new CLS_FieldValues(CLS_TrasladoSATFieldsName.Fields.Importe, traslado.Importe)
                                    });
                                }
                            }
                        }
                    }

                    // Complementos armados por sus piezas (nómina, comercio exterior, addenda, vales, combustible).
                    foreach (string script in Scripts ?? new List<string>())
                    {
                        if (string.IsNullOrWhiteSpace(script)) continue;
                        using (SqlCommand cmd = new SqlCommand(script, cn, tran) { CommandTimeout = 999 })
                        {
                            cmd.ExecuteNonQuery();
                        }
                    }

                    tran.Commit();
                    return idMaestra;
                }
            }
        }

        private static List<CLS_FieldValues> MaestraValues(CLS_gMaestraInfo MaestraInfo, CLS_gMaestraSATFieldNames names)
        {
            return new List<CLS_FieldValues>
            {
                new CLS_FieldValues(names.uuid, MaestraInfo.uuid),
                new CLS_FieldValues(names.FechaTimbrado, MaestraInfo.FechaTimbrado, ModEnums.FieldType.DateTime),
                new CLS_FieldValues(names.FechaFacturacion, MaestraInfo.FechaFacturacion, ModEnums.FieldType.DateTime),
                new CLS_FieldValues(names.FechaPago, MaestraInfo.FechaPago.Year == 1 ? null : (object)MaestraInfo.FechaPago, ModEnums.FieldType.DateTime),
                new CLS_FieldValues(names.Serie, MaestraInfo.Serie ?? string.Empty),
                new CLS_FieldValues(names.Folio, MaestraInfo.Folio ?? string.Empty),
                new CLS_FieldValues(names.Origen, MaestraInfo.Origen),
                new CLS_FieldValues(names.IdPDF, MaestraInfo.IdPDF, ModEnums.FieldType.Integer),
                new CLS_FieldValues(names.RFCEmisor, MaestraInfo.RFCEmisor),
                new CLS_FieldValues(names.RazonSocialEmisor, MaestraInfo.RazonSocialEmisor ?? string.Empty),
                new CLS_FieldValues(names.RFCReceptor, MaestraInfo.RFCReceptor),
                new CLS_FieldValues(names.RazonSocialReceptor, MaestraInfo.RazonSocialReceptor ?? string.Empty),
                new CLS_FieldValues(names.Subtotal, MaestraInfo.Subtotal, ModEnums.FieldType.Decimal),
                new CLS_FieldValues(names.Descuento, MaestraInfo.Descuento, ModEnums.FieldType.Decimal),
                new CLS_FieldValues(names.Iva, MaestraInfo.Iva, ModEnums.FieldType.Decimal),
                new CLS_FieldValues(names.ISHPorcentaje, MaestraInfo.ISHPorcentaje, ModEnums.FieldType.Decimal),
                new CLS_FieldValues(names.ISHImporte, MaestraInfo.ISHImporte, ModEnums.FieldType.Decimal),
                new CLS_FieldValues(names.Total, MaestraInfo.Total, ModEnums.FieldType.Decimal),
                new CLS_FieldValues(names.TipoComprobante, MaestraInfo.TipoComprobante),
                new CLS_FieldValues(names.AgrupacionId, MaestraInfo.AgrupacionId, ModEnums.FieldType.Integer),
                new CLS_FieldValues(names.Año, MaestraInfo.Año, ModEnums.FieldType.Integer),
                new CLS_FieldValues(names.Mes, MaestraInfo.Mes),
                new CLS_FieldValues(names.Cancelado, MaestraInfo.Cancelado, ModEnums.FieldType.TrueFalse),
                new CLS_FieldValues(names.CanceladoContabilizado, MaestraInfo.CanceladoContabilizado, ModEnums.FieldType.TrueFalse),
                new CLS_FieldValues(names.AcuseCancelado, MaestraInfo.AcuseCancelado ?? string.Empty),
                new CLS_FieldValues(names.Moneda, MaestraInfo.Moneda),
                new CLS_FieldValues(names.TipoDeCambio, MaestraInfo.TipoDeCambio, ModEnums.FieldType.Decimal),
                new CLS_FieldValues(names.Informacion, MaestraInfo.Informacion ?? string.Empty),
                new CLS_FieldValues(names.IsValid, MaestraInfo.IsValid, ModEnums.FieldType.TrueFalse),
                new CLS_FieldValues(names.ClaveNomina, MaestraInfo.ClaveNomina ?? string.Empty),
                new CLS_FieldValues(names.TipoNomina, MaestraInfo.TipoNomina ?? string.Empty),
                new CLS_FieldValues(names.PeriodicidadPago, MaestraInfo.PeriodicidadPago ?? string.Empty),
                new CLS_FieldValues(names.VersionCFDI, MaestraInfo.VersionCFDI),
                new CLS_FieldValues(names.FormaDePago, MaestraInfo.FormaDePago ?? string.Empty),
                new CLS_FieldValues(names.MetodoDePago, MaestraInfo.MetodoDePago ?? string.Empty),
                new CLS_FieldValues(names.LugarExpedicion, MaestraInfo.LugarExpedicion),
                new CLS_FieldValues(names.XML, MaestraInfo.XML)
            };
        }

        private static List<CLS_FieldValues> ComprobanteValues(CLS_gComprobanteInfo c, CLS_gComprobanteSATFieldNames n, int IdgMaestra)
        {
            return new List<CLS_FieldValues>
            {
                new CLS_FieldValues(n.IdgMaestra, IdgMaestra, ModEnums.FieldType.Integer),
                new CLS_FieldValues(n.UUID, c.UUID),
                new CLS_FieldValues(n.Serie, c.Serie),
                new CLS_FieldValues(n.Folio, c.Folio),
                new CLS_FieldValues(n.FechaTimbrado, c.FechaTimbrado, ModEnums.FieldType.DateTime),
                new CLS_FieldValues(n.FormaDePago, c.FormaDePago),
                new CLS_FieldValues(n.CondicionesDePago, c.CondicionesDePago),
                new CLS_FieldValues(n.CantidadConLetra, c.CantidadConLetra),
                new CLS_FieldValues(n.Subtotal, c.Subtotal, ModEnums.FieldType.Decimal),
                new CLS_FieldValues(n.Descuento, c.Descuento, ModEnums.FieldType.Decimal),
                new CLS_FieldValues(n.Iva, c.Iva, ModEnums.FieldType.Decimal),
                new CLS_FieldValues(n.Total, c.Total, ModEnums.FieldType.Decimal),
                new CLS_FieldValues(n.NoCertificadoSAT, c.NoCertificadoSAT),
                new CLS_FieldValues(n.SelloCFD, c.SelloCFD),
                new CLS_FieldValues(n.SelloSAT, c.SelloSAT),
                new CLS_FieldValues(n.Confirmacion, c.Confirmacion),
                new CLS_FieldValues(n.CfdiRelacionadoTipoRelacion, c.CfdiRelacionadoTipoRelacion),
                new CLS_FieldValues(n.CfdiRelacionadoUUID, c.CfdiRelacionadoUUID),
                new CLS_FieldValues(n.EmisorRFC, c.EmisorRFC),
                new CLS_FieldValues(n.EmisorRazonSocial, c.EmisorRazonSocial),
                new CLS_FieldValues(n.EmisorCalle, c.EmisorCalle),
                new CLS_FieldValues(n.EmisorNoExterior, c.EmisorNoExterior),
                new CLS_FieldValues(n.EmisorColonia, c.EmisorColonia),
                new CLS_FieldValues(n.EmisorMunicipio, c.EmisorMunicipio),
                new CLS_FieldValues(n.EmisorEstado, c.EmisorEstado),
                new CLS_FieldValues(n.EmisorPais, c.EmisorPais),
                new CLS_FieldValues(n.EmisorCodigoPostal, c.EmisorCodigoPostal),
                new CLS_FieldValues(n.ReceptorRFC, c.ReceptorRFC),
                new CLS_FieldValues(n.ReceptorRazonSocial, c.ReceptorRazonSocial),
                new CLS_FieldValues(n.ReceptorCalle, c.ReceptorCalle),
                new CLS_FieldValues(n.ReceptorNoExterior, c.ReceptorNoExterior),
                new CLS_FieldValues(n.ReceptorColonia, c.ReceptorColonia),
                new CLS_FieldValues(n.ReceptorMunicipio, c.ReceptorMunicipio),
                new CLS_FieldValues(n.ReceptorEstado, c.ReceptorEstado),
                new CLS_FieldValues(n.ReceptorPais, c.ReceptorPais),
                new CLS_FieldValues(n.ReceptorCodigoPostal, c.ReceptorCodigoPostal),
                new CLS_FieldValues(n.ReceptorResidenciafiscal, c.ReceptorResidenciafiscal),
                new CLS_FieldValues(n.ReceptorNumRegIdTrib, c.ReceptorNumregidtrib),
                new CLS_FieldValues(n.ReceptorUsoCFDI, c.ReceptorUsoCFDI)
            };
        }

        private static List<CLS_FieldValues> DetalleValues(CLS_gComprobanteDetalleInfo d, CLS_gComprobanteDetalleInfo.FieldNames n)
        {
            return new List<CLS_FieldValues>
            {
                new CLS_FieldValues(n.Cantidad, d.Cantidad, ModEnums.FieldType.Decimal),
                new CLS_FieldValues(n.Descripcion, d.Descripcion),
                new CLS_FieldValues(n.Importe, d.Importe, ModEnums.FieldType.Decimal),
                new CLS_FieldValues(n.NoIdentificacion, d.NoIdentificacion),
                new CLS_FieldValues(n.Unidad, d.Unidad),
                new CLS_FieldValues(n.ValorUnitario, d.valorUnitario, ModEnums.FieldType.Decimal),
                new CLS_FieldValues(n.Clave, d.Clave),
                new CLS_FieldValues(n.ClaveProdServ, d.ClaveProdServ),
                new CLS_FieldValues(n.ClaveUnidad, d.ClaveUnidad),
                new CLS_FieldValues(n.DescuentoC, d.DescuentoC, ModEnums.FieldType.Decimal),
                new CLS_FieldValues(n.Tras_Base, d.Tras_Base, ModEnums.FieldType.Decimal),
                new CLS_FieldValues(n.Tras_Impuesto, d.Tras_Impuesto),
                new CLS_FieldValues(n.Tras_TipoFactor, d.Tras_TipoFactor),
                new CLS_FieldValues(n.Tras_TasaoCuota, d.Tras_TasaoCuota, ModEnums.FieldType.Decimal),
                new CLS_FieldValues(n.Tras_Importe, d.Tras_Importe, ModEnums.FieldType.Decimal),
                new CLS_FieldValues(n.Ret_Base, d.Ret_Base, ModEnums.FieldType.Decimal),
                new CLS_FieldValues(n.Ret_Impuesto, d.Ret_Impuesto),
                new CLS_FieldValues(n.Ret_TipoFactor, d.Ret_TipoFactor),
                new CLS_FieldValues(n.Ret_TasaoCuota, d.Ret_TasaoCuota, ModEnums.FieldType.Decimal),
                new CLS_FieldValues(n.Ret_Importe, d.Ret_Importe, ModEnums.FieldType.Decimal)
            };
        }

        #endregion

        #region Cancelados

        /// <summary>
        /// Comprobantes de la maestra del SAT que el SAT reportó cancelados en la sesión de descarga (tabla SATProcessCANC)
        /// y que aún no están marcados como cancelados.
        /// </summary>
        public List<CLS_gMaestraInfo> GetComprobanteCancelado(int SesionId)
        {
            CLS_MAESTRA maestra = new CLS_MAESTRA { ConnectionString = ConnectionString };
            string sql = string.Format("SELECT M.{0}, M.{1} FROM {2} M INNER JOIN {3} C ON C.UUID = M.{1} WHERE C.SesionId = @SesionId AND ISNULL(M.{4}, 0) = 0",
                CLS_BookSql.QuoteName(_FieldNameSAT.ID), CLS_BookSql.QuoteName(_FieldNameSAT.uuid), CLS_BookSql.QuoteName(maestra.GetHeaderTableName(BookName)),
                CLS_BookSql.QuoteName(CANCTableName), CLS_BookSql.QuoteName(_FieldNameSAT.Cancelado));
            List<CLS_gMaestraInfo> cancelados = new List<CLS_gMaestraInfo>();
            foreach (DataRow row in CLS_BookSql.ExecuteDatatable(sql, maestra.ConnectionString, new SqlParameter("@SesionId", SesionId)).Rows)
            {
                cancelados.Add(new CLS_gMaestraInfo { ID = Convert.ToInt32(row[0]), uuid = Convert.ToString(row[1]), Cancelado = true, EstatusSAT = EstatusCancelado });
            }
            return cancelados;
        }

        /// <summary>Marca como cancelados ante el SAT los comprobantes dados en la maestra del SAT. Devuelve los registros cambiados.</summary>
        public int Save4(List<CLS_gMaestraInfo> Cancelados)
        {
            if (Cancelados == null || Cancelados.Count == 0) return 0;
            CLS_MAESTRA maestra = new CLS_MAESTRA { ConnectionString = ConnectionString };
            string sql = string.Format("UPDATE {0} SET {1} = 1, {2} = @Estatus, {3} = @Fecha WHERE {4} = @UUID",
                CLS_BookSql.QuoteName(maestra.GetHeaderTableName(BookName)), CLS_BookSql.QuoteName(_FieldNameSAT.Cancelado),
                CLS_BookSql.QuoteName(_FieldNameSAT.EstatusSAT), CLS_BookSql.QuoteName(_FieldNameSAT.FechaCancelacion), CLS_BookSql.QuoteName(_FieldNameSAT.uuid));
            int cambiados = 0;
            using (SqlConnection cn = new SqlConnection(maestra.ConnectionString))
            {
                cn.Open();
                foreach (CLS_gMaestraInfo info in Cancelados)
                {
                    using (SqlCommand cmd = new SqlCommand(sql, cn))
                    {
                        cmd.Parameters.AddWithValue("@Estatus", string.IsNullOrEmpty(info.EstatusSAT) ? EstatusCancelado : info.EstatusSAT);
                        cmd.Parameters.AddWithValue("@Fecha", info.FechaCancelacion.Year > 1 ? info.FechaCancelacion : DateTime.Now);
                        cmd.Parameters.AddWithValue("@UUID", info.uuid ?? string.Empty);
                        cambiados += cmd.ExecuteNonQuery();
                    }
                }
            }
            return cambiados;
        }

        #endregion

        #region Utilerías de SQL

        private static object Scalar(SqlConnection cn, SqlTransaction tran, string sql, params SqlParameter[] parameters)
        {
            using (SqlCommand cmd = new SqlCommand(sql, cn, tran))
            {
                cmd.Parameters.AddRange(parameters);
                object result = cmd.ExecuteScalar();
                return result == DBNull.Value ? null : result;
            }
        }

        private static void Execute(SqlConnection cn, SqlTransaction tran, SqlCommand cmd)
        {
            using (cmd)
            {
                cmd.Connection = cn; cmd.Transaction = tran;
                cmd.ExecuteNonQuery();
            }
        }

        private static void DeleteBy(SqlConnection cn, SqlTransaction tran, string table, string field, object value)
        {
            using (SqlCommand cmd = new SqlCommand(string.Format("DELETE FROM {0} WHERE {1} = @Valor", CLS_BookSql.QuoteName(table), CLS_BookSql.QuoteName(field)), cn, tran))
            {
                cmd.Parameters.AddWithValue("@Valor", value);
                cmd.ExecuteNonQuery();
            }
        }

        /// <summary>Agrega un registro al encabezado de un libro y devuelve su llave.</summary>
        private static int Insert(SqlConnection cn, SqlTransaction tran, string table, List<CLS_FieldValues> values)
        {
            using (SqlCommand cmd = CLS_BookSql.BuildInsert(table, values, FieldNames.ID, true))
            {
                cmd.Connection = cn; cmd.Transaction = tran;
                return Convert.ToInt32(cmd.ExecuteScalar());
            }
        }

        /// <summary>Agrega un renglón de detalle con la llave de su encabezado.</summary>
        private static void InsertChild(SqlConnection cn, SqlTransaction tran, string table, int id, List<CLS_FieldValues> values)
        {
            using (SqlCommand cmd = CLS_BookSql.BuildInsert(table, values, FieldNames.ID, false))
            {
                cmd.Connection = cn; cmd.Transaction = tran;
                cmd.Parameters["@key"].Value = id;
                cmd.ExecuteNonQuery();
            }
        }

        #endregion
    }
}
