/*
 * Turns payroll XML into rows of the class's shared dataSet. LoadXmlRows parses a raw XML string
 * and adds one detail-table row for each payroll element it finds. LoadComplementData walks the
 * complement elements of a deserialized Cfd33 Comprobante and stops after the first one in the
 * payroll namespace. For each Nomina node in that element it writes a payroll row, then perception
 * and deduction rows, then individual deduction item rows. Each child row is linked to its parent
 * through the parent's item number. Both methods read the master row at index idGenerico - 1, so
 * the caller must have added that 1-based row already. New row numbers are derived from the
 * current row count, so rows must be added one at a time in order.
 */
using System.Xml;
using System.Xml.Serialization;
using CFDlibSerializer.Entities.Cfd33;
using System.Data;
using System;
using System.Windows.Forms;
using System.Linq;
using static LORVAVEX.PROCNASA.GLOBAL;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        /// <summary>
        /// Función que convierte el archivo de nomina en renglones de la tabla de detalle
        /// </summary>
        private void LoadXmlRows(string stringNomina, int idGenerico)
        {
            #region <Properties>
            DataRow cNomina;
            XmlNodeList NlObjects;
            string nameAttribute;
            #endregion

            #region <Methods>
            // Setting XmlResolver to null stops LoadXml from fetching any external resource that
            // the text refers to.
            XmlDocument xDocument = new XmlDocument();
            xDocument.XmlResolver = null;
            // If the string does not parse, the error is ignored and the document stays empty. The
            // tag searches below then return no nodes, so no rows are added.
            try
            {
                xDocument.LoadXml(stringNomina);
            }
            catch (Exception)
            {

            }
            try
            {
                NlObjects = null;
                // Tries the first payroll tag name and falls back to the second only when the
                // first matches nothing. Nodes of both kinds are never mixed in one call.
                NlObjects = xDocument.GetElementsByTagName(strSBelemNomina);
                if (NlObjects.Count == 0)
                {
                    NlObjects = xDocument.GetElementsByTagName(strSAelemNomina);
                }

                foreach (XmlNode node in NlObjects)
                {
                    // The count is read before the new row is attached. If the table holds 3 rows,
                    // the new row gets item and document number 4.
                    int rows = dataSet.Tables[strTAdetailDOC].Rows.Count;
                    // NewRow only builds a row with the table's schema; the row does not join the
                    // table until Rows.Add at the end of this loop.
                    cNomina = dataSet.Tables[strTAdetailDOC].NewRow();

                    #region <assign_value_footer>
                    cNomina[strCmAmNoItem] = rows + 1;
                    cNomina[strCmADOriginalXML] = DBNull.Value;
                    cNomina[strCmAnmAmeDocNo] = rows + 1;
                    // Every row is stamped with the load time and the current user's login. Credit
                    // columns start at 0 and quantity at 1.
                    cNomina[strCmAxdDateDoc] = DateTime.Now;
                    cNomina[strCAddDateDoc] = DBNull.Value;
                    cNomina[strCmAchLogin] = gUsuario.Login;
                    cNomina[strCmAchAddCode] = DBNull.Value;
                    cNomina[strCmAchAcctCode] = DBNull.Value;
                    cNomina[strCmAcdbCredit] = 0;
                    cNomina[strCmAfdbCreditLC] = 0;
                    cNomina[strCmAnQuantity] = 1;
                    #endregion

                    foreach (XmlAttribute item in node.Attributes)
                    {
                        // Names are lowercased before the switch. A match therefore depends on the
                        // case constants themselves being lowercase.
                        nameAttribute = item.Name.ToLower();
                        switch (nameAttribute)
                        {
                            case strSEDdate:
                                // The date is stored as the raw attribute string, so the column's
                                // data type decides how it is converted.
                                cNomina[strCmAxDate] = item.Value;
                                break;
                            case strSEIimporte:
                                cNomina[strCmAdDebit] = item.Value;
                                break;
                            case strSEIimporteb:
                                cNomina[strCmAdDebitLC] = Convert.ToDouble(item.Value);
                                break;
                            default:
                                // One more attribute is matched through the lookup table. When it
                                // is present, the row also copies the master row's invoice value.
                                // For idGenerico = 1 that is master row 0.
                                if (nameAttribute == StringLookup.wk(996416391))
                                {
                                    cNomina[StringLookup.wk(996438165)] = Convert.ToDouble(item.Value);
                                    cNomina[strSAfactura] = dataSet.Tables[strTDmaster].Rows[idGenerico - 1][strSAfactura].ToString();
                                }
                                break;
                        }
                    }

                    // The row is attached only after all its attributes are read, so a failure
                    // partway through never leaves a half-filled row in the table.
                    cNomina.Table.Rows.Add(cNomina);
                }
            }
            catch (Exception)
            {

            }

            #endregion
        }
        /// <summary>
        /// Función que convierte el complemento de nomina del comprobante en renglones del DataSet
        /// </summary>
        private void LoadComplementData(Comprobante comprobante, int idGenerico, int no_sub_doc)
        {
            // Unlike LoadXmlRows, any failure here is rethrown to the caller instead of being
            // ignored.
            try
            {
                // Complemento itself is dereferenced without a check. A null or empty Any list
                // skips the method without adding rows.
                if (comprobante.Complemento.Any != null && comprobante.Complemento.Any.Count() > 0)
                {
                    XmlNodeList NlObjects;
                    // The namespace string is compared exactly against each element's NamespaceURI
                    // to pick out the payroll complement.
                    string complemento = string.Empty, nameAttribute, valueAttribute, nomina = "http://www.sat.gob.mx/nomina";
                    DataRow cNomina, rdNominaPerc, rdNominaDedc, rdNominaIncp;
                    NlObjects = null;
                    short nomector = 0;
                    // seq keeps the number of the most recent perception or deduction row.
                    // Deduction items use it as their parent link.
                    int rw = 0, group, secondRow, cont, seq, twKey;
                    foreach (XmlElement element in comprobante.Complemento.Any)
                    {
                        complemento = element.Prefix;
                        // Only elements in the payroll namespace are processed. After the first
                        // one, the break at the end of this block leaves the loop, so later
                        // payroll elements are not read.
                        if (nomina.Equals(element.NamespaceURI))
                        {
                            // The prefix is turned into a qualified-name stem. A prefix "nom"
                            // gives "nom:", so the searches match "nom:Nomina", "nom:Percepciones"
                            // and so on. With no prefix the plain names are used.
                            if (complemento != string.Empty)
                                complemento = complemento + ":";
                            else
                                complemento = string.Empty;

                            NlObjects = element.GetElementsByTagName((complemento + "Nomina"));
                            if (NlObjects.Count == 0)
                            {
                                NlObjects = element.GetElementsByTagName((complemento) + "Nomina");
                            }
                            // nomector counts the Nomina nodes handled within this element. It
                            // decides whether a node fills the existing master row or creates a
                            // new one. group and secondRow are copies because InsertGenericDOC
                            // receives them by reference.
                            nomector = 0;
                            group = idGenerico;
                            secondRow = no_sub_doc;
                            // The master row's invoice value is the base for the document keys of
                            // extra payroll nodes.
                            string sIndex = dataSet.Tables[strTDmaster].Rows[idGenerico - 1][strSAfactura].ToString();
                            foreach (XmlNode node in NlObjects)
                            {
                                // The item number is the current count plus one, as in
                                // LoadXmlRows. Child rows reuse it as their parent link.
                                rw = dataSet.Tables[strTDnomina].Rows.Count + 1;
                                cNomina = dataSet.Tables[strTDnomina].NewRow();

                                #region <assign_value_footer>
                                cNomina[strCmAmNoItem] = rw;
                                cNomina[strCmADOriginalXML] = DBNull.Value;
                                cNomina[strCmAnmAmeDocNo] = rw;
                                cNomina[strCmAxdDateDoc] = DateTime.Now;
                                cNomina[strCAddDateDoc] = DBNull.Value;
                                cNomina[strCmAchLogin] = gUsuario.Login;
                                cNomina[strCmAchAddCode] = DBNull.Value;
                                cNomina[strCmAchAcctCode] = DBNull.Value;
                                cNomina[strCmAcdbCredit] = 0;
                                cNomina[strCmAfdbCreditLC] = 0;
                                cNomina[strCmAnQuantity] = 1;

                                // The comment column holds the document type constant, which is
                                // also passed to InsertGenericDOC for extra documents.
                                cNomina[strCmAcmComment] = strLPTipoDoc;
                                #endregion

                                foreach (XmlAttribute item in node.Attributes)
                                {
                                    nameAttribute = item.Name.ToLower();
                                    // Each known attribute name maps to one payroll column through
                                    // a pair of lookup keys. Values are stored as raw strings, and
                                    // unknown attributes are ignored.
                                    if (nameAttribute == StringLookup.wk(996421303))
                                        cNomina[StringLookup.wk(996411133)] = item.Value;
                                    else if (nameAttribute == StringLookup.wk(996421287))
                                        cNomina[StringLookup.wk(996534511)] = item.Value;
                                    else if (nameAttribute == StringLookup.wk(996421204))
                                        cNomina[StringLookup.wk(996534428)] = item.Value;
                                    else if (nameAttribute == StringLookup.wk(996421190))
                                        cNomina[StringLookup.wk(996534414)] = item.Value;
                                    else if (nameAttribute == StringLookup.wk(996421236))
                                        cNomina[strLDTotalTax] = item.Value;
                                    else if (nameAttribute == StringLookup.wk(996421224))
                                        cNomina[StringLookup.wk(996534448)] = item.Value;
                                    else if (nameAttribute == StringLookup.wk(996421141))
                                        cNomina[StringLookup.wk(996534365)] = item.Value;
                                    else if (nameAttribute == StringLookup.wk(996534468))
                                        cNomina[StringLookup.wk(996421183)] = item.Value;
                                    else if (nameAttribute == StringLookup.wk(996421162))
                                        cNomina[StringLookup.wk(996534343)] = item.Value;
                                    else if (nameAttribute == StringLookup.wk(996421591))
                                        cNomina[StringLookup.wk(996534388)] = item.Value;
                                    else if (nameAttribute == StringLookup.wk(996421569))
                                        cNomina[StringLookup.wk(996534302)] = item.Value;
                                    else if (nameAttribute == StringLookup.wk(996421611))
                                        cNomina[StringLookup.wk(996534280)] = item.Value;
                                    else if (nameAttribute == StringLookup.wk(996421529))
                                        cNomina[StringLookup.wk(996534326)] = item.Value;
                                    else if (nameAttribute == StringLookup.wk(996421514))
                                        cNomina[StringLookup.wk(996534311)] = item.Value;
                                    else if (nameAttribute == StringLookup.wk(996421564))
                                        cNomina[StringLookup.wk(996534745)] = item.Value;
                                }

                                // The first Nomina node fills the current master document. Each
                                // later node becomes a new master document of its own.
                                if (nomector == 0)
                                {
                                    // The last master row at this moment receives the node's value
                                    // and total, which is not necessarily the row at idGenerico -
                                    // 1.
                                    dataSet.Tables[strTDmaster].Rows[dataSet.Tables[strTDmaster].Rows.Count - 1][StringLookup.wk(996411133)] = cNomina[StringLookup.wk(996411133)];
                                    dataSet.Tables[strTDmaster].Rows[dataSet.Tables[strTDmaster].Rows.Count - 1][strCmAgTotalTax] = cNomina[strLDTotalTax];
                                }
                                else
                                {
                                    // These conversions need the attributes to be present. A
                                    // missing value leaves DBNull in the column, and converting it
                                    // throws, which the outer catch rethrows.
                                    DateTime sDate = Convert.ToDateTime(cNomina[StringLookup.wk(996411133)]);
                                    decimal total = Convert.ToDecimal(cNomina[strLDTotalTax]);
                                    // With a base value "F100" and nomector 2, the new document
                                    // key is "F100-2".
                                    string sAffx = string.Format("{0}-{1}", sIndex, nomector);

                                    //Cear nuevo documento en tabla maestra
                                    InsertGenericDOC(ref group, ref secondRow, sIndex, sAffx,
                                        false, 0, 0, 0, string.Empty, string.Empty, true, sDate, total, strLPTipoDoc, string.Empty, string.Empty);
                                }

                                // For the first node group still equals idGenerico. For later
                                // nodes it holds whatever InsertGenericDOC left in it.
                                cNomina[strSALineaDOC] = group;
                                cNomina.Table.Rows.Add(cNomina);

                                //Tabla detalle percepciones
                                #region <nomina_percepciones>
                                foreach (XmlNode par in node.ChildNodes)
                                {
                                    // Name is the qualified name, so the child's prefix must match
                                    // the complement element's prefix to be found.
                                    if (par.Name == complemento + "Percepciones")
                                    {
                                        // The perception row's own number follows the same
                                        // count-plus-one rule, and it links back to the payroll
                                        // row through the payroll row's item number.
                                        seq = dataSet.Tables[strTAnomPer].Rows.Count + 1;
                                        rdNominaPerc = dataSet.Tables[strTAnomPer].NewRow();
                                        rdNominaPerc[strCmAmNoItem] = seq;
                                        rdNominaPerc[strCmADOriginalXML] = DBNull.Value;
                                        rdNominaPerc[strCmAnmAmeDocNo] = seq;
                                        rdNominaPerc[strCmAxdDateDoc] = DateTime.Now;
                                        rdNominaPerc[strCAddDateDoc] = DBNull.Value;
                                        rdNominaPerc[strCmAchLogin] = gUsuario.Login;
                                        rdNominaPerc[strCmAchAddCode] = DBNull.Value;
                                        rdNominaPerc[strCmAchAcctCode] = DBNull.Value;
                                        rdNominaPerc[strCmAcdbCredit] = 0;
                                        rdNominaPerc[strCmAfdbCreditLC] = 0;
                                        rdNominaPerc[strCmAnQuantity] = 1;
                                        rdNominaPerc[strSALineaDOC] = cNomina[strCmAmNoItem];
                                        #region <nomina_percepciones:atributos>
                                        foreach (XmlAttribute attrs in par.Attributes)
                                        {
                                            nameAttribute = attrs.Name.ToLower();
                                            if (nameAttribute == StringLookup.wk(996421501))
                                                rdNominaPerc[StringLookup.wk(996534729)] = Convert.ToString(attrs.Value).Trim();
                                            else if (nameAttribute == StringLookup.wk(996421483))
                                                rdNominaPerc[StringLookup.wk(996439853)] = attrs.Value;
                                            else if (nameAttribute == StringLookup.wk(996421407))
                                                rdNominaPerc[StringLookup.wk(996439841)] = attrs.Value;
                                            else if (nameAttribute == StringLookup.wk(996421395))
                                                rdNominaPerc[StringLookup.wk(996445748)] = attrs.Value;
                                            else if (nameAttribute == StringLookup.wk(996421380))
                                                rdNominaPerc[StringLookup.wk(996445733)] = attrs.Value;
                                            else if (nameAttribute == StringLookup.wk(996421425))
                                                rdNominaPerc[StringLookup.wk(996534775)] = attrs.Value;
                                            else if (nameAttribute == StringLookup.wk(996419804))
                                                rdNominaPerc[StringLookup.wk(996534754)] = attrs.Value;
                                            else if (nameAttribute == StringLookup.wk(996419783))
                                                rdNominaPerc[StringLookup.wk(996534669)] = attrs.Value;
                                            else if (nameAttribute == StringLookup.wk(996419829))
                                                rdNominaPerc[StringLookup.wk(996534715)] = attrs.Value;
                                            else if (nameAttribute == StringLookup.wk(996419813))
                                                rdNominaPerc[StringLookup.wk(996534699)] = attrs.Value;
                                        }
                                        #endregion
                                        // One perception row is added for each Percepciones child.
                                        // The perception items inside it are not read.
                                        rdNominaPerc.Table.Rows.Add(rdNominaPerc);
                                    }
                                }

                                #endregion
                                #region <nomina_deducciones>
                                // The same children are scanned again for deductions. This keeps
                                // all perception rows of a node ahead of its deduction rows.
                                foreach (XmlNode par in node.ChildNodes)
                                {
                                    if (par.Name == complemento + "Deducciones")
                                    {
                                        // seq now holds the deduction row's number, which the item
                                        // rows below record as their parent link. The perception
                                        // variable is reused for this row.
                                        seq = dataSet.Tables[strTANomDed].Rows.Count + 1;
                                        rdNominaPerc = dataSet.Tables[strTANomDed].NewRow();
                                        rdNominaPerc[strCmAmNoItem] = seq;
                                        rdNominaPerc[strCmADOriginalXML] = DBNull.Value;
                                        rdNominaPerc[strCmAnmAmeDocNo] = seq;
                                        rdNominaPerc[strCmAxdDateDoc] = DateTime.Now;
                                        rdNominaPerc[strCAddDateDoc] = DBNull.Value;
                                        rdNominaPerc[strCmAchLogin] = gUsuario.Login;
                                        rdNominaPerc[strCmAchAddCode] = DBNull.Value;
                                        rdNominaPerc[strCmAchAcctCode] = DBNull.Value;
                                        rdNominaPerc[strCmAcdbCredit] = 0;
                                        rdNominaPerc[strCmAfdbCreditLC] = 0;
                                        rdNominaPerc[strCmAnQuantity] = 1;
                                        rdNominaPerc[strSALineaDOC] = cNomina[strCmAmNoItem];

                                        #region <nomina_deducciones:atributos>
                                        foreach (XmlAttribute attrs in par.Attributes)
                                        {
                                            nameAttribute = attrs.Name.ToLower();
                                            // Only two totals are read from the Deducciones
                                            // element. They go to a lookup-named column and the
                                            // total column.
                                            switch (nameAttribute)
                                            {
                                                case strSDTotalImpRetenido:
                                                    rdNominaPerc[StringLookup.wk(996534612)] = attrs.Value;
                                                    break;
                                                case strSDTotalOtrasDed:
                                                    rdNominaPerc[strCmAdTotal] = attrs.Value;
                                                    break;
                                            }
                                        }
                                        #endregion
                                        // The deduction row is added before its items so its
                                        // number is already fixed when the items point to it.
                                        rdNominaPerc.Table.Rows.Add(rdNominaPerc);
                                        #region <nomina_deducciones_deduccion>
                                        // Each Deduccion child gets a row in the deduction item
                                        // table, linked to its parent through seq.
                                        foreach (XmlNode sibling in par.ChildNodes)
                                        {
                                            if (sibling.Name == complemento + "Deduccion")
                                            {
                                                twKey = dataSet.Tables[strTAnomDeduc].Rows.Count + 1;
                                                rdNominaIncp = dataSet.Tables[strTAnomDeduc].NewRow();
                                                rdNominaIncp[strCmAmNoItem] = twKey;
                                                rdNominaIncp[strCmADOriginalXML] = DBNull.Value;
                                                rdNominaIncp[strCmAnmAmeDocNo] = twKey;
                                                rdNominaIncp[strCmAxdDateDoc] = DateTime.Now;
                                                rdNominaIncp[strCAddDateDoc] = DBNull.Value;
                                                rdNominaIncp[strCmAchLogin] = gUsuario.Login;
                                                rdNominaIncp[strCmAchAddCode] = DBNull.Value;
                                                rdNominaIncp[strCmAchAcctCode] = DBNull.Value;
                                                rdNominaIncp[strCmAcdbCredit] = 0;
                                                rdNominaIncp[strCmAfdbCreditLC] = 0;
                                                rdNominaIncp[strCmAnQuantity] = 1;
                                                rdNominaIncp[strSALineaDOC] = seq;
                                                #region <nomina_deducciones_deduccion:atributos>
                                                foreach (XmlAttribute attrs in sibling.Attributes)
                                                {
                                                    nameAttribute = attrs.Name.ToLower();
                                                    // This attribute's value is translated through a
                                                    // three-way lookup. A value that matches none of the
                                                    // three leaves the target column unset.
                                                    if (nameAttribute == StringLookup.wk(996417770))
                                                    {
                                                        valueAttribute = attrs.Value.ToString();
                                                        if (valueAttribute == StringLookup.wk(996421343))
                                                            rdNominaIncp[StringLookup.wk(996417746)] = StringLookup.wk(996421323);
                                                        else if (valueAttribute == StringLookup.wk(996420905))
                                                            rdNominaIncp[StringLookup.wk(996417746)] = StringLookup.wk(996438175);
                                                        else if (valueAttribute == StringLookup.wk(996421333))
                                                            rdNominaIncp[StringLookup.wk(996417746)] = StringLookup.wk(996421313);
                                                    }
                                                    else if (nameAttribute == StringLookup.wk(996417715))
                                                    {
                                                        rdNominaIncp[StringLookup.wk(996417691)] = attrs.Value;
                                                    }
                                                }
                                                #endregion
                                                rdNominaIncp.Table.Rows.Add(rdNominaIncp);

                                            }
                                        }
                                        // A second pass over the same children picks out another
                                        // element kind, named through the lookup table, and writes
                                        // it to a separate table.
                                        foreach (XmlNode sibling in par.ChildNodes)
                                        {
                                            if (sibling.Name == complemento + StringLookup.wk(996419696))
                                            {
                                                // The count is taken before the add, so the new
                                                // row's item number is cont + 1, as with the other
                                                // tables.
                                                cont = dataSet.Tables[StringLookup.wk(996498860)].Rows.Count;
                                                rdNominaDedc = dataSet.Tables[StringLookup.wk(996498860)].NewRow();

                                                rdNominaDedc[strCmAmNoItem] = cont + 1;
                                                rdNominaDedc[strCmADOriginalXML] = DBNull.Value;
                                                rdNominaDedc[strCmAnmAmeDocNo] = cont + 1;
                                                rdNominaDedc[strCmAxdDateDoc] = DateTime.Now;
                                                rdNominaDedc[strCAddDateDoc] = DBNull.Value;
                                                rdNominaDedc[strCmAchLogin] = gUsuario.Login;
                                                rdNominaDedc[strCmAchAddCode] = DBNull.Value;
                                                rdNominaDedc[strCmAchAcctCode] = DBNull.Value;
                                                rdNominaDedc[strCmAcdbCredit] = 0;
                                                rdNominaDedc[strCmAfdbCreditLC] = 0;
                                                rdNominaDedc[strCmAnQuantity] = 1;
                                                rdNominaDedc[strSALineaDOC] = seq;

                                                foreach (XmlAttribute attrs in sibling.Attributes)
                                                {
                                                    nameAttribute = attrs.Name.ToLower();
                                                    // The same value translation as for deduction items
                                                    // is applied, followed by two more attributes mapped
                                                    // to their own columns.
                                                    if (nameAttribute == StringLookup.wk(996417770))
                                                    {
                                                        valueAttribute = attrs.Value.ToString();
                                                        if (valueAttribute == StringLookup.wk(996421343))
                                                            rdNominaDedc[StringLookup.wk(996417746)] = StringLookup.wk(996421323);
                                                        else if (valueAttribute == StringLookup.wk(996420905))
                                                            rdNominaDedc[StringLookup.wk(996417746)] = StringLookup.wk(996438175);
                                                        else if (valueAttribute == StringLookup.wk(996421333))
                                                            rdNominaDedc[StringLookup.wk(996417746)] = StringLookup.wk(996421313);
                                                    }
                                                    else if (nameAttribute == StringLookup.wk(996417715))
                                                        rdNominaDedc[StringLookup.wk(996417691)] = attrs.Value;
                                                    else if (nameAttribute == StringLookup.wk(996419681))
                                                        rdNominaDedc[StringLookup.wk(996417536)] = attrs.Value;
                                                    else if (nameAttribute == StringLookup.wk(996419600))
                                                        rdNominaDedc[StringLookup.wk(996420402)] = attrs.Value;
                                                }
                                                // These rows also point to the deduction row through
                                                // seq, so both item kinds share the same parent
                                                // number.
                                                rdNominaDedc.Table.Rows.Add(rdNominaDedc);
                                            }
                                        }
                                        #endregion
                                    }
                                }

                                #endregion
                                // The counter rises after each node is fully processed, so the
                                // second Nomina node gets suffix "-1" and the third "-2".
                                nomector++;
                            }
                            break;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Only the message is carried over. The original exception type and stack trace
                // are not kept in the new exception.
                throw new Exception(ex.Message);
            }
        }
    }
}
