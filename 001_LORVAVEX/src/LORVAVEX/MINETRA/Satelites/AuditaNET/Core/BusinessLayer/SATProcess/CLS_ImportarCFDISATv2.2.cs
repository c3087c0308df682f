using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;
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
        #region Columnas del resumen

        public const string ColumnaUUID = "UUID";
        public const string ColumnaArchivo = "Archivo";
        public const string ColumnaResultado = "Resultado";
        public const string ResultadoImportado = "Importado";

        #endregion

        #region Campos origen especiales

        /// <summary>Identificador local del comprobante dentro del grupo (los books hijos lo usan para ligarse a su encabezado).</summary>
        public const string OrigenId = "#ID";
        public const string OrigenUUID = "#UUID";
        public const string OrigenArchivo = "#ARCHIVO";

        #endregion

        /// <summary>
        /// Importa un grupo de XML del SAT: arma el DataSet de importación con los books origen configurados,
        /// borra antes los UUID a sobreescribir y lo copia a las tablas de los books destino. Devuelve el resumen por archivo.
        /// </summary>
        private DataTable ImportDataSetFromXMLsBySAT(List<string> XmlFiles)
        {
            DataTable resumen = CreateResumenTable();
            DataSet dsImport = GetDataSetFromXMLs(_Fields, XmlFiles, StringLookup.wk(996442011), resumen);

            bool sobreescribir = WSSolicitudInfo != null && WSSolicitudInfo.Overwrite;
            if (sobreescribir)
            {
                fakeEncabezado = new DataTable();
                fakeEncabezado.Columns.Add(ColumnaUUID, typeof(string));
                foreach (DataRow row in resumen.Select(string.Format("{0} = '{1}'", ColumnaResultado, ResultadoImportado)))
                {
                    fakeEncabezado.Rows.Add(row[ColumnaUUID]);
                }
            }

            SetColumnsBooksOrigen(dsImport);
            ImportarDataSet(dsImport, sobreescribir, _ConnectionString);

            ProgressImport += XmlFiles.Count;
            dtImported = resumen;
            return resumen;
        }

        private static DataTable CreateResumenTable()
        {
            DataTable resumen = new DataTable("Resumen");
            resumen.Columns.Add(ColumnaUUID, typeof(string));
            resumen.Columns.Add(ColumnaArchivo, typeof(string));
            resumen.Columns.Add(ColumnaResultado, typeof(string));
            return resumen;
        }

        /// <summary>
        /// Arma el DataSet de importación: una tabla por book origen, con la columna de identificador local y una columna
        /// por campo destino. Cada campo se lee del XML con su campo origen (XPath desde el nodo del renglón; los prefijos
        /// son los del propio CFDI, y "cfdi" es siempre el espacio de nombres del Comprobante). El parámetro del campo, si
        /// lo hay, es el XPath de los nodos que dan un renglón cada uno (p. ej. los conceptos); si no, el book da un renglón
        /// por comprobante. Un XML que no es un CFDI timbrado queda fuera y se anota en el resumen.
        /// </summary>
        public static DataSet GetDataSetFromXMLs(List<CLS_FieldsImport_Info> Fields, List<string> XmlFiles, string IdColumn, DataTable Resumen)
        {
            DataSet dsImport = new DataSet("Importacion");
            Dictionary<string, int> consecutivos = new Dictionary<string, int>();

            foreach (CLS_FieldsImport_Info book in Fields ?? new List<CLS_FieldsImport_Info>())
            {
                if (string.IsNullOrEmpty(book.BookOrigen) || dsImport.Tables.Contains(book.BookOrigen))
                {
                    continue;
                }

                DataTable table = dsImport.Tables.Add(book.BookOrigen);
                table.Columns.Add(IdColumn, typeof(int));
                foreach (var field in book.Detalle ?? new List<CLS_FieldsImportDetail_Info>())
                {
                    if (!table.Columns.Contains(field.CampoDestino))
                    {
                        table.Columns.Add(field.CampoDestino, GetColumnType(field.TipoCampo));
                    }
                }
                consecutivos[book.BookOrigen] = 0;
            }

            int idComprobante = 0;
            foreach (string xmlFile in XmlFiles)
            {
                string uuid = string.Empty;
                try
                {
                    XmlDocument xmlDoc = new XmlDocument();
                    xmlDoc.Load(xmlFile);
                    XmlElement comprobante = xmlDoc.DocumentElement;
                    if (comprobante == null || comprobante.LocalName != "Comprobante")
                    {
                        throw new Exception("El archivo no es un CFDI.");
                    }

                    XmlNode timbre = comprobante.SelectSingleNode("//*[local-name()='TimbreFiscalDigital']/@UUID");
                    if (timbre == null || string.IsNullOrWhiteSpace(timbre.Value))
                    {
                        throw new Exception("El CFDI no tiene timbre fiscal digital.");
                    }
                    uuid = timbre.Value.Trim().ToUpperInvariant();

                    XmlNamespaceManager nsManager = GetNamespaceManager(xmlDoc);
                    int id = idComprobante + 1;
                    List<DataRow> renglones = new List<DataRow>();

                    foreach (CLS_FieldsImport_Info book in Fields ?? new List<CLS_FieldsImport_Info>())
                    {
                        DataTable table = dsImport.Tables[book.BookOrigen];
                        if (table == null || book.Detalle == null)
                        {
                            continue;
                        }

                        string rowPath = book.Detalle.Select(x => x.Parametro).FirstOrDefault(x => !string.IsNullOrWhiteSpace(x));
                        XmlNodeList nodes = comprobante.SelectNodes(string.IsNullOrWhiteSpace(rowPath) ? "." : rowPath, nsManager);
                        foreach (XmlNode node in nodes)
                        {
                            DataRow row = table.NewRow();
                            row[IdColumn] = consecutivos[book.BookOrigen] + renglones.Count(r => r.Table == table) + 1;
                            foreach (var field in book.Detalle)
                            {
                                string value;
                                switch ((field.CampoOrigen ?? string.Empty).Trim().ToUpperInvariant())
                                {
                                    case OrigenId:
                                        value = id.ToString();
                                        break;
                                    case OrigenUUID:
                                        value = uuid;
                                        break;
                                    case OrigenArchivo:
                                        value = Path.GetFileName(xmlFile);
                                        break;
                                    default:
                                        XmlNode valueNode = string.IsNullOrWhiteSpace(field.CampoOrigen) ? null : node.SelectSingleNode(field.CampoOrigen, nsManager);
                                        value = valueNode == null ? null : (valueNode.NodeType == XmlNodeType.Attribute ? valueNode.Value : valueNode.InnerText);
                                        break;
                                }
                                row[field.CampoDestino] = ConvertValue(value, table.Columns[field.CampoDestino].DataType);
                            }
                            renglones.Add(row);
                        }
                    }

                    foreach (DataRow row in renglones)
                    {
                        row.Table.Rows.Add(row);
                        consecutivos[row.Table.TableName]++;
                    }
                    idComprobante = id;
                    Resumen?.Rows.Add(uuid, Path.GetFileName(xmlFile), ResultadoImportado);
                }
                catch (Exception ex)
                {
                    Resumen?.Rows.Add(uuid, Path.GetFileName(xmlFile), ex.Message);
                }
            }

            return dsImport;
        }

        private static XmlNamespaceManager GetNamespaceManager(XmlDocument XmlDoc)
        {
            XmlNamespaceManager nsManager = new XmlNamespaceManager(XmlDoc.NameTable);
            foreach (XmlElement element in XmlDoc.GetElementsByTagName("*"))
            {
                if (element.Prefix.Length > 0 && !nsManager.HasNamespace(element.Prefix))
                {
                    nsManager.AddNamespace(element.Prefix, element.NamespaceURI);
                }
                foreach (XmlAttribute attribute in element.Attributes)
                {
                    if (attribute.Prefix == "xmlns" && !nsManager.HasNamespace(attribute.LocalName))
                    {
                        nsManager.AddNamespace(attribute.LocalName, attribute.Value);
                    }
                }
            }
            nsManager.RemoveNamespace("cfdi", nsManager.LookupNamespace("cfdi") ?? string.Empty);
            nsManager.AddNamespace("cfdi", XmlDoc.DocumentElement.NamespaceURI);
            return nsManager;
        }

        private static Type GetColumnType(string TipoCampo)
        {
            string tipo = (TipoCampo ?? string.Empty).ToUpperInvariant();
            if (tipo.Contains("DATE") || tipo.Contains("FECHA"))
                return typeof(DateTime);
            if (tipo.Contains("DEC") || tipo.Contains("NUM") || tipo.Contains("MONEY") || tipo.Contains("FLOAT"))
                return typeof(decimal);
            if (tipo.Contains("INT"))
                return typeof(int);
            if (tipo.Contains("BIT") || tipo.Contains("BOOL"))
                return typeof(bool);
            return typeof(string);
        }

        private static object ConvertValue(string Value, Type ColumnType)
        {
            if (Value == null || (Value.Trim().Length == 0 && ColumnType != typeof(string)))
                return DBNull.Value;
            if (ColumnType == typeof(DateTime))
                return DateTime.Parse(Value, CultureInfo.InvariantCulture);
            if (ColumnType == typeof(decimal))
                return decimal.Parse(Value, NumberStyles.Float, CultureInfo.InvariantCulture);
            if (ColumnType == typeof(int))
                return int.Parse(Value, CultureInfo.InvariantCulture);
            if (ColumnType == typeof(bool))
                return Value == "1" || Value.Equals("true", StringComparison.OrdinalIgnoreCase);
            return Value;
        }
    }
}
