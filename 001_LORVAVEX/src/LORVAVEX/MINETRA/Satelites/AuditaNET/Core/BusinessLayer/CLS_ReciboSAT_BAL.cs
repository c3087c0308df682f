using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml;
using System.Xml.Linq;
using System.Xml.Serialization;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using cfdv3_2 = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2;
using Nomina12 = CFDLib.Entities.Complementos.Nomina12;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// Recibos de nómina del SAT: lee el complemento de nómina (1.1 o 1.2) de un CFDI y lo entrega como entidades
    /// o como renglones del libro gRecibosSAT (un renglón por percepción, deducción, otro pago, incapacidad u horas extra,
    /// con los datos del recibo repetidos en cada uno).
    /// </summary>
    public class CLS_ReciboSAT_BAL
    {
        public const string BookName = "gRecibosSAT";
        public const string Nomina12Namespace = "http://www.sat.gob.mx/nomina12";
        public const string Nomina11Namespace = "http://www.sat.gob.mx/nomina";
        /// <summary>Reporte del formato de impresión de los recibos (el que abre el botón de nómina): el procedimiento RPT_USP_GetReciboNomina.</summary>
        public const string FormatPrintName = "eBook_SAT_Recibo_Nomina";

        #region Entidades

        /// <summary>Los complementos de nómina 1.2 del comprobante (de su Complemento o, si no lo trae, del XML leído en ds).</summary>
        public List<Nomina12.NominaEntity> CreateNomina12Object3_3_List(DataSet ds, object comprobante)
        {
            List<XElement> nodes = NominaNodes(ComplementNodes(comprobante), Nomina12Namespace);
            if (nodes.Count == 0 && ds != null)
            {
                nodes = NominaNodes(XDocument.Parse(ds.GetXml()).Descendants(), Nomina12Namespace);
            }
            XmlSerializer serializer = new XmlSerializer(typeof(Nomina12.NominaEntity));
            return nodes.Select(n => (Nomina12.NominaEntity)Deserialize(serializer, n)).ToList();
        }

        /// <summary>El primer complemento de nómina 1.2 del comprobante (null si no trae ninguno).</summary>
        public Nomina12.NominaEntity CreateNomina12Object3_3(DataSet ds, object comprobante)
        {
            return CreateNomina12Object3_3_List(ds, comprobante).FirstOrDefault();
        }

        /// <summary>Los complementos de nómina 1.1 del archivo XML (o del Complemento del comprobante).</summary>
        public List<CFDLib.Entities.NominaEntity> CreateNominaObject_List(string xmlPath, object comprobante)
        {
            List<XElement> nodes = NominaNodes(ComplementNodes(comprobante), Nomina11Namespace);
            if (nodes.Count == 0 && !string.IsNullOrEmpty(xmlPath) && File.Exists(xmlPath))
            {
                nodes = NominaNodes(XDocument.Load(xmlPath).Descendants(), Nomina11Namespace);
            }
            XmlSerializer serializer = new XmlSerializer(typeof(CFDLib.Entities.NominaEntity), new XmlRootAttribute("Nomina") { Namespace = Nomina11Namespace });
            return nodes.Select(n => (CFDLib.Entities.NominaEntity)Deserialize(serializer, n)).ToList();
        }

        #endregion

        #region Libro gRecibosSAT

        /// <summary>Un dataset del libro gRecibosSAT por cada complemento de nómina 1.2 del archivo.</summary>
        public List<CLS_BookDataset> GetNomina12BookDataSet_List(string xmlPath, cfdv3_2.Comprobante comprobante, string uuid)
        {
            return ToBookDatasets(GetNominaTables(xmlPath, comprobante, uuid, Nomina12Namespace));
        }

        /// <summary>Un dataset del libro gRecibosSAT por cada complemento de nómina 1.1 del archivo.</summary>
        public List<CLS_BookDataset> GetNominaBookDataSet_List(string xmlPath, cfdv3_2.Comprobante comprobante, string uuid)
        {
            return ToBookDatasets(GetNominaTables(xmlPath, comprobante, uuid, Nomina11Namespace));
        }

        /// <summary>
        /// Identificador del formato de impresión de los recibos en el libro de reportes; si no existe, lo da de alta.
        /// </summary>
        public int GetOrCreateDefaultFormatPrint()
        {
            CLS_ReportBAL reports = new CLS_ReportBAL();
            CLS_ReportInfo format = reports.GetReport(FormatPrintName);
            if (format != null && format.Id > 0)
                return format.Id;
            return reports.Save(new CLS_ReportInfo { Name = FormatPrintName, Description = "Formato de impresión de los recibos de nómina del SAT",
                ReportType = CLS_ReportInfo.eReportType.COMPROBANTE, SQLStatement = "RPT_USP_GetReciboNomina" }, null);
        }

        private static List<CLS_BookDataset> ToBookDatasets(List<DataTable> tables)
        {
            List<CLS_BookDataset> books = new List<CLS_BookDataset>();
            foreach (DataTable table in tables)
            {
                // Sin renglones (filtro 1 = 0): sólo el esquema del libro, que se llena con los renglones del recibo.
                CLS_BookDataset book = new CLS_BookDataset(BookName, "1 = 0");
                foreach (DataRow source in table.Rows)
                {
                    DataRow row = book.HeaderTable.NewRow();
                    foreach (DataColumn column in table.Columns)
                    {
                        if (book.HeaderTable.Columns.Contains(column.ColumnName) && source[column] != DBNull.Value)
                        {
                            row[column.ColumnName] = source[column];
                        }
                    }
                    book.HeaderTable.Rows.Add(row);
                }
                books.Add(book);
            }
            return books;
        }

        /// <summary>
        /// Los renglones de cada complemento de nómina (namespace nomina12 o nomina) del archivo, con las columnas del libro gRecibosSAT.
        /// Cada tabla tiene al menos un renglón con los datos del recibo.
        /// </summary>
        public static List<DataTable> GetNominaTables(string xmlPath, cfdv3_2.Comprobante comprobante, string uuid, string nominaNamespace)
        {
            List<XElement> nodes = NominaNodes(XDocument.Load(xmlPath).Descendants(), nominaNamespace);
            List<DataTable> tables = new List<DataTable>();
            foreach (XElement nomina in nodes)
            {
                DataTable table = NewNominaTable();
                Dictionary<string, object> header = HeaderValues(nomina, comprobante, uuid);

                foreach (XElement percepcion in Children(nomina, "Percepciones", "Percepcion"))
                {
                    Dictionary<string, object> line = new Dictionary<string, object>
                    {
                        ["TipoMovimientoSAT"] = "Percepcion",
                        ["TipoPercepcion_DeduccionSAT"] = Attr(percepcion, "TipoPercepcion"),
                        ["ClaveSAT"] = Attr(percepcion, "Clave"),
                        ["ConceptoSAT"] = Attr(percepcion, "Concepto"),
                        ["ImporteGravadoSAT"] = Dec(percepcion, "ImporteGravado"),
                        ["ImporteExentoSAT"] = Dec(percepcion, "ImporteExento"),
                    };
                    XElement acciones = percepcion.Elements().FirstOrDefault(e => e.Name.LocalName == "AccionesOTitulos");
                    if (acciones != null)
                    {
                        line["AccionValorMercadoSAT"] = Dec(acciones, "ValorMercado");
                        line["AccionPrecioAlOtorgarseSAT"] = Dec(acciones, "PrecioAlOtorgarse");
                    }
                    XElement horas = percepcion.Elements().FirstOrDefault(e => e.Name.LocalName == "HorasExtra");
                    if (horas != null)
                    {
                        SetHorasExtra(line, horas);
                    }
                    AddRow(table, header, line);
                }

                XElement percepciones = nomina.Elements().FirstOrDefault(e => e.Name.LocalName == "Percepciones");
                XElement jubilacion = percepciones?.Elements().FirstOrDefault(e => e.Name.LocalName == "JubilacionPensionRetiro");
                if (jubilacion != null)
                {
                    AddRow(table, header, new Dictionary<string, object>
                    {
                        ["TipoMovimientoSAT"] = "JubilacionPensionRetiro",
                        ["JubTotalPagadoSAT"] = Dec(jubilacion, "TotalUnaExhibicion"),
                        ["JubTotalParcialidadSAT"] = Dec(jubilacion, "TotalParcialidad"),
                        ["JubMontoDiarioSAT"] = Dec(jubilacion, "MontoDiario"),
                        ["JubIngresoAcumulableSAT"] = Dec(jubilacion, "IngresoAcumulable"),
                        ["JubIngresoNoAcumulableSAT"] = Dec(jubilacion, "IngresoNoAcumulable"),
                    });
                }
                XElement separacion = percepciones?.Elements().FirstOrDefault(e => e.Name.LocalName == "SeparacionIndemnizacion");
                if (separacion != null)
                {
                    AddRow(table, header, new Dictionary<string, object>
                    {
                        ["TipoMovimientoSAT"] = "SeparacionIndemnizacion",
                        ["SepTotalPagadoSAT"] = Dec(separacion, "TotalPagado"),
                        ["SepNumAniosServicioSAT"] = Attr(separacion, "NumAñosServicio"),
                        ["SepUltimoSueldoMensOrdSAT"] = Dec(separacion, "UltimoSueldoMensOrd"),
                        ["SepIngresoAcumulableSAT"] = Dec(separacion, "IngresoAcumulable"),
                        ["SepIngresoNoAcumulableSAT"] = Dec(separacion, "IngresoNoAcumulable"),
                    });
                }

                foreach (XElement deduccion in Children(nomina, "Deducciones", "Deduccion"))
                {
                    object importe = Dec(deduccion, "Importe");
                    if (importe == DBNull.Value)
                    {
                        // Nómina 1.1: la deducción trae importe gravado y exento.
                        decimal gravado = ToDecimal(Attr(deduccion, "ImporteGravado")), exento = ToDecimal(Attr(deduccion, "ImporteExento"));
                        importe = gravado + exento;
                    }
                    AddRow(table, header, new Dictionary<string, object>
                    {
                        ["TipoMovimientoSAT"] = "Deduccion",
                        ["TipoPercepcion_DeduccionSAT"] = Attr(deduccion, "TipoDeduccion"),
                        ["ClaveSAT"] = Attr(deduccion, "Clave"),
                        ["ConceptoSAT"] = Attr(deduccion, "Concepto"),
                        ["DeduccionImporteSAT"] = importe,
                        ["ImporteGravadoSAT"] = Dec(deduccion, "ImporteGravado"),
                        ["ImporteExentoSAT"] = Dec(deduccion, "ImporteExento"),
                    });
                }

                foreach (XElement otroPago in Children(nomina, "OtrosPagos", "OtroPago"))
                {
                    Dictionary<string, object> line = new Dictionary<string, object>
                    {
                        ["TipoMovimientoSAT"] = "OtroPago",
                        ["TipoOtroPagoSAT"] = Attr(otroPago, "TipoOtroPago"),
                        ["OtroPagoClaveSAT"] = Attr(otroPago, "Clave"),
                        ["OtroPagoConceptoSAT"] = Attr(otroPago, "Concepto"),
                        ["OtroPagoImporteSAT"] = Dec(otroPago, "Importe"),
                    };
                    XElement subsidio = otroPago.Elements().FirstOrDefault(e => e.Name.LocalName == "SubsidioAlEmpleo");
                    if (subsidio != null)
                    {
                        line["OtroPagoSubsidioCausadoSAT"] = Dec(subsidio, "SubsidioCausado");
                    }
                    XElement compensacion = otroPago.Elements().FirstOrDefault(e => e.Name.LocalName == "CompensacionSaldosAFavor");
                    if (compensacion != null)
                    {
                        line["CompensacionSaldoAFavorSAT"] = Dec(compensacion, "SaldoAFavor");
                        line["CompensacionAnioSAT"] = Attr(compensacion, "Año");
                        line["CompensacionRemanenteSalFavSAT"] = Dec(compensacion, "RemanenteSalFav");
                    }
                    AddRow(table, header, line);
                }

                foreach (XElement incapacidad in Children(nomina, "Incapacidades", "Incapacidad"))
                {
                    AddRow(table, header, new Dictionary<string, object>
                    {
                        ["TipoMovimientoSAT"] = "Incapacidad",
                        ["DiasIncapacidadSAT"] = Attr(incapacidad, "DiasIncapacidad"),
                        ["TipoIncapacidadSAT"] = Attr(incapacidad, "TipoIncapacidad"),
                        ["ImporteMonetarioSAT"] = Dec(incapacidad, "ImporteMonetario"),
                        ["DescuentoIncapacidadSAT"] = Dec(incapacidad, "Descuento"),
                    });
                }

                // Nómina 1.1: las horas extra van en su propio nodo HorasExtras.
                foreach (XElement horas in Children(nomina, "HorasExtras", "HorasExtra"))
                {
                    Dictionary<string, object> line = new Dictionary<string, object> { ["TipoMovimientoSAT"] = "HorasExtra" };
                    SetHorasExtra(line, horas);
                    AddRow(table, header, line);
                }

                if (table.Rows.Count == 0)
                {
                    AddRow(table, header, new Dictionary<string, object>());
                }
                tables.Add(table);
            }
            return tables;
        }

        private static void SetHorasExtra(Dictionary<string, object> line, XElement horas)
        {
            line["DiasHorasExtraSAT"] = Attr(horas, "Dias");
            line["TipoHorasExtraSAT"] = Attr(horas, "TipoHoras");
            line["HorasExtraSAT"] = Attr(horas, "HorasExtra");
            line["ImportePagadoHorasExtraSAT"] = Dec(horas, "ImportePagado");
        }

        /// <summary>Los datos del recibo (comprobante, emisor, receptor y nómina) que se repiten en cada renglón.</summary>
        private static Dictionary<string, object> HeaderValues(XElement nomina, cfdv3_2.Comprobante comprobante, string uuid)
        {
            XElement emisor = nomina.Elements().FirstOrDefault(e => e.Name.LocalName == "Emisor");
            XElement receptor = nomina.Elements().FirstOrDefault(e => e.Name.LocalName == "Receptor");
            XElement entidad = emisor?.Elements().FirstOrDefault(e => e.Name.LocalName == "EntidadSNCF");
            XElement subcontratacion = receptor?.Elements().FirstOrDefault(e => e.Name.LocalName == "SubContratacion");
            // En la nómina 1.1 los datos del emisor y del receptor son atributos del nodo Nomina.
            XElement emp = emisor ?? nomina;
            XElement rec = receptor ?? nomina;
            string cuenta = Attr(rec, "CuentaBancaria") as string ?? string.Empty;
            string clabe = Attr(rec, "CLABE") as string ?? (cuenta.Length == 18 ? cuenta : null);

            Dictionary<string, object> values = new Dictionary<string, object>
            {
                ["ClaveNominaSAT"] = (uuid ?? string.Empty).Replace("-", ""),
                ["VersionSAT"] = Attr(nomina, "Version"),
                ["TipoNominaSAT"] = Attr(nomina, "TipoNomina"),
                ["FechaPagoSAT"] = Date(nomina, "FechaPago"),
                ["FechaInicialPagoSAT"] = Date(nomina, "FechaInicialPago"),
                ["FechaFinalPagoSAT"] = Date(nomina, "FechaFinalPago"),
                ["NumDiasPagadosSAT"] = Dec(nomina, "NumDiasPagados"),
                ["EmisorCurpSAT"] = emisor != null ? Attr(emisor, "Curp") : DBNull.Value,
                ["RegistroPatronalSAT"] = Attr(emp, "RegistroPatronal"),
                ["RfcPatronOrigenSAT"] = emisor != null ? Attr(emisor, "RfcPatronOrigen") : DBNull.Value,
                ["OrigenRecursoSAT"] = entidad != null ? Attr(entidad, "OrigenRecurso") : DBNull.Value,
                ["MontoRecursoPropioSAT"] = entidad != null ? Dec(entidad, "MontoRecursoPropio") : DBNull.Value,
                ["CURPSAT"] = Attr(rec, "Curp", "CURP"),
                ["NumSeguridadSocialSAT"] = Attr(rec, "NumSeguridadSocial"),
                ["FechaInicioRelLaboralSAT"] = Date(rec, "FechaInicioRelLaboral"),
                ["AntiguedadSAT"] = Attr(rec, "Antigüedad", "Antiguedad"),
                ["TipoContratoSAT"] = Attr(rec, "TipoContrato"),
                ["SindicalizadoSAT"] = Attr(rec, "Sindicalizado"),
                ["TipoJornadaSAT"] = Attr(rec, "TipoJornada"),
                ["TipoRegimenSAT"] = Attr(rec, "TipoRegimen"),
                ["NumEmpleadoSAT"] = Attr(rec, "NumEmpleado"),
                ["DepartamentoSAT"] = Attr(rec, "Departamento"),
                ["PuestoSAT"] = Attr(rec, "Puesto"),
                ["RiesgoPuestoSAT"] = Attr(rec, "RiesgoPuesto"),
                ["PeriodicidadPagoSAT"] = Attr(rec, "PeriodicidadPago"),
                ["BancoSAT"] = Attr(rec, "Banco"),
                ["CuentaBancariaSAT"] = cuenta.Length > 0 ? (object)cuenta : DBNull.Value,
                ["CLABESAT"] = (object)clabe ?? DBNull.Value,
                ["SalarioBaseCotAporSAT"] = Dec(rec, "SalarioBaseCotApor"),
                ["SalarioDiarioIntegradoSAT"] = Dec(rec, "SalarioDiarioIntegrado"),
                ["ClaveEntFedSAT"] = Attr(rec, "ClaveEntFed"),
                ["SubRFCLaboraSAT"] = subcontratacion != null ? Attr(subcontratacion, "RfcLabora") : DBNull.Value,
                ["SubPorcentajeTiempoSAT"] = subcontratacion != null ? Dec(subcontratacion, "PorcentajeTiempo") : DBNull.Value,
                ["ProcesadoSAT"] = false,
                ["IsCanceledSAT"] = false,
                ["IsInZalrevikSAT"] = false,
            };

            if (comprobante != null)
            {
                values["RFCSAT"] = Value(comprobante.Receptor?.rfc);
                values["RazonSocialSAT"] = Value(comprobante.Receptor?.nombre);
                values["SerieSAT"] = Value(comprobante.serie);
                values["FolioSAT"] = Value(comprobante.folio);
                values["Series_FoliosSAT"] = Value((comprobante.serie ?? string.Empty) + (comprobante.folio ?? string.Empty));
                values["MonedaSAT"] = Value(comprobante.Moneda);
                values["TipodeCambioSAT"] = Value(comprobante.TipoCambio);
                values["MetodoPagoSAT"] = Value(comprobante.metodoDePago);
                values["FormaPagoSAT"] = Value(comprobante.formaDePago);
                values["CondicionesDePagoSAT"] = Value(comprobante.condicionesDePago);
                values["SubtotalSAT"] = comprobante.subTotal;
                values["TotalSAT"] = comprobante.total;
                values["ConceptoPagoSAT"] = comprobante.Conceptos != null && comprobante.Conceptos.Count > 0 ? Value(comprobante.Conceptos[0].descripcion) : DBNull.Value;
                cfdv3_2.t_Ubicacion domicilio = comprobante.Receptor?.Domicilio;
                if (domicilio != null)
                {
                    values["CalleSAT"] = Value(domicilio.calle);
                    values["NoExteriorSAT"] = Value(domicilio.noExterior);
                    values["NoInteriorSAT"] = Value(domicilio.noInterior);
                    values["ColoniaSAT"] = Value(domicilio.colonia);
                    values["LocalidadSAT"] = Value(domicilio.localidad);
                    values["ReferenciaSAT"] = Value(domicilio.referencia);
                    values["MunicipioSAT"] = Value(domicilio.municipio);
                    values["EstadoSAT"] = Value(domicilio.estado);
                    values["PaisSAT"] = Value(domicilio.pais);
                    values["CodigoPostalSAT"] = Value(domicilio.codigoPostal);
                }
            }
            return values;
        }

        /// <summary>Las columnas del libro gRecibosSAT que llena este recibo.</summary>
        private static readonly string[] DateColumns = { "FechaPagoSAT", "FechaInicialPagoSAT", "FechaFinalPagoSAT", "FechaInicioRelLaboralSAT" };
        private static readonly string[] DecimalColumns =
        {
            "NumDiasPagadosSAT", "MontoRecursoPropioSAT", "SalarioBaseCotAporSAT", "SalarioDiarioIntegradoSAT", "SubPorcentajeTiempoSAT",
            "SubtotalSAT", "TotalSAT", "ImporteGravadoSAT", "ImporteExentoSAT", "AccionValorMercadoSAT", "AccionPrecioAlOtorgarseSAT",
            "ImportePagadoHorasExtraSAT", "JubTotalPagadoSAT", "JubTotalParcialidadSAT", "JubMontoDiarioSAT", "JubIngresoAcumulableSAT",
            "JubIngresoNoAcumulableSAT", "SepTotalPagadoSAT", "SepUltimoSueldoMensOrdSAT", "SepIngresoAcumulableSAT", "SepIngresoNoAcumulableSAT",
            "DeduccionImporteSAT", "OtroPagoImporteSAT", "OtroPagoSubsidioCausadoSAT", "CompensacionSaldoAFavorSAT", "CompensacionRemanenteSalFavSAT",
            "ImporteMonetarioSAT", "DescuentoIncapacidadSAT"
        };
        private static readonly string[] BooleanColumns = { "ProcesadoSAT", "IsCanceledSAT", "IsInZalrevikSAT" };
        private static readonly string[] TextColumns =
        {
            "ClaveNominaSAT", "VersionSAT", "TipoNominaSAT", "EmisorCurpSAT", "RegistroPatronalSAT", "RfcPatronOrigenSAT", "OrigenRecursoSAT",
            "CURPSAT", "NumSeguridadSocialSAT", "AntiguedadSAT", "TipoContratoSAT", "SindicalizadoSAT", "TipoJornadaSAT", "TipoRegimenSAT",
            "NumEmpleadoSAT", "DepartamentoSAT", "PuestoSAT", "RiesgoPuestoSAT", "PeriodicidadPagoSAT", "BancoSAT", "CuentaBancariaSAT", "CLABESAT",
            "ClaveEntFedSAT", "SubRFCLaboraSAT", "RFCSAT", "RazonSocialSAT", "SerieSAT", "FolioSAT", "Series_FoliosSAT", "MonedaSAT", "TipodeCambioSAT",
            "MetodoPagoSAT", "FormaPagoSAT", "CondicionesDePagoSAT", "ConceptoPagoSAT", "CalleSAT", "NoExteriorSAT", "NoInteriorSAT", "ColoniaSAT",
            "LocalidadSAT", "ReferenciaSAT", "MunicipioSAT", "EstadoSAT", "PaisSAT", "CodigoPostalSAT", "TipoMovimientoSAT",
            "TipoPercepcion_DeduccionSAT", "ClaveSAT", "ConceptoSAT", "DiasHorasExtraSAT", "TipoHorasExtraSAT", "HorasExtraSAT",
            "SepNumAniosServicioSAT", "TipoOtroPagoSAT", "OtroPagoClaveSAT", "OtroPagoConceptoSAT", "CompensacionAnioSAT", "DiasIncapacidadSAT",
            "TipoIncapacidadSAT"
        };

        private static DataTable NewNominaTable()
        {
            DataTable table = new DataTable(BookName);
            foreach (string c in TextColumns) table.Columns.Add(c, typeof(string));
            foreach (string c in DateColumns) table.Columns.Add(c, typeof(DateTime));
            foreach (string c in DecimalColumns) table.Columns.Add(c, typeof(decimal));
            foreach (string c in BooleanColumns) table.Columns.Add(c, typeof(bool));
            return table;
        }

        private static void AddRow(DataTable table, Dictionary<string, object> header, Dictionary<string, object> line)
        {
            DataRow row = table.NewRow();
            foreach (KeyValuePair<string, object> value in header.Concat(line))
            {
                if (table.Columns.Contains(value.Key))
                {
                    row[value.Key] = value.Value ?? DBNull.Value;
                }
            }
            table.Rows.Add(row);
        }

        #endregion

        #region XML

        /// <summary>Los nodos del Complemento (Any) de un comprobante de cualquier versión, leídos por reflexión.</summary>
        private static IEnumerable<XElement> ComplementNodes(object comprobante)
        {
            object complemento = comprobante?.GetType().GetProperty("Complemento")?.GetValue(comprobante, null);
            object any = complemento?.GetType().GetProperty("Any")?.GetValue(complemento, null);
            if (any is IEnumerable elements)
            {
                foreach (XmlElement element in elements.OfType<XmlElement>())
                {
                    XElement x = XElement.Parse(element.OuterXml);
                    yield return x;
                    foreach (XElement d in x.Descendants()) yield return d;
                }
            }
        }

        private static List<XElement> NominaNodes(IEnumerable<XElement> elements, string nominaNamespace)
        {
            return elements.Where(e => e.Name.LocalName == "Nomina" && e.Name.NamespaceName == nominaNamespace).ToList();
        }

        private static IEnumerable<XElement> Children(XElement nomina, string group, string item)
        {
            return nomina.Elements().Where(e => e.Name.LocalName == group).SelectMany(g => g.Elements().Where(e => e.Name.LocalName == item));
        }

        private static object Deserialize(XmlSerializer serializer, XElement node)
        {
            using (XmlReader reader = node.CreateReader())
            {
                return serializer.Deserialize(reader);
            }
        }

        private static object Attr(XElement e, params string[] names)
        {
            foreach (string name in names)
            {
                XAttribute a = e.Attributes().FirstOrDefault(x => x.Name.LocalName == name);
                if (a != null && a.Value.Length > 0) return a.Value.Trim();
            }
            return DBNull.Value;
        }

        private static object Dec(XElement e, string name)
        {
            object value = Attr(e, name);
            decimal d;
            return value is string s && decimal.TryParse(s, NumberStyles.Number, CultureInfo.InvariantCulture, out d) ? (object)d : DBNull.Value;
        }

        private static object Date(XElement e, string name)
        {
            object value = Attr(e, name);
            DateTime d;
            return value is string s && DateTime.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.None, out d) ? (object)d : DBNull.Value;
        }

        private static decimal ToDecimal(object value)
        {
            decimal d;
            return value is string s && decimal.TryParse(s, NumberStyles.Number, CultureInfo.InvariantCulture, out d) ? d : 0m;
        }

        private static object Value(string s)
        {
            return string.IsNullOrEmpty(s) ? DBNull.Value : (object)s;
        }

        #endregion
    }
}
