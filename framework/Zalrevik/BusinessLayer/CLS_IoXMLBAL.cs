using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using cfdv32 = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2;
using cfdv33 = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer
{
    /// <summary>
    /// Lectura de CFDI: carga el XML, lo valida y arma los objetos gMaestra/gComprobante.
    /// </summary>
    public class CLS_IoXMLBAL
    {
        #region Constantes
        public const string ORIGEN_NOMINA = "Recibos de Nómina";
        public const string ORIGEN_PAGOS = "Complementos de Pagos";
        public const string ORIGEN_FACTURAS = "Facturas";
        #endregion

        #region Variables
        /// <summary>Contador de tablas renombradas al leer un XML en un DataSet.</summary>
        protected static int cont = 0;
        /// <summary>Contenido del último comprobante validado.</summary>
        public DataSet ActualDataSet;
        #endregion

        #region Propiedades
        public string ConnectionString { get; set; }
        /// <summary>Indica que la importación viene del servicio web y no de un usuario.</summary>
        public bool IsWebImporting { get; set; }
        #endregion

        #region Lectura y validación

        /// <summary>Regresa el texto de un archivo (UTF-8 si no se indica la codificación).</summary>
        public string ReadTextFile(string FileName, Encoding encoding = null)
        {
            return File.ReadAllText(FileName, encoding ?? Encoding.UTF8);
        }

        /// <summary>
        /// Valida que el archivo sea un CFDI y deja su contenido (sin addenda ni complementos) en ActualDataSet.
        /// </summary>
        public bool IsValid(string FullFileName)
        {
            try
            {
                CLS_ComprobanteInfo comprobante = new CLS_ComprobanteInfo { CFDXML = ReadTextFile(FullFileName) };
                new CLS_AddendaBAL().RemoveAddendaNode(comprobante);
                RemoveComplementosNode(ref comprobante);
                ActualDataSet = new DataSet();
                ActualDataSet.Tables.CollectionChanging += Tables_CollectionChanging;
                using (StringReader sr = new StringReader(comprobante.CFDXML))
                {
                    ActualDataSet.ReadXml(sr);
                }
                return ActualDataSet.Tables.Contains(Resources.Language.LAYOUT_CFDI33_COMPROBANTE) || ActualDataSet.Tables.Contains("Comprobante");
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>Quita la addenda del comprobante.</summary>
        public void RemoveAddendaNode(CLS_ComprobanteInfo Comprobante)
        {
            new CLS_AddendaBAL().RemoveAddendaNode(Comprobante);
        }

        /// <summary>
        /// Quita del nodo cfdi:Complemento todo lo que no es el timbre fiscal digital, para que el XML
        /// pueda leerse en un DataSet. CFDXML puede traer el texto del XML o la ruta del archivo.
        /// </summary>
        public void RemoveComplementosNode(ref CLS_ComprobanteInfo Comprobante)
        {
            if (Comprobante == null || string.IsNullOrWhiteSpace(Comprobante.CFDXML)) return;
            XmlDocument xmlDoc = CLS_AddendaBAL.LoadDocument(Comprobante.CFDXML);
            foreach (XmlNode complemento in xmlDoc.DocumentElement.ChildNodes.Cast<XmlNode>().Where(n => n.LocalName == "Complemento").ToList())
            {
                foreach (XmlNode nodo in complemento.ChildNodes.Cast<XmlNode>().Where(n => n.LocalName != "TimbreFiscalDigital").ToList())
                {
                    complemento.RemoveChild(nodo);
                }
            }
            Comprobante.CFDXML = xmlDoc.OuterXml;
        }

        /// <summary>
        /// Al leer un XML en un DataSet, una tabla que llega con el nombre de otra ya existente se renombra.
        /// </summary>
        protected static void Tables_CollectionChanging(object sender, CollectionChangeEventArgs e)
        {
            DataTable table = e.Element as DataTable;
            DataTableCollection tables = sender as DataTableCollection;
            if (e.Action != CollectionChangeAction.Add || table == null || tables == null) return;
            if (tables.Cast<DataTable>().Any(t => t.TableName == table.TableName))
            {
                cont++;
                table.TableName = table.TableName + cont;
            }
        }

        #endregion

        #region gMaestra

        /// <summary>Nombre del mes en español, como se guarda en gMaestra.</summary>
        public string GetMonthName(DateTime Fecha)
        {
            string mes = new CultureInfo("es-MX").DateTimeFormat.GetMonthName(Fecha.Month);
            return char.ToUpper(mes[0]) + mes.Substring(1);
        }

        /// <summary>Origen del comprobante según sus complementos (nómina, pagos o factura).</summary>
        public string GetComprobanteOrigen(cfdv32.Comprobante comprobante)
        {
            return GetOrigen(comprobante.Complemento == null ? null : comprobante.Complemento.Any);
        }

        /// <summary>Origen del comprobante según sus complementos (nómina, pagos o factura).</summary>
        public string GetComprobanteOrigen3_3(cfdv33.Comprobante comprobante)
        {
            return GetOrigen(comprobante.Complemento == null ? null : comprobante.Complemento.Any);
        }

        /// <summary>Toma el impuesto sobre hospedaje (ISH) de los traslados locales del comprobante.</summary>
        public void SetImpuestoISH(ref CLS_gMaestraInfo gMaestraInfo, cfdv32.Comprobante comprobante)
        {
            SetISH(gMaestraInfo, comprobante.Complemento == null ? null : comprobante.Complemento.Any);
        }

        /// <summary>Toma el impuesto sobre hospedaje (ISH) de los traslados locales del comprobante.</summary>
        public void SetImpuestoISH(ref CLS_gMaestraInfo gMaestraInfo, cfdv33.Comprobante comprobante)
        {
            SetISH(gMaestraInfo, comprobante.Complemento == null ? null : comprobante.Complemento.Any);
        }

        private static string GetOrigen(List<XmlElement> complementos)
        {
            if (complementos != null)
            {
                if (complementos.Any(e => e.LocalName == "Nomina")) return ORIGEN_NOMINA;
                if (complementos.Any(e => e.LocalName == "Pagos")) return ORIGEN_PAGOS;
            }
            return ORIGEN_FACTURAS;
        }

        private static void SetISH(CLS_gMaestraInfo gMaestraInfo, List<XmlElement> complementos)
        {
            if (gMaestraInfo == null || complementos == null) return;
            foreach (XmlElement locales in complementos.Where(e => e.LocalName == "ImpuestosLocales"))
            {
                foreach (XmlElement traslado in locales.ChildNodes.OfType<XmlElement>().Where(e => e.LocalName == "TrasladosLocales"))
                {
                    if (!string.Equals(traslado.GetAttribute("ImpLocTrasladado"), "ISH", StringComparison.OrdinalIgnoreCase)) continue;
                    gMaestraInfo.ISHPorcentaje = ToDouble(traslado.GetAttribute("TasadeTraslado"));
                    gMaestraInfo.ISHImporte += ToDouble(traslado.GetAttribute("Importe"));
                }
            }
        }

        #endregion

        #region gComprobante

        /// <summary>Arma el encabezado gComprobante con los datos de gMaestra.</summary>
        public static CLS_gComprobanteInfo CreategComprobanteObject(CLS_gComprobanteInfo gComprobanteInfo, CLS_gMaestraInfo gMaestraInfo, int IdgMaestra = 0)
        {
            if (gComprobanteInfo == null) gComprobanteInfo = new CLS_gComprobanteInfo();
            gComprobanteInfo.IdgMaestra = IdgMaestra;
            if (gMaestraInfo == null) return gComprobanteInfo;
            gComprobanteInfo.UUID = gMaestraInfo.uuid;
            gComprobanteInfo.Serie = gMaestraInfo.Serie;
            gComprobanteInfo.Folio = gMaestraInfo.Folio;
            gComprobanteInfo.FechaTimbrado = gMaestraInfo.FechaTimbrado;
            gComprobanteInfo.InvoiceDate = gMaestraInfo.FechaFacturacion;
            gComprobanteInfo.FormaDePago = gMaestraInfo.FormaDePago;
            gComprobanteInfo.EmisorRFC = gMaestraInfo.RFCEmisor;
            gComprobanteInfo.EmisorRazonSocial = gMaestraInfo.RazonSocialEmisor;
            gComprobanteInfo.ReceptorRFC = gMaestraInfo.RFCReceptor;
            gComprobanteInfo.ReceptorRazonSocial = gMaestraInfo.RazonSocialReceptor;
            gComprobanteInfo.Subtotal = gMaestraInfo.Subtotal;
            gComprobanteInfo.Descuento = gMaestraInfo.Descuento;
            gComprobanteInfo.Iva = gMaestraInfo.Iva;
            gComprobanteInfo.Total = gMaestraInfo.Total;
            return gComprobanteInfo;
        }

        /// <summary>Arma el encabezado gComprobante y su detalle con un CFDI 3.2.</summary>
        public static CLS_gComprobanteInfo CreategComprobanteObject(CLS_gComprobanteInfo gComprobanteInfo, cfdv32.Comprobante Comprobante, string FullFileName)
        {
            if (gComprobanteInfo == null) gComprobanteInfo = new CLS_gComprobanteInfo();
            if (Comprobante == null) return gComprobanteInfo;
            var c = gComprobanteInfo;
            c.Serie = Comprobante.serie ?? string.Empty;
            c.Folio = Comprobante.folio;
            c.InvoiceDate = Comprobante.fecha;
            c.FormaDePago = Comprobante.formaDePago;
            c.CondicionesDePago = Comprobante.condicionesDePago;
            c.Subtotal = Convert.ToDouble(Comprobante.subTotal);
            c.Descuento = Convert.ToDouble(Comprobante.descuento);
            c.Total = Convert.ToDouble(Comprobante.total);
            c.Iva = Convert.ToDouble(Comprobante.Impuestos.Traslados.Where(t => t.impuesto == cfdv32.ComprobanteImpuestosTrasladoImpuesto.IVA).Sum(t => t.importe));
            c.EmisorRFC = Comprobante.Emisor.rfc;
            c.EmisorRazonSocial = Comprobante.Emisor.nombre;
            cfdv32.t_UbicacionFiscal de = Comprobante.Emisor.DomicilioFiscal;
            if (de != null)
            {
                c.EmisorCalle = de.calle; c.EmisorNoExterior = de.noExterior; c.EmisorColonia = de.colonia; c.EmisorMunicipio = de.municipio;
                c.EmisorEstado = de.estado; c.EmisorPais = de.pais; c.EmisorCodigoPostal = de.codigoPostal;
            }
            c.ReceptorRFC = Comprobante.Receptor.rfc;
            c.ReceptorRazonSocial = Comprobante.Receptor.nombre;
            cfdv32.t_Ubicacion dr = Comprobante.Receptor.Domicilio;
            if (dr != null)
            {
                c.ReceptorCalle = dr.calle; c.ReceptorNoExterior = dr.noExterior; c.ReceptorColonia = dr.colonia; c.ReceptorMunicipio = dr.municipio;
                c.ReceptorEstado = dr.estado; c.ReceptorPais = dr.pais; c.ReceptorCodigoPostal = dr.codigoPostal;
            }
            SetTimbre(c, Comprobante.Complemento == null ? null : Comprobante.Complemento.Any);
            c.Detalle = Comprobante.Conceptos.Select(concepto => new CLS_gComprobanteDetalleInfo
            {
                NoIdentificacion = concepto.noIdentificacion,
                Descripcion = concepto.descripcion,
                Unidad = concepto.unidad,
                Cantidad = Convert.ToDouble(concepto.cantidad),
                valorUnitario = Convert.ToDouble(concepto.valorUnitario),
                Importe = Convert.ToDouble(concepto.importe)
            }).ToList();
            return c;
        }

        /// <summary>Arma el encabezado gComprobante y su detalle (con los impuestos de cada concepto) con un CFDI 3.3.</summary>
        public CLS_gComprobanteInfo CreategComprobanteObject3_3(CLS_gComprobanteInfo gComprobanteInfo, cfdv33.Comprobante Comprobante, string FullFileName)
        {
            if (gComprobanteInfo == null) gComprobanteInfo = new CLS_gComprobanteInfo();
            if (Comprobante == null) return gComprobanteInfo;
            var c = gComprobanteInfo;
            c.Serie = Comprobante.Serie ?? string.Empty;
            c.Folio = Comprobante.Folio;
            c.InvoiceDate = Comprobante.Fecha;
            c.FormaDePago = Comprobante.FormaPago;
            c.CondicionesDePago = Comprobante.CondicionesDePago;
            c.Confirmacion = Comprobante.Confirmacion;
            c.Subtotal = Convert.ToDouble(Comprobante.SubTotal);
            c.Descuento = Convert.ToDouble(Comprobante.Descuento);
            c.Total = Convert.ToDouble(Comprobante.Total);
            c.Iva = Convert.ToDouble(Comprobante.Impuestos.Traslados.Where(t => t.Impuesto == "002").Sum(t => t.Importe));
            c.EmisorRFC = Comprobante.Emisor.Rfc;
            c.EmisorRazonSocial = Comprobante.Emisor.Nombre;
            c.ReceptorRFC = Comprobante.Receptor.Rfc;
            c.ReceptorRazonSocial = Comprobante.Receptor.Nombre;
            c.ReceptorResidenciafiscal = Comprobante.Receptor.ResidenciaFiscal;
            c.ReceptorNumregidtrib = Comprobante.Receptor.NumRegIdTrib;
            c.ReceptorUsoCFDI = Comprobante.Receptor.UsoCFDI;
            if (Comprobante.CfdiRelacionados != null)
            {
                c.CfdiRelacionadoTipoRelacion = Comprobante.CfdiRelacionados.TipoRelacion;
                c.CfdiRelacionadoUUID = string.Join(",", Comprobante.CfdiRelacionados.CfdiRelacionado.Select(r => r.UUID));
            }
            SetTimbre(c, Comprobante.Complemento == null ? null : Comprobante.Complemento.Any);
            c.Detalle = new List<CLS_gComprobanteDetalleInfo>();
            foreach (cfdv33.ComprobanteConcepto concepto in Comprobante.Conceptos)
            {
                CLS_gComprobanteDetalleInfo detalle = new CLS_gComprobanteDetalleInfo
                {
                    NoIdentificacion = concepto.NoIdentificacion,
                    Descripcion = concepto.Descripcion,
                    Unidad = concepto.Unidad,
                    Cantidad = Convert.ToDouble(concepto.Cantidad),
                    valorUnitario = Convert.ToDouble(concepto.ValorUnitario),
                    Importe = Convert.ToDouble(concepto.Importe),
                    ClaveProdServ = concepto.ClaveProdServ,
                    ClaveUnidad = concepto.ClaveUnidad,
                    DescuentoC = concepto.Descuento
                };
                if (concepto.Impuestos != null)
                {
                    foreach (var t in concepto.Impuestos.Traslados)
                    {
                        detalle.Impuesto.Add(new CLS_ImpuestoProducto_Info { Tipo = "Traslado", Base = t.Base, Impuesto = t.Impuesto, TipoFactor = t.TipoFactor, TasaOCuota = t.TasaOCuota, Importe = t.Importe });
                        detalle.Tras_Base = t.Base; detalle.Tras_Impuesto = t.Impuesto; detalle.Tras_TipoFactor = t.TipoFactor;
                        detalle.Tras_TasaoCuota = t.TasaOCuota; detalle.Tras_Importe = t.Importe;
                        if (t.Impuesto == "002") detalle.Tras_Iva += t.Importe;
                        if (t.Impuesto == "003") detalle.Tras_IEPS += t.Importe;
                    }
                    foreach (var r in concepto.Impuestos.Retenciones)
                    {
                        detalle.Impuesto.Add(new CLS_ImpuestoProducto_Info { Tipo = "Retencion", Base = r.Base, Impuesto = r.Impuesto, TipoFactor = r.TipoFactor, TasaOCuota = r.TasaOCuota, Importe = r.Importe });
                        detalle.Ret_Base = r.Base; detalle.Ret_Impuesto = r.Impuesto; detalle.Ret_TipoFactor = r.TipoFactor;
                        detalle.Ret_TasaoCuota = r.TasaOCuota; detalle.Ret_Importe = r.Importe;
                    }
                }
                c.Detalle.Add(detalle);
            }
            return c;
        }

        /// <summary>Datos del timbre fiscal digital (UUID, fecha de timbrado, sellos, certificado del SAT).</summary>
        private static void SetTimbre(CLS_gComprobanteInfo c, List<XmlElement> complementos)
        {
            XmlElement tfd = complementos == null ? null : complementos.FirstOrDefault(e => e.LocalName == "TimbreFiscalDigital");
            if (tfd == null) return;
            c.UUID = tfd.GetAttribute("UUID");
            DateTime fecha;
            if (DateTime.TryParse(tfd.GetAttribute("FechaTimbrado"), CultureInfo.InvariantCulture, DateTimeStyles.None, out fecha)) c.FechaTimbrado = fecha;
            c.NoCertificadoSAT = tfd.GetAttribute("noCertificadoSAT") + tfd.GetAttribute("NoCertificadoSAT");
            c.SelloCFD = tfd.GetAttribute("selloCFD") + tfd.GetAttribute("SelloCFD");
            c.SelloSAT = tfd.GetAttribute("selloSAT") + tfd.GetAttribute("SelloSAT");
        }

        private static double ToDouble(string value)
        {
            double result;
            return double.TryParse(value, NumberStyles.Any, CultureInfo.InvariantCulture, out result) ? result : 0;
        }

        #endregion
    }
}
