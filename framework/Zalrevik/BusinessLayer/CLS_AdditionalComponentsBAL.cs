using System.Data;
using System.Linq;
using System.Xml;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer
{
    /// <summary>
    /// Libros adicionales que se alimentan al importar un CFDI: clientes, proveedores y trabajadores
    /// (emisor/receptor) y sus productos (conceptos). Solo agrega lo que el libro aún no tiene.
    /// </summary>
    public class CLS_AdditionalComponentsBAL
    {
        #region Métodos públicos

        /// <summary>
        /// Agrega al libro que corresponda el emisor o receptor del CFDI y sus conceptos: en un recibo de nómina
        /// el receptor es trabajador; en una factura el receptor es cliente y el emisor proveedor.
        /// </summary>
        public void FillAdditionalBooks(string Origen, string FileName, ref CLS_BookDataset ClientsDataset, ref CLS_BookDataset SuppliersDataset,
            ref CLS_BookDataset TrabajadorDataset, ref CLS_BookDataset ProductDataset, ref CLS_BookDataset SupplierProductDataset,
            ref CLS_BookDataset TrabajadorProductDataset)
        {
            XmlDocument xmlDoc = CLS_AddendaBAL.LoadDocument(FileName);
            XmlElement emisor = Child(xmlDoc.DocumentElement, "Emisor");
            XmlElement receptor = Child(xmlDoc.DocumentElement, "Receptor");
            XmlElement conceptos = Child(xmlDoc.DocumentElement, "Conceptos");
            if (Origen == CLS_IoXMLBAL.ORIGEN_NOMINA)
            {
                AddParty(TrabajadorDataset, receptor);
                AddProducts(TrabajadorProductDataset, conceptos);
            }
            else
            {
                AddParty(ClientsDataset, receptor);
                AddParty(SuppliersDataset, emisor);
                AddProducts(ProductDataset, conceptos);
                AddProducts(SupplierProductDataset, conceptos);
            }
        }

        #endregion

        #region Métodos internos

        private static XmlElement Child(XmlElement parent, string localName)
        {
            return parent == null ? null : parent.ChildNodes.OfType<XmlElement>().FirstOrDefault(e => e.LocalName == localName);
        }

        /// <summary>Valor del atributo en CFDI 3.3 (Rfc) o 3.2 (rfc).</summary>
        private static string Attr(XmlElement element, string name)
        {
            string value = element.GetAttribute(name);
            return string.IsNullOrEmpty(value) ? element.GetAttribute(char.ToLower(name[0]) + name.Substring(1)) : value;
        }

        private static void AddParty(CLS_BookDataset dataset, XmlElement party)
        {
            if (dataset == null || dataset.HeaderTable == null || party == null) return;
            AddRow(dataset.HeaderTable, new[] { "RFC", "Rfc" }, Attr(party, "Rfc"), new[] { "Nombre", "RazonSocial" }, Attr(party, "Nombre"), null, null);
        }

        private static void AddProducts(CLS_BookDataset dataset, XmlElement conceptos)
        {
            if (dataset == null || dataset.HeaderTable == null || conceptos == null) return;
            foreach (XmlElement concepto in conceptos.ChildNodes.OfType<XmlElement>().Where(e => e.LocalName == "Concepto"))
            {
                AddRow(dataset.HeaderTable, new[] { "Clave", "NoIdentificacion" }, Attr(concepto, "NoIdentificacion"),
                    new[] { "Descripcion" }, Attr(concepto, "Descripcion"), new[] { "Unidad" }, Attr(concepto, "Unidad"));
            }
        }

        /// <summary>Agrega un renglón con la llave y los datos en las columnas que el libro tenga, si la llave no está ya.</summary>
        private static void AddRow(DataTable table, string[] keyColumns, string key, string[] columns1, string value1, string[] columns2, string value2)
        {
            string keyColumn = keyColumns.FirstOrDefault(c => table.Columns.Contains(c));
            if (keyColumn == null || string.IsNullOrEmpty(key)) return;
            if (table.Rows.Cast<DataRow>().Any(r => string.Equals(r[keyColumn].ToString(), key, System.StringComparison.OrdinalIgnoreCase))) return;
            DataRow row = table.NewRow();
            row[keyColumn] = key;
            string column1 = columns1.FirstOrDefault(c => table.Columns.Contains(c));
            if (column1 != null) row[column1] = value1;
            string column2 = columns2 == null ? null : columns2.FirstOrDefault(c => table.Columns.Contains(c));
            if (column2 != null) row[column2] = value2;
            table.Rows.Add(row);
        }

        #endregion
    }
}
