using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion;
using LORVAVEX.PROCNASA;
using LORVAVEX.PROCNASA.DataAccess;
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    public partial class CLS_ImportarCFDISATv2
    {
        /// <summary>
        /// Importa un grupo de XML del SAT: arma el DataSet de importación (CLS_SchemaTables), borra antes los UUID
        /// a sobreescribir y copia los books origen a sus books destino. Devuelve el resumen de los comprobantes importados.
        /// </summary>
        private DataTable ImportDataSetFromXMLsBySAT(List<string> XmlFiles)
        {
            DataSet dsImport = GetDataSetFromXMLs(XmlFiles, GLOBAL.gUsuario?.Login ?? string.Empty);
            DataTable maestra = dsImport.Tables[CLS_SchemaTables.Name.gMaestra];

            bool sobreescribir = WSSolicitudInfo != null && WSSolicitudInfo.Overwrite;
            if (sobreescribir)
            {
                fakeEncabezado = CLS_SchemaTables.UUIDExistentes();
                foreach (DataRow row in maestra.Rows)
                {
                    fakeEncabezado.Rows.Add(row["Numero"], row["UUID"]);
                }
            }

            MssgByXML = string.Join(Environment.NewLine, dsImport.Tables[CLS_SchemaTables.Name.FailImportXml].Rows.Cast<DataRow>()
                .Select(r => string.Format("{0}: {1}", r["Folio"], r["CausaError"])));

            SetColumnsBooksOrigen(dsImport);
            ImportarDataSet(dsImport, sobreescribir, _ConnectionString);

            ProgressImport += XmlFiles.Count;
            dtImported = maestra;
            return dsImport.Tables[CLS_SchemaTables.Name.ResumeImport];
        }

        /// <summary>
        /// Arma el DataSet de importación (CLS_SchemaTables.StructureGenericDataset) con los CFDI de los archivos:
        /// un renglón de gMaestra y de gComprobanteENC por comprobante, uno de gComprobanteDET por concepto y uno por
        /// impuesto trasladado o retenido. La columna Importacion liga cada renglón con su comprobante (1, 2...) y
        /// Numero es el consecutivo de cada tabla, que la importación recorre a los folios del book destino.
        /// Un archivo que no es un CFDI timbrado queda en FailImport; los importados, en ResumenImport.
        /// </summary>
        public static DataSet GetDataSetFromXMLs(List<string> XmlFiles, string Usuario)
        {
            DataSet dsImport = CLS_SchemaTables.StructureGenericDataset();
            DataTable maestra = dsImport.Tables[CLS_SchemaTables.Name.gMaestra];
            DataTable encabezado = dsImport.Tables[CLS_SchemaTables.Name.gComprobanteENC];
            DataTable detalle = dsImport.Tables[CLS_SchemaTables.Name.gComprobanteDET];
            DataTable traslados = dsImport.Tables[CLS_SchemaTables.Name.ImpuestosTraslados];
            DataTable retenciones = dsImport.Tables[CLS_SchemaTables.Name.ImpuestosRetenciones];
            DataTable fallidos = dsImport.Tables[CLS_SchemaTables.Name.FailImportXml];
            DataTable resumen = dsImport.Tables[CLS_SchemaTables.Name.ResumeImport];
            DateTime ahora = DateTime.Now;

            foreach (string xmlFile in XmlFiles)
            {
                XmlElement comprobante = null;
                XmlElement timbre = null;
                try
                {
                    XmlDocument xmlDoc = new XmlDocument();
                    xmlDoc.Load(xmlFile);
                    comprobante = xmlDoc.DocumentElement;
                    if (comprobante == null || comprobante.LocalName != "Comprobante")
                    {
                        throw new Exception("El archivo no es un CFDI.");
                    }
                    timbre = Descendants(comprobante, "TimbreFiscalDigital").FirstOrDefault();
                    if (timbre == null || string.IsNullOrWhiteSpace(Attr(timbre, "UUID")))
                    {
                        throw new Exception("El CFDI no tiene timbre fiscal digital.");
                    }

                    XmlElement emisor = Child(comprobante, "Emisor");
                    XmlElement receptor = Child(comprobante, "Receptor");
                    XmlElement impuestos = Child(comprobante, "Impuestos");
                    List<XmlElement> trasladosCfdi = impuestos == null ? new List<XmlElement>() : Descendants(impuestos, "Traslado").ToList();
                    List<XmlElement> retencionesCfdi = impuestos == null ? new List<XmlElement>() : Descendants(impuestos, "Retencion").ToList();
                    int importacion = maestra.Rows.Count + 1;
                    string uuid = Attr(timbre, "UUID").Trim().ToUpperInvariant();

                    List<DataRow> renglones = new List<DataRow>();
                    DataRow row = NewRow(maestra, importacion, importacion, Usuario, ahora);
                    Set(row, "Folio", Attr(comprobante, "Folio"));
                    Set(row, "UUID", uuid);
                    Set(row, "Comprobante", comprobante.OwnerDocument.OuterXml);
                    Set(row, "Serie", Attr(comprobante, "Serie"));
                    Set(row, "TipoComprobante", Attr(comprobante, "TipoDeComprobante"));
                    Set(row, "FormaPago", Attr(comprobante, "FormaPago", "FormaDePago"));
                    Set(row, "MetodoPago", Attr(comprobante, "MetodoPago", "MetodoDePago"));
                    Set(row, "Moneda", Attr(comprobante, "Moneda"));
                    Set(row, "TipoCambio", Attr(comprobante, "TipoCambio"));
                    Set(row, "LugarExpedicion", Attr(comprobante, "LugarExpedicion"));
                    Set(row, "CondicionesPago", Attr(comprobante, "CondicionesDePago"));
                    Set(row, "CuentaPago", Attr(comprobante, "NumCtaPago"));
                    Set(row, "RFCemisor", Attr(emisor, "Rfc"));
                    Set(row, "NombreEmisor", Attr(emisor, "Nombre"));
                    Set(row, "RegimenFiscal", Attr(emisor, "RegimenFiscal"));
                    Set(row, "RFCReceptor", Attr(receptor, "Rfc"));
                    Set(row, "NombreReceptor", Attr(receptor, "Nombre"));
                    Set(row, "ResidenciaFiscalReceptor", Attr(receptor, "ResidenciaFiscal"));
                    Set(row, "UsoCFDI", Attr(receptor, "UsoCFDI"));
                    Set(row, "RFCProvCertif", Attr(timbre, "RfcProvCertif"));
                    Set(row, "SelloCFDI", Attr(comprobante, "Sello"));
                    Set(row, "SelloSAT", Attr(timbre, "SelloSAT"));
                    Set(row, "CFDI_Cert", Attr(comprobante, "Certificado"));
                    Set(row, "CFDI_NoCertificado", Attr(comprobante, "NoCertificado"));
                    Set(row, "TimbreFiscal_NoCertificado", Attr(timbre, "NoCertificadoSAT"));
                    Set(row, "FechaEmision", Date(Attr(comprobante, "Fecha")));
                    Set(row, "FechaCertificacion", Date(Attr(timbre, "FechaTimbrado")));
                    Set(row, "Descargado", true);
                    Set(row, "SubTotal", Number(Attr(comprobante, "SubTotal")));
                    Set(row, "Descuento", Number(Attr(comprobante, "Descuento")));
                    Set(row, "TotalImpTrasladados", Number(Attr(impuestos, "TotalImpuestosTrasladados")));
                    Set(row, "TotalImpRetenidos", Number(Attr(impuestos, "TotalImpuestosRetenidos")));
                    Set(row, "Total", Number(Attr(comprobante, "Total")));
                    foreach (var impuesto in new[] { "IVA", "IEPS", "ISR" })
                    {
                        Set(row, "TotalTransferido" + impuesto, trasladosCfdi.Where(t => TaxName(Attr(t, "Impuesto")) == impuesto).Sum(t => Number(Attr(t, "Importe"))));
                        Set(row, "TotalRetenido" + impuesto, retencionesCfdi.Where(t => TaxName(Attr(t, "Impuesto")) == impuesto).Sum(t => Number(Attr(t, "Importe"))));
                    }
                    renglones.Add(row);

                    row = NewRow(encabezado, importacion, importacion, Usuario, ahora);
                    Set(row, "RFCemisor", Attr(emisor, "Rfc"));
                    Set(row, "UsoCFDI", Attr(receptor, "UsoCFDI"));
                    Set(row, "Folio", Attr(comprobante, "Folio"));
                    Set(row, "Serie", Attr(comprobante, "Serie"));
                    Set(row, "Version", Attr(comprobante, "Version"));
                    Set(row, "Certificado", Attr(comprobante, "Certificado"));
                    Set(row, "NoCertificado", Attr(comprobante, "NoCertificado"));
                    Set(row, "RFCProvCertif", Attr(timbre, "RfcProvCertif"));
                    Set(row, "SelloCFDI", Attr(comprobante, "Sello"));
                    Set(row, "SelloSAT", Attr(timbre, "SelloSAT"));
                    Set(row, "Folio_Timbre", uuid);
                    Set(row, "RFCReceptor", Attr(receptor, "Rfc"));
                    Set(row, "MetodoPago", Attr(comprobante, "MetodoPago", "MetodoDePago"));
                    Set(row, "FormaPago", Attr(comprobante, "FormaPago", "FormaDePago"));
                    Set(row, "TipoComprobante", Attr(comprobante, "TipoDeComprobante"));
                    Set(row, "Moneda", Attr(comprobante, "Moneda"));
                    Set(row, "TipoCambio", Attr(comprobante, "TipoCambio"));
                    Set(row, "LugarExpedicion", Attr(comprobante, "LugarExpedicion"));
                    Set(row, "CondicionesPago", Attr(comprobante, "CondicionesDePago"));
                    Set(row, "NombreEmisor", Attr(emisor, "Nombre"));
                    Set(row, "NombreReceptor", Attr(receptor, "Nombre"));
                    Set(row, "RegimenFiscal", Attr(emisor, "RegimenFiscal"));
                    Set(row, "ResidenciaFiscalReceptor", Attr(receptor, "ResidenciaFiscal"));
                    Set(row, "NumRegIdTribReceptor", Attr(receptor, "NumRegIdTrib"));
                    Set(row, "FechaEmision", Date(Attr(comprobante, "Fecha")));
                    Set(row, "Subtotal", Number(Attr(comprobante, "SubTotal")));
                    Set(row, "Descuento", Number(Attr(comprobante, "Descuento")));
                    renglones.Add(row);

                    XmlElement conceptos = Child(comprobante, "Conceptos");
                    foreach (XmlElement concepto in conceptos == null ? new List<XmlElement>() : conceptos.ChildNodes.OfType<XmlElement>().Where(e => e.LocalName == "Concepto").ToList())
                    {
                        row = detalle.NewRow();
                        Set(row, "DET_Numero", detalle.Rows.Count + renglones.Count(r => r.Table == detalle) + 1);
                        Set(row, "Numero", importacion);
                        Set(row, "Importacion", importacion);
                        Set(row, "FechaRegistro", ahora);
                        Set(row, "Usuario", Usuario);
                        Set(row, "Estatus", true);
                        Set(row, "UnidadDET", Attr(concepto, "Unidad"));
                        Set(row, "Descripcion", Attr(concepto, "Descripcion"));
                        Set(row, "NoIdentificacion", Attr(concepto, "NoIdentificacion"));
                        Set(row, "ClaveProdServ", Attr(concepto, "ClaveProdServ"));
                        Set(row, "ClaveUnidad", Attr(concepto, "ClaveUnidad"));
                        Set(row, "CantidadDET", Number(Attr(concepto, "Cantidad")));
                        Set(row, "ValorUnitario", Number(Attr(concepto, "ValorUnitario")));
                        Set(row, "ImporteDET", Number(Attr(concepto, "Importe")));
                        Set(row, "Descuento", Number(Attr(concepto, "Descuento")));
                        renglones.Add(row);
                    }

                    foreach (XmlElement traslado in trasladosCfdi.Where(t => t.ParentNode.ParentNode == impuestos))
                    {
                        row = NewRow(traslados, traslados.Rows.Count + renglones.Count(r => r.Table == traslados) + 1, importacion, Usuario, ahora);
                        Set(row, "Impuesto", TaxName(Attr(traslado, "Impuesto")));
                        Set(row, "TipoFactor", Attr(traslado, "TipoFactor"));
                        Set(row, "TasaOCuota", Number(Attr(traslado, "TasaOCuota", "tasa")));
                        Set(row, "ImporteEfectivo", Number(Attr(traslado, "Importe")));
                        Set(row, "BaseEfectivo", Number(Attr(traslado, "Base")));
                        renglones.Add(row);
                    }

                    foreach (XmlElement retencion in retencionesCfdi.Where(t => t.ParentNode.ParentNode == impuestos))
                    {
                        row = NewRow(retenciones, retenciones.Rows.Count + renglones.Count(r => r.Table == retenciones) + 1, importacion, Usuario, ahora);
                        Set(row, "Impuesto", TaxName(Attr(retencion, "Impuesto")));
                        Set(row, "TasaOCuota", Number(Attr(retencion, "TasaOCuota")));
                        Set(row, "ImporteEfectivo", Number(Attr(retencion, "Importe")));
                        renglones.Add(row);
                    }

                    foreach (DataRow renglon in renglones)
                    {
                        renglon.Table.Rows.Add(renglon);
                    }
                    resumen.Rows.Add(Attr(comprobante, "Serie"), Attr(comprobante, "Fecha"), Attr(comprobante, "Folio"), uuid);
                }
                catch (Exception ex)
                {
                    DataRow fallido = NewRow(fallidos, fallidos.Rows.Count + 1, 0, Usuario, ahora);
                    Set(fallido, "Folio", Path.GetFileName(xmlFile));
                    Set(fallido, "Serie", Attr(comprobante, "Serie"));
                    Set(fallido, "UUID", Attr(timbre, "UUID"));
                    Set(fallido, "CausaError", ex.Message);
                    Set(fallido, "MetodoError", "ImportDataSetFromXMLsBySAT");
                    fallidos.Rows.Add(fallido);
                }
            }

            return dsImport;
        }

        #region Lectura del XML

        private static DataRow NewRow(DataTable Table, int Numero, int Importacion, string Usuario, DateTime Fecha)
        {
            DataRow row = Table.NewRow();
            Set(row, "Numero", Numero);
            Set(row, "Importacion", Importacion);
            Set(row, "FechaRegistro", Fecha);
            Set(row, "Usuario", Usuario);
            Set(row, "Estatus", true);
            return row;
        }

        private static void Set(DataRow Row, string Column, object Value)
        {
            if (Row.Table.Columns.Contains(Column))
            {
                Row[Column] = Value ?? DBNull.Value;
            }
        }

        private static XmlElement Child(XmlElement Parent, string Name)
        {
            return Parent.ChildNodes.OfType<XmlElement>().FirstOrDefault(e => e.LocalName == Name);
        }

        private static IEnumerable<XmlElement> Descendants(XmlElement Parent, string Name)
        {
            return Parent.GetElementsByTagName("*").OfType<XmlElement>().Where(e => e.LocalName == Name);
        }

        /// <summary>
        /// Valor del atributo sin distinguir mayúsculas (CFDI 3.2 los escribe en minúsculas); el primero de los nombres que exista.
        /// </summary>
        private static string Attr(XmlElement Element, params string[] Names)
        {
            if (Element == null)
            {
                return string.Empty;
            }
            foreach (string name in Names)
            {
                XmlAttribute attribute = Element.Attributes.OfType<XmlAttribute>().FirstOrDefault(a => string.Equals(a.LocalName, name, StringComparison.OrdinalIgnoreCase));
                if (attribute != null)
                {
                    return attribute.Value;
                }
            }
            return string.Empty;
        }

        private static double Number(string Value)
        {
            double number;
            return double.TryParse(Value, NumberStyles.Float, CultureInfo.InvariantCulture, out number) ? number : 0;
        }

        private static object Date(string Value)
        {
            DateTime date;
            return DateTime.TryParse(Value, CultureInfo.InvariantCulture, DateTimeStyles.None, out date) ? (object)date : DBNull.Value;
        }

        /// <summary>
        /// Nombre del impuesto: los CFDI 3.3 y 4.0 usan la clave del catálogo (001 ISR, 002 IVA, 003 IEPS), el 3.2 el nombre.
        /// </summary>
        private static string TaxName(string Impuesto)
        {
            switch (Impuesto)
            {
                case "001": return "ISR";
                case "002": return "IVA";
                case "003": return "IEPS";
                default: return Impuesto.ToUpperInvariant();
            }
        }

        #endregion
    }
}
