using System.IO;
using System.Xml;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer
{
    /// <summary>
    /// Manejo del nodo cfdi:Addenda, que no forma parte del CFDI timbrado.
    /// </summary>
    public class CLS_AddendaBAL
    {
        #region Métodos públicos

        /// <summary>
        /// Quita la addenda del comprobante. CFDXML puede traer el texto del XML o la ruta del archivo;
        /// al terminar trae el texto del XML sin la addenda.
        /// </summary>
        public void RemoveAddendaNode(CLS_ComprobanteInfo Comprobante)
        {
            if (Comprobante == null || string.IsNullOrWhiteSpace(Comprobante.CFDXML)) return;
            XmlDocument xmlDoc = LoadDocument(Comprobante.CFDXML);
            XmlNode addenda = FindAddenda(xmlDoc);
            if (addenda != null) addenda.ParentNode.RemoveChild(addenda);
            Comprobante.CFDXML = xmlDoc.OuterXml;
        }

        /// <summary>
        /// Regresa el nodo cfdi:Addenda del XML, o null si no lo tiene.
        /// </summary>
        public XmlNode GetAddendaNode(string Xml)
        {
            return FindAddenda(LoadDocument(Xml));
        }

        #endregion

        #region Métodos internos

        internal static XmlDocument LoadDocument(string XmlOrFile)
        {
            XmlDocument xmlDoc = new XmlDocument();
            string text = XmlOrFile.TrimStart();
            if (text.StartsWith("<") || text.StartsWith("\uFEFF<"))
                xmlDoc.LoadXml(text.TrimStart('\uFEFF'));
            else
                xmlDoc.Load(XmlOrFile);
            return xmlDoc;
        }

        private static XmlNode FindAddenda(XmlDocument xmlDoc)
        {
            if (xmlDoc.DocumentElement == null) return null;
            foreach (XmlNode node in xmlDoc.DocumentElement.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element && node.LocalName == "Addenda") return node;
            }
            return null;
        }

        #endregion
    }
}
