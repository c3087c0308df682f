/*
 * Turns the XML of an invoice record into entity objects for two complements: food vouchers and
 * the fuel account statement. Each method takes the XML and uuid from a CLS_gMaestraInfo, loads
 * the XML into an XmlDocument and finds the complement elements by their prefixed tag name. It
 * then copies recognised attributes into properties, matching attribute names without regard to
 * case. Exceptions raised while loading or reading the XML are caught and turned into a null
 * result. The two methods share no state, so they can be called in any order.
 */
#region

using System;
using System.Collections.Generic;
using System.Xml;
using System.Xml.Schema;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using System.Windows.Forms;
#endregion

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    #region Implementations

    internal partial class CLS_ImportarCFDISAT
    {
        #region Public Methods

        #region Get...
        /// <summary>
        /// Obtiene el complemento de vales de despensa a partir de un documento XML
        /// </summary>
        /// <param name="gMaestraInfo"></param>
        /// <returns></returns>
        public CLS_ValesDeDespensa_Info GetComplementoValesDeDespensa(CLS_gMaestraInfo gMaestraInfo)
        {
            // The single header object is filled from every ValesDeDespensa element found, so when
            // there is more than one element, later attribute values overwrite earlier ones.
            CLS_ValesDeDespensa_Info _clsValesDeDespensaInfo = new CLS_ValesDeDespensa_Info();
            List<CLS_ValesDeDespensaDET_Info> lstDetalles = new List<CLS_ValesDeDespensaDET_Info>();

            string xmlContent = gMaestraInfo.XML;
            XmlDocument oDocument = new XmlDocument();

            try
            {
                // Malformed XML makes LoadXml throw; the catch returns null, so callers cannot
                // tell a broken document from one without the complement.
                oDocument.LoadXml(xmlContent); //este xml es el complemento de la factura
            }
            catch (Exception)
            {
                return null;
            }

            try
            {
                // GetElementsByTagName matches the qualified name, so only elements written with
                // the exact valesdedespensa prefix are found; the same complement under another
                // prefix is not read.
                XmlNodeList _listNodes = oDocument.GetElementsByTagName("valesdedespensa:ValesDeDespensa");

                foreach (XmlNode _node in _listNodes)
                {
                    foreach (XmlAttribute _attribute in _node.Attributes)
                    {
                        // Attribute names are lowercased before matching, so Version and version
                        // both land in the version case; attributes not listed are skipped.
                        switch (_attribute.Name.ToLower())
                        {
                            case "version":
                                _clsValesDeDespensaInfo.version = Convert.ToDouble(_attribute.Value);
                                break;

                            case "tipooperacion":
                                _clsValesDeDespensaInfo.tipoOperacion = _attribute.Value;
                                break;

                            case "registropatronal":
                                _clsValesDeDespensaInfo.registroPatronal = _attribute.Value;
                                break;

                            case "numerodecuenta":
                                _clsValesDeDespensaInfo.numeroDeCuenta = _attribute.Value;
                                break;

                            case "total":
                                _clsValesDeDespensaInfo.total = Convert.ToDouble(_attribute.Value);
                                // The uuid of the source record is copied only here, so a header
                                // with no total attribute leaves UUID unset.
                                _clsValesDeDespensaInfo.UUID = gMaestraInfo.uuid;
                                break;
                        }
                    }
                }


                XmlNodeList _listConceptos = oDocument.GetElementsByTagName("valesdedespensa:Conceptos");
                // Only Concepto elements under the first Conceptos element are read. If there is
                // no Conceptos element, the indexer yields null, the call on it throws, and the
                // catch returns null.
                XmlNodeList _listNodesDet = ((XmlElement) _listConceptos[0]).GetElementsByTagName("valesdedespensa:Concepto");


                foreach (XmlNode _node in _listNodesDet)
                {
                    // A detail is created for every Concepto, even one with none of the recognised
                    // attributes; in that case its fields keep their defaults.
                    CLS_ValesDeDespensaDET_Info _clsValesDetDespensaInfo = new CLS_ValesDeDespensaDET_Info();

                    foreach (XmlAttribute _attribute in _node.Attributes)
                    {
                        switch (_attribute.Name.ToLower())
                        {
                            case "identificador":
                                _clsValesDetDespensaInfo.identificador = _attribute.Value;
                                break;

                            case "fecha":
                                // An unparseable date goes to the same catch, so it discards the
                                // whole complement rather than just this row.
                                _clsValesDetDespensaInfo.fecha = Convert.ToDateTime(_attribute.Value);
                                break;

                            case "rfc":
                                _clsValesDetDespensaInfo.rfc = _attribute.Value;
                                break;

                            case "curp":
                                _clsValesDetDespensaInfo.curp = _attribute.Value;
                                break;

                            case "nombre":
                                _clsValesDetDespensaInfo.nombre = _attribute.Value;
                                break;

                            case "numseguridadsocial":
                                _clsValesDetDespensaInfo.numSeguridadSocial = _attribute.Value;
                                break;

                            case "importe":
                                _clsValesDetDespensaInfo.importe = Convert.ToDouble(_attribute.Value);
                                break;
                        }
                    }
                    lstDetalles.Add(_clsValesDetDespensaInfo);
                }

                // Detalles is assigned only when at least one concept was read.
                if (lstDetalles.Count > 0)
                {
                    _clsValesDeDespensaInfo.Detalles = lstDetalles;
                }
            }
            catch (Exception)
            {
                return null;
            }

            // The complement is returned only when Detalles holds at least one entry.
            return (_clsValesDeDespensaInfo != null && _clsValesDeDespensaInfo.Detalles.Count > 0) ? _clsValesDeDespensaInfo : null;
        }

        /// <summary>
        /// Obtiene una entidad EDCC a partir de un documento XML
        /// </summary>
        /// <param name="gMaestraInfo"></param>
        /// <returns></returns>
        public CLS_EstadoDeCuentaCombustibleInfo GetEstadoDeCuentaCombustible(CLS_gMaestraInfo gMaestraInfo)

            {
            // Starts as null so that a document without any fuel statement element returns null.
            CLS_EstadoDeCuentaCombustibleInfo _estadoDeCuentaCombustibleInfo = null;
           
            string xmlContent = gMaestraInfo.XML;
            XmlDocument oDocument = new XmlDocument();

            try
            {
                oDocument.LoadXml(xmlContent); //este xml es el complenento de la factura
            }
            catch (Exception)
            {
                return null;
            }

            try
            {
                //Solo obtenemos los nodos que nos interesan, si el nodo no tiene atributos, realmente nos estamos comiendo un nodo, y por lo tanto, perdemos información importante
                XmlNodeList _list = null;
                // Elements with the ecc12 prefix are preferred; the ecc11 prefix is searched only
                // when no ecc12 element exists, so a document holding both yields only the ecc12
                // data.
                _list = oDocument.GetElementsByTagName("ecc12:EstadoDeCuentaCombustible");
                if (_list.Count == 0)
                {
                    _list = oDocument.GetElementsByTagName("ecc11:EstadoDeCuentaCombustible");
                }
                foreach (XmlNode _node in _list)
                {
                    // A new object is created for each matched element, so when several exist only
                    // the last one is returned.
                    _estadoDeCuentaCombustibleInfo = new CLS_EstadoDeCuentaCombustibleInfo();

                    foreach (XmlAttribute _attribute in _node.Attributes)
                    {
                        switch (_attribute.Name.ToLower())
                        {

                            case "tipooperacion":
                                _estadoDeCuentaCombustibleInfo.TipoOperacion = _attribute.Value;
                                break;

                            case "numerodecuenta":
                                _estadoDeCuentaCombustibleInfo.NumeroDeCuenta = _attribute.Value;
                                break;

                            case "subtotal":
                                // SubTotal and Total use the same culture-dependent conversion; a
                                // bad number makes the catch return null.
                                _estadoDeCuentaCombustibleInfo.SubTotal = Convert.ToDouble(_attribute.Value);
                                break;

                            case "total":
                                _estadoDeCuentaCombustibleInfo.Total = Convert.ToDouble(_attribute.Value);
                                // As with the vouchers, UUID is set only when a total attribute is
                                // present.
                                _estadoDeCuentaCombustibleInfo.UUID = gMaestraInfo.uuid;
                                break;
                        }
                    }
                }
            }
            catch (Exception)
            {
                return null;
            }

            // The conditional returns the variable unchanged: the object built from the last
            // matched element, or null when none matched.
            return _estadoDeCuentaCombustibleInfo != null ? _estadoDeCuentaCombustibleInfo : null;
        }
        #endregion
        #endregion
    }

    #endregion
}
