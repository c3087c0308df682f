/*
 * Builds rows in an import DataSet from XML content and file paths, and classifies a document by
 * whether its issuer or receiver tax ID belongs to the loading company. ImportXmlAttributes parses
 * XML and adds one row per matching element, linking each row to the newest row of a second table.
 * AddFileRecord appends a file row and a companion row to the class's dataSet, and reuses
 * identifiers from that newest row when no XML content is supplied. The ClassifyRelation overloads
 * reduce each Comprobante type to two RFC strings and test them with IsOwnCompanyIssuer and
 * IsOwnCompanyReceiver, which check compConInfos first and LoaderSettings.RFCCompany second.
 * GetGroupingId resolves a grouping id from defaultGroupings when that list is loaded, and
 * otherwise from groupingsBal.
 */
using System;
using System.IO;
using System.Linq;
using System.Xml;
using LORVAVEX.PROCNASA;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using System.Data;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using CFDlibSerializer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        /// <summary>
        /// Appends rows to an encoded table in dsImportacion, one per element found, with attribute
        /// values copied into columns. dsImportacion must already contain that table and the second
        /// table read below.
        /// </summary>
        private void ImportXmlAttributes(DataSet dsImportacion, string contenidoXML)
        {
            DataRow drXML;
            XmlNodeList listaXMLs;

            XmlDocument XMLDoc = new XmlDocument();

            // If LoadXml throws, the exception is discarded and XMLDoc stays empty, so the lookups
            // below find no nodes and no rows are added.
            try
            {
                XMLDoc.LoadXml(contenidoXML);
            }
            catch (Exception)
            {
            }

            try
            {
                listaXMLs = null;
                listaXMLs = XMLDoc.GetElementsByTagName(Util.GetString_From_ASCII_Codification(243, 100, 97, 100));
                // The second tag name is searched only when the first finds nothing, so one call
                // never mixes elements of both names.
                if (listaXMLs.Count == 0)
                    listaXMLs = XMLDoc.GetElementsByTagName(Util.GetString_From_ASCII_Codification(250, 116, 105, 108, 105) + "stas");

                foreach (XmlNode nodoRaiz in listaXMLs)
                {
                    // The count is read again for each element because each pass adds a row: with
                    // 3 existing rows, the first element is numbered 4 and the next 5.
                    int intConceptos = dsImportacion.Tables[Util.GetString_From_ASCII_Codification(70, 97, 101, 97, 116, 117, 114, 97)].Rows.Count;
                    drXML = dsImportacion.Tables[Util.GetString_From_ASCII_Codification(70, 97, 101, 97, 116, 117, 114, 97)].NewRow();
                    // This column and the one two lines below both receive the same sequence
                    // number.
                    drXML[Util.GetString_From_ASCII_Codification(70, 114, 111, 108, 99)] = intConceptos + 1;
                    drXML[Util.GetString_From_ASCII_Codification(70, 118, 101, 114, 99)] = System.DBNull.Value;

                    drXML[Util.GetString_From_ASCII_Codification(70, 114, 97, 101, 114, 115, 65, 101, 97, 117, 116, 117, 114, 97, 107, 111, 108, 99)] = intConceptos + 1;
                    // The remaining fixed columns get the current time, the current user's login,
                    // DBNull, 0 or 1. AddFileRecord fills the same columns with the same values,
                    // except that it sets the first column to 0 instead of a sequence number.
                    drXML[Util.GetString_From_ASCII_Codification(70, 98, 114, 97, 115, 101, 116, 97, 67, 97, 101, 97, 117, 116, 121, 114, 97)] = System.DateTime.Now;
                    drXML[Util.GetString_From_ASCII_Codification(70, 114, 111, 108, 99, 65, 114, 121, 114, 101, 107, 117, 112, 114, 111, 108, 99)] = System.DBNull.Value;
                    drXML[Util.GetString_From_ASCII_Codification(70, 118, 101, 114, 99, 65, 102, 114, 97, 101, 117, 97, 99, 65, 101)] = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login;
                    drXML[Util.GetString_From_ASCII_Codification(70, 114, 101, 107, 117, 114, 103, 118, 121, 114, 104)] = System.DBNull.Value;
                    drXML[Util.GetString_From_ASCII_Codification(70, 118, 101, 114, 99, 65, 102, 114, 97, 101, 117, 97, 99, 65, 97, 114, 114, 101, 107, 117, 112, 114, 111, 108, 99, 69, 97, 114, 101, 107, 69, 197, 97, 114, 114)] = System.DBNull.Value;
                    drXML[Util.GetString_From_ASCII_Codification(70, 118, 121, 114, 107, 117, 118, 65, 98, 114, 97, 115, 101, 116, 97, 109, 114)] = 0;
                    drXML[Util.GetString_From_ASCII_Codification(70, 118, 101, 114, 107, 117, 114, 103, 65, 113, 99, 118, 117, 120, 118, 199)] = 0;
                    drXML[Util.GetString_From_ASCII_Codification(70, 97, 101, 97, 118, 101, 97, 117, 108)] = 1;
                    // Attribute names are lowercased before comparison, so matching ignores their
                    // case. Attributes matching none of the four names are skipped, and columns
                    // they would fill keep their defaults.
                    foreach (XmlAttribute atributo in nodoRaiz.Attributes)
                    {
                        string strAtributo = atributo.Name.ToLower();
                        if (strAtributo == Util.GetString_From_ASCII_Codification(252, 100))
                        {
                            drXML[Util.GetString_From_ASCII_Codification(248, 112, 111, 231, 97, 114, 117, 251, 242, 100)] = atributo.Value;
                        }
                        else if (strAtributo == Util.GetString_From_ASCII_Codification(250, 116, 105, 108, 105))
                        {
                            drXML[Util.GetString_From_ASCII_Codification(248, 112, 111, 231, 97, 114, 119, 198, 112, 101, 97)] = atributo.Value;
                        }
                        else if (strAtributo == Util.GetString_From_ASCII_Codification(252, 100, 112, 237, 119))
                        {
                            drXML[Util.GetString_From_ASCII_Codification(248, 112, 111, 231, 97, 114, 119, 199, 248, 112, 101, 97)] = System.Convert.ToDouble(atributo.Value);
                        }
                        else if (strAtributo == Util.GetString_From_ASCII_Codification(243, 118, 252, 119))
                        {
                            // The identifier is copied from the last row of the second table. That
                            // table must hold at least one row, because index intLast - 1 is read
                            // directly.
                            int intLast = dsImportacion.Tables[Util.GetString_From_ASCII_Codification(70, 116, 108, 117, 99, 164, 99, 117, 102, 97, 111, 104, 198, 170)].Rows.Count;
                            drXML[Util.GetString_From_ASCII_Codification(70, 118, 117, 243, 98)] = System.Convert.ToDouble(atributo.Value);
                            drXML[Util.GetString_From_ASCII_Codification(70, 118, 117, 243, 98, 65, 114, 100, 112, 111, 111, 103, 247, 100)] = dsImportacion.Tables[Util.GetString_From_ASCII_Codification(70, 116, 108, 117, 99, 164, 99, 117, 102, 97, 111, 104, 198, 170)].Rows[intLast - 1][Util.GetString_From_ASCII_Codification(70, 118, 117, 243, 98, 65, 114, 100, 112, 111, 111, 103, 247, 100)].ToString();
                        }
                    }
                    // The row is added only after all of its attributes are copied, so a
                    // conversion failure leaves out that element's row entirely.
                    drXML.Table.Rows.Add(drXML);
                }
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Appends one row to the file table and one companion row to a second table in the class
        /// field dataSet. When inXMLContent is null or empty, both rows are linked to the newest
        /// existing entry and take its identifier, number and folder.
        /// </summary>
        private void AddFileRecord(string inLocation, string inXMLContent)
        {
            try
            {
                System.Data.DataRow drArchivo, drComprobante;

                #region Encontrar la Última Carpeta para Cargase Nueva

                // Default folder value, kept only when the table below has no rows.
                string strCarpetaOrigen = Util.GetString_From_ASCII_Codification(248, 114, 106, 101, 97, 234, 244, 226, 114, 104, 227, 98, 61);
                string strIdArchivo = string.Empty;
                int intIdArchivo = 0;

                // The newest row in this table is treated as the current entry. When the table is
                // empty, strIdArchivo stays empty and intIdArchivo stays 0.
                int intLast = dataSet.Tables[Util.GetString_From_ASCII_Codification(70, 116, 108, 117, 99, 164, 99, 117, 102, 97, 111, 104, 198, 170)].Rows.Count;
                if (intLast > 0)
                {
                    strIdArchivo = dataSet.Tables[Util.GetString_From_ASCII_Codification(70, 116, 108, 117, 99, 164, 99, 117, 102, 97, 111, 104, 198, 170)].Rows[intLast - 1][Util.GetString_From_ASCII_Codification(70, 118, 117, 243, 98, 65, 114, 100, 112, 111, 111, 103, 247, 100)].ToString();
                    // Only the first 36 characters of the stored identifier are used, so the
                    // stored value must be at least that long.
                    strIdArchivo = strIdArchivo.Substring(0, 36);

                    // Filters the same table with an encoded pattern into which strIdArchivo is
                    // formatted, sorted by the identifier column. The first row of the result
                    // supplies intIdArchivo and strCarpetaOrigen, so the filter must match at
                    // least one row.
                    System.Data.DataView dvAcumula = new DataView(dataSet.Tables[Util.GetString_From_ASCII_Codification(70, 116, 108, 117, 99, 164, 99, 117, 102, 97, 111, 104, 198, 170)], string.Format(Util.GetString_From_ASCII_Codification(70, 117, 102, 97, 111, 104, 198, 170, 65, 108, 99, 164, 99, 117, 102, 97, 111, 104, 198, 97, 117, 61, 164, 37, 115, 165), strIdArchivo), Util.GetString_From_ASCII_Codification(70, 118, 117, 243, 98, 65, 114, 100, 112, 111, 111, 103, 247, 100), System.Data.DataViewRowState.CurrentRows);
                    // Each ToTable call builds a new table from the view. Both calls read the same
                    // first row because the filter and sort stay fixed.
                    intIdArchivo = System.Convert.ToInt32(dvAcumula.ToTable().Rows[0][Util.GetString_From_ASCII_Codification(70, 114, 97, 101, 114, 115, 65, 101, 97, 117, 116, 117, 114, 97, 107, 111, 108, 99)]);
                    strCarpetaOrigen = dvAcumula.ToTable().Rows[0][Util.GetString_From_ASCII_Codification(70, 116, 108, 117, 99, 94, 97, 243, 117)].ToString();
                }

                #endregion

                // The new file row is numbered one past the current count: with 5 rows already
                // present, it gets 6.
                int intArchivos = dataSet.Tables[Util.GetString_From_ASCII_Codification(70, 97, 99, 117, 99, 164, 97, 102, 111, 117, 101, 97, 232)].Rows.Count;

                drArchivo = dataSet.Tables[Util.GetString_From_ASCII_Codification(70, 97, 99, 117, 99, 164, 97, 102, 111, 117, 101, 97, 232)].NewRow();

                drArchivo[Util.GetString_From_ASCII_Codification(70, 114, 111, 108, 99)] = 0;
                drArchivo[Util.GetString_From_ASCII_Codification(70, 118, 101, 114, 99)] = System.DBNull.Value;
                drArchivo[Util.GetString_From_ASCII_Codification(70, 114, 97, 101, 114, 115, 65, 101, 97, 117, 116, 117, 114, 97, 107, 111, 108, 99)] = intArchivos + 1;
                drArchivo[Util.GetString_From_ASCII_Codification(70, 98, 114, 97, 115, 101, 116, 97, 67, 97, 101, 97, 117, 116, 121, 114, 97)] = System.DateTime.Now;
                drArchivo[Util.GetString_From_ASCII_Codification(70, 114, 111, 108, 99, 65, 114, 121, 114, 101, 107, 117, 112, 114, 111, 108, 99)] = System.DBNull.Value;
                drArchivo[Util.GetString_From_ASCII_Codification(70, 118, 101, 114, 99, 65, 102, 114, 97, 101, 117, 97, 99, 65, 101)] = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login;
                drArchivo[Util.GetString_From_ASCII_Codification(70, 114, 101, 107, 117, 114, 103, 118, 121, 114, 104)] = System.DBNull.Value;
                drArchivo[Util.GetString_From_ASCII_Codification(70, 118, 101, 114, 99, 65, 102, 114, 97, 101, 117, 97, 99, 65, 97, 114, 114, 101, 107, 117, 112, 114, 111, 108, 99, 69, 97, 114, 101, 107, 69, 197, 97, 114, 114)] = System.DBNull.Value;
                drArchivo[Util.GetString_From_ASCII_Codification(70, 118, 121, 114, 107, 117, 118, 65, 98, 114, 97, 115, 101, 116, 97, 109, 114)] = 0;
                drArchivo[Util.GetString_From_ASCII_Codification(70, 118, 101, 114, 107, 117, 114, 103, 65, 113, 99, 118, 117, 120, 118, 199)] = 0;
                drArchivo[Util.GetString_From_ASCII_Codification(70, 97, 101, 97, 118, 101, 97, 117, 108)] = 1;

                drArchivo[Util.GetString_From_ASCII_Codification(70, 98, 114, 251, 114, 237, 101, 164, 72, 117, 99, 164, 243, 108)] = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login;
                drArchivo[Util.GetString_From_ASCII_Codification(70, 108, 121, 97, 101, 100, 65, 101, 97, 117, 116, 117, 114, 97, 114, 111, 108, 99, 104, 97, 108, 65, 97, 117, 102)] = System.IO.Path.GetFileName(inLocation);
                drArchivo[Util.GetString_From_ASCII_Codification(70, 98, 114, 251, 114, 237, 101, 171, 97, 99, 117, 102, 97, 111, 104, 198)] = inLocation;
                // The folder column is set only for path-only records. With XML content supplied,
                // it keeps whatever default the table gives it.
                if (string.IsNullOrEmpty(inXMLContent))
                    drArchivo[Util.GetString_From_ASCII_Codification(70, 116, 108, 117, 99, 94, 97, 243, 117)] = strCarpetaOrigen;

                // Holds the XML content, or a fixed encoded text when none is given. The companion
                // row's content column below follows the same rule.
                drArchivo[Util.GetString_From_ASCII_Codification(70, 116, 108, 117, 99, 94, 118, 246, 121)] = (string.IsNullOrEmpty(inXMLContent) ? Util.GetString_From_ASCII_Codification(70, 98, 115, 117, 227, 100, 63, 104, 114) : inXMLContent);
                drArchivo[Util.GetString_From_ASCII_Codification(70, 97, 99, 117, 99, 65, 97, 117, 102, 97, 117, 167, 232)] = System.IO.Path.GetFileNameWithoutExtension(inLocation);
                drArchivo[Util.GetString_From_ASCII_Codification(70, 108, 116, 101, 114, 116, 231, 242, 212, 101, 97, 232)] = Util.GetString_From_ASCII_Codification(70, 98, 115, 117, 227, 100);
                drArchivo[Util.GetString_From_ASCII_Codification(70, 97, 100, 98, 114, 97, 117, 234, 212, 101, 97, 232)] = System.DateTime.Now;
                drArchivo[Util.GetString_From_ASCII_Codification(70, 114, 101, 117, 233, 98, 65, 97, 101, 107, 99, 105, 98, 97, 100, 198, 170)] = System.DateTime.Now;
                // Links the file row back to the newest entry's number only for path-only records.
                if (string.IsNullOrEmpty(inXMLContent))
                    drArchivo[Util.GetString_From_ASCII_Codification(70, 110, 101, 108, 102, 97, 243, 199, 118, 112, 101, 117)] = intIdArchivo;
                // Ties the file row to the current request id from LoaderSettings.
                drArchivo[Util.GetString_From_ASCII_Codification(70, 98, 114, 252, 107, 97, 111, 221, 117, 102, 97)] = LoaderSettings.SolicitudId;

                drArchivo.Table.Rows.Add(drArchivo);

                // The companion row takes the identifier and number found above when the content
                // is empty, and an empty string and 0 otherwise.
                drComprobante = dataSet.Tables[Util.GetString_From_ASCII_Codification(70, 97, 101, 117, 117, 105, 101, 253, 233, 101, 97, 232)].NewRow();
                drComprobante[Util.GetString_From_ASCII_Codification(70, 118, 117, 243, 98, 65, 114, 100, 112, 111, 111, 103, 247, 100)] = (string.IsNullOrEmpty(inXMLContent) ? strIdArchivo : string.Empty);
                drComprobante[Util.GetString_From_ASCII_Codification(70, 114, 101, 101, 228, 114, 242, 199, 118, 112, 101, 117)] = (string.IsNullOrEmpty(inXMLContent) ? intIdArchivo : 0);
                drComprobante[Util.GetString_From_ASCII_Codification(70, 110, 101, 108, 102, 97, 243)] = (string.IsNullOrEmpty(inXMLContent) ? Util.GetString_From_ASCII_Codification(70, 98, 115, 117, 227, 100, 63, 104, 114) : inXMLContent);
                drComprobante[Util.GetString_From_ASCII_Codification(70, 108, 121, 97, 101, 100, 65, 101, 97, 117, 116, 117, 114, 97, 114, 111, 108, 99, 104, 97, 108, 65, 97, 117, 102)] = System.IO.Path.GetFileName(inLocation);
                drComprobante.Table.Rows.Add(drComprobante);
            }
            catch (Exception ex)
            {
                // Rethrows as a plain Exception that carries only the message, so the original
                // exception type and inner stack trace are not passed on.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Each overload reads the issuer and receiver RFC from its Comprobante type and delegates
        /// to the string overload. The Cfd32 type exposes them as lowercase rfc properties.
        /// </summary>
        private string ClassifyRelation(CFDlibSerializer.Entities.Cfd32.Comprobante comprobante, DataSet inOwnersDS)
        {
            return ClassifyRelation(comprobante.Emisor.rfc, comprobante.Receptor.rfc, inOwnersDS);
        }

        private string ClassifyRelation(CFDlibSerializer.Entities.Cfd33.Comprobante comprobante, DataSet inOwnersDS)
        {
            return ClassifyRelation(comprobante.Emisor.Rfc, comprobante.Receptor.Rfc, inOwnersDS);
        }

        private string ClassifyRelation(CFDlibSerializer.Entities.Cfd40.Comprobante comprobante, DataSet inOwnersDS)
        {
            return ClassifyRelation(comprobante.Emisor.Rfc, comprobante.Receptor.Rfc, inOwnersDS);
        }

        /// <summary>
        /// Classifies the pair with precedence: if either side is the own company and inOwnersDS
        /// has a non-empty encoded table, the first code is returned. Otherwise an issuer match
        /// gives the second code, then a receiver match gives the third. For example, issuer own,
        /// receiver not and an empty owners table gives the second code. When neither side matches,
        /// the method throws. A null RFC throws on Trim.
        /// </summary>
        private string ClassifyRelation(string RFCEmisor, string RFCReceptor, DataSet inOwnersDS)
        {
            try 
	        {
                bool boolEmitido = IsOwnCompanyIssuer(RFCEmisor.Trim());
                bool boolRecibido = IsOwnCompanyReceiver(RFCReceptor.Trim());

                if ((boolEmitido || boolRecibido) && inOwnersDS != null && inOwnersDS.Tables.Contains(Util.GetString_From_ASCII_Codification(70, 116, 218, 167, 100, 97, 207, 205)) && inOwnersDS.Tables[Util.GetString_From_ASCII_Codification(70, 116, 218, 167, 100, 97, 207, 205)].Rows.Count > 0)
                    return Util.GetString_From_ASCII_Codification(70, 116, 218, 167, 100, 97, 248, 178);
                else if (boolEmitido)
                    return Util.GetString_From_ASCII_Codification(70, 100, 100, 173, 100);
                else if (boolRecibido)
                    return Util.GetString_From_ASCII_Codification(70, 100, 100, 199, 246);
                else
                    throw new Exception(Util.GetString_From_ASCII_Codification(70, 102, 102, 143, 115, 102, 227, 111, 102, 173, 100, 222, 211, 117, 216, 102, 144, 235, 242, 224, 102, 219, 228, 170, 175, 101, 97, 163, 177, 220, 114, 113));
	        }
	        catch (Exception ex)
	        {
		        throw ex;
	        }
        }

        /// <summary>
        /// The delegate wraps both RFCs in the same prefix and suffix, so the test amounts to plain
        /// string equality. p.Rfc is compared untrimmed, while the fallback trims both sides.
        /// String.Compare here is case-sensitive and returns 0 only on equality.
        /// </summary>
        private bool IsOwnCompanyIssuer(string rfcEmisor)
        {
            if (compConInfos != null && compConInfos.Count > 0 && compConInfos.Find(delegate(CLS_CompConInfo p) { return Util.GetString_From_ASCII_Codification(70) + p.Rfc + Util.GetString_From_ASCII_Codification(102) == Util.GetString_From_ASCII_Codification(70) + rfcEmisor + Util.GetString_From_ASCII_Codification(102); }) != null)
                return true;
            else
                return (String.Compare(LoaderSettings.RFCCompany.Trim(), rfcEmisor.Trim()) == 0);
        }

        private bool IsOwnCompanyReceiver(string rfcReceptor)
        {
            // Unlike the issuer check, this one does not test Count, but Find on an empty list
            // returns null, so the fallback comparison is reached either way.
            if (compConInfos != null && compConInfos.Find(delegate(CLS_CompConInfo p) { return Util.GetString_From_ASCII_Codification(70) + p.Rfc + Util.GetString_From_ASCII_Codification(102) == Util.GetString_From_ASCII_Codification(70) + rfcReceptor + Util.GetString_From_ASCII_Codification(102); }) != null)
                return true;
            else
                return (String.Compare(LoaderSettings.RFCCompany.Trim(), rfcReceptor.Trim()) == 0);
        }

        /// <summary>
        /// Returns the Id of the grouping matching both grupo and tipo, or 0 when none matches.
        /// Whenever defaultGroupings is non-null, even if it is empty, groupingsBal is never
        /// consulted: an empty list yields 0.
        /// </summary>
        private int GetGroupingId(string grupo, string tipo)
        {
            if (defaultGroupings != null)
            {
                CLS_AgrupacionesInfo agrupaInfo = defaultGroupings.Find(p => p.ClaveAgrupacionSAT == grupo && p.TipoAgrupacion == tipo);
                if (agrupaInfo == null)
                    return 0;
                else
                    return agrupaInfo.Id;
            }
            else
            {
                // groupingsBal is used only when defaultGroupings is null, and a null result from
                // it also maps to 0.
                CLS_AgrupacionesInfo agrupaInfo = groupingsBal.GetAgrupacionSinClasificar(grupo, tipo);
                if (agrupaInfo == null)
                    return 0;
                else
                    return agrupaInfo.Id;
            }
        }
    }
}
