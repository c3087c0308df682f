/*
 * Runs a month or year of stored comprobante rows through a status lookup and writes back any
 * change in each row's cancellation flag, reporting progress on a DevExpress splash screen.
 * ValidarXMLSAT loads the rows from CLS_SATProcess_DAL, asks CLS_ComprobanteBAL.EstatusAnteSAT for
 * each folio's status, and hands the entity to CLS_gMaestraSAT_BAL.CancelOnSatellite when the
 * stored flag disagrees. LoadingSplash must be assigned before ValidarXMLSAT runs, because every
 * step of it writes to the splash. CreateTablesSATProcess runs a bundled table script, and the
 * static IsXMLValid only tests that a file can be read and have its addenda removed.
 */
using System;
using System.Data;
using static LORVAVEX.PROCNASA.GLOBAL;
using System.Linq;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using System.Xml;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography;
using static LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_gMaestraInfo;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using X509 = Org.BouncyCastle.X509;
using Org.BouncyCastle.X509.Store;
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    public class CLS_SATProcess_BAL
    {
        #region Construtor
        public CLS_SATProcess_BAL()
        {
        }
        #endregion Construtor
        #region Propiedades

        public DevExpress.XtraSplashScreen.SplashScreenManager LoadingSplash
        {
            get { return _LoadingSplash; }
            set { _LoadingSplash = value; }
        }
        #endregion

        #region Vars
        private DevExpress.XtraSplashScreen.SplashScreenManager _LoadingSplash;
        #endregion
        public void CreateTablesSATProcess()
        {
            try
            {
                // Runs the embedded table script against the book connection; any exception is
                // caught and ignored, so the method returns normally whether or not the tables
                // were created.
                SQLDisconectedSchema.ExecuteNonQuery(Resources.script_SATProcessTABLES, CONFIG.CONN_STRING_BOOK);
            }
            catch { }
        }
        /// <summary>
        /// Returns true only when the file text is non-empty and RemoveAddendaNode completes; an
        /// empty read returns false, and any exception from reading or from addenda removal also
        /// returns false. No schema check is done here.
        /// </summary>
        public static bool IsXMLValid(string FullFileName)
        {
            try
            {
                CLS_ComprobanteInfo cfdiInfo = new CLS_ComprobanteInfo();
                CLS_IoXMLBAL ioCFDXmlBAL = new CLS_IoXMLBAL();
                cfdiInfo.CFDXML = ioCFDXmlBAL.ReadTextFile(FullFileName);

                if (!string.IsNullOrEmpty(cfdiInfo.CFDXML))
                {
                    ioCFDXmlBAL.RemoveAddendaNode(cfdiInfo);
                }
                else {
                    return false;
                }
            }
            catch { return false; }
            return true;
        }
        public void ValidarXMLSAT(int anio, int mes)
        {
            try
            {
                // Reusing a form that is already open avoids showing a second wait form; a null
                // LoadingSplash throws here and is rewrapped by the catch at the end.
                if (!LoadingSplash.IsSplashFormVisible)
                {
                    LoadingSplash.ShowWaitForm();
                }
                LoadingSplash.SetWaitFormCaption(string.Format("Revisando emisiones en el año {0:0000}...",  anio));
                // A month of 0 or less leaves the description untouched, so the caption shows only
                // the year.
                if (mes > 0)
                {
                    LoadingSplash.SetWaitFormDescription(string.Format("...en el mes {0:00}", mes));
                }
                CLS_SATProcess_DAL satDAL = new CLS_SATProcess_DAL();
                DataTable icList = new DataTable();
                CLS_gMaestraInfo gmeInfo;
                bool isUpdate = false;
                string ret = string.Empty;
                int revisados = 0;
                int diferencias = 0;
                int current = 0;
                // The rows for the year, and for the month when it is positive, drive the loop;
                // each row must supply Folio_Fiscal, Comprobante_XML, Emisor_RFC, Receptor_RFC and
                // Total.
                icList = satDAL.getDataXML(anio, mes);
                CLS_gMaestraSAT_BAL gmeBAL;
                CLS_ComprobanteBAL cfdBAL = new CLS_ComprobanteBAL();
                foreach (DataRow dr in icList.Rows)
                {
                    current++;
                    LoadingSplash.SetWaitFormCaption(string.Format("Revisando emisiones {0:0000} de {1:0000}...", current, icList.Rows.Count));
                    gmeInfo = new CLS_gMaestraInfo();
                    CLS_gMaestraSATFieldNames fieldNames = new CLS_gMaestraSATFieldNames();
                    gmeBAL = new CLS_gMaestraSAT_BAL();
                    // The stored entity is looked up by the folio; if this returns null, the
                    // Cancelado read further down throws and the whole run ends through the outer
                    // catch.
                    gmeInfo = gmeBAL.GetEntityObjectByUUID(dr["Folio_Fiscal"].ToString(), string.Empty);
                    isUpdate = true;
                    XmlDocument xmlDoc = new XmlDocument();
                    DataSet ds = new DataSet();
                    // Malformed XML makes LoadXml throw, which aborts the remaining rows rather
                    // than skipping just this one.
                    xmlDoc.LoadXml(dr["Comprobante_XML"].ToString());
                    XmlNode addenda = new CLS_AddendaBAL().GetAddendaNode(xmlDoc.InnerXml);


                    if (addenda != null)
                    {
                        XmlNode ns = addenda.ParentNode;
                        XmlDocument xdoc = ns.OwnerDocument;
                        //Desconectamos el nodo de addenda para que no siga los patrones.
                        ns.RemoveChild(addenda);
                        XmlTextWriter xtWri = new XmlTextWriter(new StringWriter());
                        xdoc.WriteTo(xtWri);
                        XmlNodeReader xmlReader = new XmlNodeReader(ns);
                    }
                    else
                    {
                        XmlNodeReader xmlReader = new XmlNodeReader(xmlDoc);
                    }
                    ret = cfdBAL.EstatusAnteSAT(dr["Emisor_RFC"].ToString(), dr["Receptor_RFC"].ToString(), Convert.ToDouble(dr["Total"].ToString()), dr["Folio_Fiscal"].ToString());

                    // Any answer other than the two known status strings is only counted and never
                    // written back.
                    if (ret != "Cancelado" && ret != "No Cancelado")
                    {
                        diferencias++;
                    }

                    if (ret == "Cancelado" || ret == "No Cancelado")
                    {
                        // isUpdate becomes true only for "Cancelado"; "No Cancelado" leaves it
                        // false and is counted as reviewed.
                        isUpdate = ret == "Cancelado";
                        if (!isUpdate)
                        {
                            revisados++;
                        }
                        // The write happens when the stored Cancelado differs from !isUpdate.
                        // Example: the response is "Cancelado", so isUpdate is true; a stored
                        // Cancelado of true gives false != true, so Cancelado is set to false and
                        // Informacion to "Cancelado".
                        if (!gmeInfo.Cancelado != isUpdate) //Si es "Cancelado", se tiene que comparar con false, para saber si cambio o no de estatus
                        {
                            gmeInfo.Cancelado = !isUpdate;
                            gmeInfo.Informacion = isUpdate ? "Cancelado" : "Activo";

                            // The description changes only when CancelOnSatellite reports success;
                            // a false result leaves the stored row as it was, without any message.
                            if (gmeBAL.CancelOnSatellite(gmeInfo, fieldNames))
                            {
                                LoadingSplash.SetWaitFormDescription(string.Format("Actualizado el folio {0}", dr["Folio_Fiscal"].ToString()));
                            }
                        }
                    }

                }
                // The wait form closes only after the loop finishes normally.
                if (LoadingSplash.IsSplashFormVisible)
                {
                    LoadingSplash.CloseWaitForm();
                }
            }
            catch (Exception ex)
            {
                // Only the message text is carried into the new exception; the original is not
                // attached as an inner exception.
                throw new Exception(string.Format("CRITICAL ERROR ----- {0}", ex.Message));
            }
        }
    }
}
