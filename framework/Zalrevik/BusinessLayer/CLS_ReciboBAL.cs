using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Xml;
using System.Xml.Linq;
using System.Xml.Serialization;
using CFDLib.Entities.Complementos.Nomina12;
using cfdv3_2 = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2;
using cfdv3_3 = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer
{
    /// <summary>
    /// Recibos de nómina: el complemento de nómina 1.2 (http://www.sat.gob.mx/nomina12) de un CFDI como entidades de CFDLib.
    /// </summary>
    public class CLS_ReciboBAL
    {
        #region Entidades

        /// <summary>El complemento de nómina 1.2 (receptor, percepciones, deducciones...) entre los nodos del Complemento; null si no lo trae.</summary>
        public NominaEntity CreateReceptorNominaObject(IEnumerable<XmlElement> Complementos)
        {
            return CreateNominaList(NominaNodes(Complementos)).FirstOrDefault();
        }

        /// <summary>Los complementos de nómina 1.2 de un CFDI 3.3 (de su Complemento o, si no lo trae, del XML leído en Ds).</summary>
        public List<NominaEntity> CreateNomina12Object3_3_List(DataSet Ds, cfdv3_3.Comprobante Comprobante)
        {
            return CreateNomina12List(Ds, Comprobante != null && Comprobante.Complemento != null ? Comprobante.Complemento.Any : null);
        }

        /// <summary>Los complementos de nómina 1.2 de un CFDI 3.2 (de su Complemento o, si no lo trae, del XML leído en Ds).</summary>
        public List<NominaEntity> CreateNomina12Object3_3_List(DataSet Ds, cfdv3_2.Comprobante Comprobante)
        {
            return CreateNomina12List(Ds, Comprobante != null && Comprobante.Complemento != null ? Comprobante.Complemento.Any : null);
        }

        #endregion

        #region XML

        private static List<NominaEntity> CreateNomina12List(DataSet Ds, IEnumerable<XmlElement> Complementos)
        {
            List<XElement> nodes = NominaNodes(Complementos);
            if (nodes.Count == 0 && Ds != null)
            {
                nodes = XDocument.Parse(Ds.GetXml()).Descendants().Where(IsNomina12).ToList();
            }
            return CreateNominaList(nodes);
        }

        private static List<XElement> NominaNodes(IEnumerable<XmlElement> Complementos)
        {
            List<XElement> nodes = new List<XElement>();
            foreach (XmlElement element in Complementos ?? Enumerable.Empty<XmlElement>())
            {
                XElement x = XElement.Parse(element.OuterXml);
                nodes.AddRange(x.DescendantsAndSelf().Where(IsNomina12));
            }
            return nodes;
        }

        private static bool IsNomina12(XElement Element)
        {
            return Element.Name.LocalName == "Nomina" && Element.Name.NamespaceName == NominaEntity.Ns;
        }

        private static List<NominaEntity> CreateNominaList(IEnumerable<XElement> Nodes)
        {
            XmlSerializer serializer = new XmlSerializer(typeof(NominaEntity));
            List<NominaEntity> list = new List<NominaEntity>();
            foreach (XElement node in Nodes)
            {
                using (XmlReader reader = node.CreateReader())
                {
                    list.Add((NominaEntity)serializer.Deserialize(reader));
                }
            }
            return list;
        }

        #endregion
    }
}
