/*
 * Runs a manual, interactive import of one CFDI XML file into the audit tables, driven by a small
 * WinForms dialog built in code. ShowFormTest collects the file, a log folder and two flags, and
 * GenericButton_Click packs them into a pipe-separated string that test_overwrite splits apart.
 * test_overwrite then validates and parses the XML as version 3.3 or as the older 3.2 layout, and
 * gathers taxes, payments, foreign-trade data and payroll receipts. It saves them through Save2,
 * once or once per payment or payroll entry. Per file it either leaves the file in place or moves
 * it into an error folder, and it writes an import log record. Afterwards it pushes any filled
 * client, supplier, worker and product datasets.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    internal partial class CLS_ImportarCFDISAT
    {
        #region Properties Section:

        /// <summary>
        /// Shows the test dialog, then imports the chosen XML; the XMLFile_ argument is replaced by
        /// the file picked in the dialog. Errors are caught at two levels: per file, where they
        /// become the log message and move the file, and overall, where they set ErrorMssg. Once
        /// the dialog returns a value, the closing "TEST finalizado" box always appears.
        /// </summary>
        public void test_overwrite(string XMLFile_)
        {
            // These start as empty objects so each has a value even if a branch below never
            // assigns it; addendaNumOrdenInfo is also passed into GetAddendanumOrden as an
            // argument.
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_AddendaNumOrden_Info addendaNumOrdenInfo = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_AddendaNumOrden_Info();
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_ValesDeDespensa_Info ValesDeDespensaInfo = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_ValesDeDespensa_Info();
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_EstadoDeCuentaCombustibleInfo estadoDeCuentaCombustibleInfo = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_EstadoDeCuentaCombustibleInfo();

            String strXMLFilePath_ = XMLFile_;
            // Blocks until the dialog closes; the result is empty when the user closes it without
            // a successful OK, and then the method returns before any message or import.
            String strValue = ShowFormTest("Overwite");
            if (string.IsNullOrEmpty(strValue))
                return;

            // The dialog result has four pipe-separated fields, e.g.
            // "C:\in\A.xml|C:\logs|True|False" gives the XML path, the log folder, show messages =
            // true and write log = false.
            strXMLFilePath_ = strValue.Split('|')[0].ToString();
            string strPathMssg = strValue.Split('|')[1].ToString();
            // The log file goes inside the chosen folder with a timestamped name; with no folder
            // the path is empty, but the dialog refuses an empty folder whenever the log box is
            // ticked.
            string strLog = string.IsNullOrEmpty(strPathMssg) ? string.Empty :
                System.IO.Path.Combine(strPathMssg, string.Format("Log{0}.txt", DateTime.Now.ToString("yyyyMMddHmmss")));
            // The flags come from bool.ToString on the dialog side ("True"/"False"), which
            // Convert.ToBoolean parses back.
            bool bolMssg = Convert.ToBoolean(strValue.Split('|')[2]);
            bool bolLog = Convert.ToBoolean(strValue.Split('|')[3]);

            try
            {

                string strErrorMssg = string.Empty;

                // The import log writer uses the book connection string from global configuration;
                // one record is saved per file in the finally block below.
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_Bitacora_BAL bitacoraBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_Bitacora_BAL()
                {
                    ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK
                };

                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess.CLS_SATProcess_DAL SATProcess_DAL =
                    new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess.CLS_SATProcess_DAL();

                LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_BitacoraInfo bitacoraInfo =
                    new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_BitacoraInfo();
                LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_gMaestraInfo gMaestraInfo =
                    new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_gMaestraInfo();

                BusinessLayer.CLS_gMaestraSAT_BAL gMaestraBAL = new BusinessLayer.CLS_gMaestraSAT_BAL();
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.CLS_gMaestraSAT_DAL gMaestraDAL =
                    new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.CLS_gMaestraSAT_DAL();

                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL compania_BAL =
                    new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL();
                // The company info is read once and handed to every CLS_IoXML_BAL created in the
                // loop.
                LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo CompaniaInfo =
                    compania_BAL.GetCompaniaInfo();

                // ConfGeneralInfo is class-level state; it is read again in the loop and in the
                // finally block to decide fuel-statement handling and the error folder.
                ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();

                // The default groupings and the company list are loaded once and shared by every
                // file's parser.
                List<LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_AgrupacionesInfo> AgrupacionesList_ =
                    new BusinessLayer.CLS_AgrupacionesSAT_BAL().GetAgreupacionesDefault();

                List<LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_CompConInfo> CompanyList_ =
                    new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer.CLS_ComConBAL().GetEntityObjects();

                ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();

                bool bDeleteFile = true;

                // With the messages flag, progress is shown in blocking message boxes; with the
                // log flag it is appended to the log file instead.
                if (bolMssg)
                    System.Windows.Forms.MessageBox.Show(string.Format("[{0}] {1}", DateTime.Now, "Termina de cargar la configuración general"));

                if (bolLog)
                    System.IO.File.AppendAllText(strLog, string.Format("[{0}] {1} {2}", DateTime.Now, "Termina de cargar la configuración general", Environment.NewLine));

                // Called once, before any file is processed.
                InicializarBooksAdicionales(gMaestraBAL);

                List<string> folders_complete = new List<string>();
                List<string> folders = new List<string>();
                List<string> UUIDList = new List<string>();

                int sonFaltantes = 0;

                // The list holds only the dialog's file, so the loop body runs once, but each step
                // inside is written per file.
                List<string> filesPath = new List<string>();
                filesPath.Add(strXMLFilePath_);
                ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();

                foreach (string sFilePath in filesPath)
                {
                    string strError = string.Empty;
                    bool boolMoveFile = true;

                    try
                    {
                        // Takes the file name without folder or extension as a provisional UUID,
                        // e.g. "C:\in\ABC.xml" gives "ABC". It is set before the existence check
                        // so a missing file still gets a log name. It is replaced by the parsed
                        // UUID once the XML is read.
                        UUIDActivo = sFilePath.Substring(sFilePath.LastIndexOf(@"\") + 1, sFilePath.LastIndexOf(@".") - sFilePath.LastIndexOf(@"\") - 1);
                        if (!System.IO.File.Exists(sFilePath))
                        {
                            // A missing file is not moved to the error folder; only its log record
                            // is written, carrying this message.
                            boolMoveFile = false;
                            throw new Exception("Por error del SAT, el archivo no se descargó.");
                        }

                        bitacoraInfo = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_BitacoraInfo();
                        // A fresh parser per file, carrying the shared company, configuration,
                        // grouping and company lists.
                        CLS_IoXML_BAL ioxmlBAL = new CLS_IoXML_BAL()
                        {
                            FacturakInfo = CompaniaInfo,
                            GralConfig = ConfGeneralInfo,
                            AgrupacionesList = AgrupacionesList_,
                            CompanyList = CompanyList_
                        };

                        // An invalid file skips all parsing and throws at the else below, so it is
                        // logged as an error and moved to the error folder.
                        if (ioxmlBAL.IsValid(sFilePath))
                        {
                            gMaestraInfo = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_gMaestraInfo();
                            // The raw XML text is kept on gMaestraInfo; it drives version
                            // detection and is copied into the log record.
                            gMaestraInfo.XML = ioxmlBAL.ReadTextFile(sFilePath, null);

                            // A first comprobante object is built from gMaestraInfo alone; the
                            // version-specific Create call below replaces it with one built from
                            // the parsed document.
                            Zalrevik.Core.EntityObjects.CLS_gComprobanteInfo gcomprobanteInfo_array =
                                LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer.CLS_IoXMLBAL.CreategComprobanteObject(null, gMaestraInfo);

                            // Both version objects exist whatever the branch, so the payroll
                            // mapping and the 3.2 fallback below always have an object to read.
                            Zalrevik.Core.EntityObjects.cfdv3_3.Comprobante comprobante33 = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3.Comprobante();
                            Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante comprobante32 = new Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante();

                            String sVersionComprobante = gMaestraBAL.GetVersionComprobante(gMaestraInfo.XML);
                            // Only the exact string "3.3" takes the 3.3 path; any other version
                            // value is loaded with the 3.2 model.
                            if (sVersionComprobante == "3.3")
                            {
                                comprobante33 = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(sFilePath);

                                gMaestraInfo = ioxmlBAL.GetXMLInfo3_3(gMaestraInfo, comprobante33, bitacoraInfo);
                                ioxmlBAL.SetRetencionesLocales33(comprobante33);

                                gcomprobanteInfo_array = ioxmlBAL.CreategComprobanteObject3_3(gcomprobanteInfo_array, comprobante33, sFilePath);

                                // From here on, the UUID read from the XML replaces the one taken
                                // from the file name, so the error file and log record use it.
                                UUIDActivo = gMaestraInfo.uuid;

                                if (bolMssg)
                                    System.Windows.Forms.MessageBox.Show(string.Format("[{0}] {1} : {2} {3} {4}", DateTime.Now, "Agrupación",
                                        gMaestraInfo.AgrupacionId, gMaestraInfo.Origen, gMaestraInfo.TipoComprobante));

                                // Addenda order number, food-voucher complement and, when enabled
                                // in configuration, the fuel account statement are extracted from
                                // the parsed data.
                                addendaNumOrdenInfo = GetAddendanumOrden(gMaestraInfo, addendaNumOrdenInfo);
                                ValesDeDespensaInfo = GetComplementoValesDeDespensa(gMaestraInfo);
                                if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                {
                                    estadoDeCuentaCombustibleInfo = GetEstadoDeCuentaCombustible(gMaestraInfo);
                                    if (estadoDeCuentaCombustibleInfo == null)
                                    {
                                        // A null fuel statement is flagged on SATProcess_DAL.
                                        SATProcess_DAL.IsNullEstadoDeCuentaCombustible = true;
                                    }
                                }

                                // Ticks in the name give each run its own file in the working
                                // directory; it records either the order number with its UUID or a
                                // not-found line.
                                string pathAgrupacionOverwriteLogFile = string.Format("{0}\\LOG_OVERWRITE_NUMORDEN{1}.txt",
                                    Environment.CurrentDirectory, DateTime.Now.Ticks);
                                using (System.IO.StreamWriter sw = System.IO.File.AppendText(pathAgrupacionOverwriteLogFile))
                                {
                                    if (addendaNumOrdenInfo != null)
                                    {
                                        sw.WriteLine("NumOrden: " + addendaNumOrdenInfo.numOrden + ", UUID: " + addendaNumOrdenInfo.UUID);
                                    }
                                    else
                                    {
                                        sw.WriteLine("No encontre el campo NumOrden.");
                                    }
                                    sw.Close();
                                }
                            }
                            else
                            {
                                try
                                {
                                    // Any load failure is rethrown unchanged to the per-file
                                    // catch.
                                    comprobante32 = Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(sFilePath);
                                }
                                catch (Exception) { throw; }

                                gMaestraInfo = ioxmlBAL.GetXMLInfo(gMaestraInfo, comprobante32, bitacoraInfo);
                                // The 3.2 path also sets the ISH tax on gMaestraInfo, passed by
                                // ref, while the 3.3 path sets local withholdings instead.
                                ioxmlBAL.SetImpuestoISH(ref gMaestraInfo, comprobante32);
                                gcomprobanteInfo_array = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer.CLS_IoXMLBAL.CreategComprobanteObject(gcomprobanteInfo_array, comprobante32, sFilePath);

                                UUIDActivo = gMaestraInfo.uuid;

                                addendaNumOrdenInfo = GetAddendanumOrden(gMaestraInfo, addendaNumOrdenInfo);
                                ValesDeDespensaInfo = GetComplementoValesDeDespensa(gMaestraInfo);
                                if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                {
                                    estadoDeCuentaCombustibleInfo = GetEstadoDeCuentaCombustible(gMaestraInfo);
                                    if (estadoDeCuentaCombustibleInfo == null)
                                    {
                                        SATProcess_DAL.IsNullEstadoDeCuentaCombustible = true;
                                    }
                                }
                            }

                            // Transferred and withheld taxes, payments and foreign-trade entries
                            // are read from the same ioxmlBAL instance that parsed the file; the
                            // payment count decides how saving is split below.
                            List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_ImpuestosTrasladosInfo> itList =
                                ioxmlBAL.GetImpuestosTrasladados();
                            List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_ImpuestosRetencionesInfo> irList = ioxmlBAL.GetImpuestosRetenidos();
                            List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_PagoSATInfo> pagoSATList =
                                ioxmlBAL.GetPagos();

                            if (bolMssg && pagoSATList.Count > 0)
                                System.Windows.Forms.MessageBox.Show(string.Format("[{0}] {1} : {2}", DateTime.Now, "Pagos", pagoSATList.Count));

                            List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior.CLS_ComercioExteriorSATInfo> comercioExteriorSATList =
                                ioxmlBAL.GetComercioExteriorList();

                            // Resolves logical names to the actual header and detail table names
                            // that Save2 writes to.
                            string impuestosTrasladoXMLTable = gMaestraDAL.GetHeaderTableName("Aud_ImpuestosTraslados");
                            string impuestosRetencionesXMLTable = gMaestraDAL.GetHeaderTableName("Aud_ImpuestosRetenciones");
                            string comprobanteHeaderTable = gMaestraDAL.GetHeaderTableName("gComprobanteSATENC");
                            string comprobanteDetalleTable = gMaestraDAL.GetDetailTableName("gComprobanteSATENC");

                            string paygrpHeaderTable = gMaestraDAL.GetHeaderTableName("ComplementosPagosPagoSAT");
                            string paygrpDoctoRelacionadoTable = gMaestraDAL.GetHeaderTableName("ComplementosPagosDoctoRelacionadoSAT");
                            string paygrpImpuestosTable = gMaestraDAL.GetHeaderTableName("ComplementosPagosImpuestosSAT");
                            string paygrpRetencionesTable = gMaestraDAL.GetHeaderTableName("ComplementosPagosRetencionSAT");
                            string paygrpTrasladosTable = gMaestraDAL.GetHeaderTableName("ComplementosPagosTrasladoSAT");
                            string recibosHeaderTable = gMaestraDAL.GetHeaderTableName("gRecibosSAT");

                            string ComercioExteriorHeaderTable = gMaestraDAL.GetHeaderTableName("ComercioExteriorSAT");
                            string ComercioExteriorMercanciaTable = gMaestraDAL.GetHeaderTableName("ComercioExteriorMercanciaSAT");
                            string MercanciaDescripcionEspecificaHeaderTable = gMaestraDAL.GetHeaderTableName("MercanciaDescripcionEspecificaSAT");

                            string ProductKeysTable = gMaestraDAL.GetHeaderTableName("Aud_ImpuestoProducto");
                            string addendaNumOrdenTable = gMaestraDAL.GetHeaderTableName("AddendaNumOrdenSAT");

                            string ValesDeDespensaHeaderTable = gMaestraDAL.GetHeaderTableName("ValesDeDespensaSAT");
                            String ValesDeDespensaDetailTable = gMaestraDAL.GetDetailTableName("ValesDeDespensaSAT");

                            string EstadoDeCuentaCombustibleTable = gMaestraDAL.GetHeaderTableName("EstadoDeCuentaCombustibleSAT");

                            BusinessLayer.CLS_ReciboSAT_BAL reciboBAL = new BusinessLayer.CLS_ReciboSAT_BAL();
                            LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante comprobanteRecibo = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante();

                            // The payroll lists start empty, so their Count checks below work for
                            // files that are not payroll receipts.
                            CFDLib.Entities.Complementos.Nomina12.NominaEntity reciboNomina1233Info = new CFDLib.Entities.Complementos.Nomina12.NominaEntity();
                            List<CFDLib.Entities.Complementos.Nomina12.NominaEntity> reciboNomina12Info = new List<CFDLib.Entities.Complementos.Nomina12.NominaEntity>();

                            CFDLib.Entities.NominaEntity reciboNomina33Info = new CFDLib.Entities.NominaEntity();
                            List<CFDLib.Entities.NominaEntity> reciboNominaInfo = new List<CFDLib.Entities.NominaEntity>();
                            // Only payroll receipts, as classified by the parser's Origen, build a
                            // receipt and read payroll complements.
                            if (gMaestraInfo.Origen == "Recibos de Nómina")
                            {
                                if (sVersionComprobante == "3.3")
                                {
                                    #region Recibos Nomina 12

                                    // Copies a 3.3 receipt into the 3.2 shape so that the receipt
                                    // layer can take one object type for both versions; the
                                    // complement's raw Any content is carried over as is.
                                    comprobanteRecibo.Complemento = new Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteComplemento();

                                    comprobanteRecibo.Complemento.Any = comprobante33.Complemento.Any;
                                    comprobanteRecibo.Emisor = new Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteEmisor();
                                    comprobanteRecibo.Emisor.rfc = comprobante33.Emisor.Rfc;
                                    comprobanteRecibo.Emisor.nombre = comprobante33.Emisor.Nombre;

                                    comprobanteRecibo.Receptor = new Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteReceptor();
                                    comprobanteRecibo.Receptor.rfc = comprobante33.Receptor.Rfc;
                                    comprobanteRecibo.Receptor.nombre = comprobante33.Receptor.Nombre;
                                    // The 3.3 layout has no receiver address here, so every
                                    // address field is set to an empty string.
                                    comprobanteRecibo.Receptor.Domicilio = new Zalrevik.Core.EntityObjects.cfdv3_2.t_Ubicacion();
                                    comprobanteRecibo.Receptor.Domicilio.calle = "";
                                    comprobanteRecibo.Receptor.Domicilio.noExterior = "";
                                    comprobanteRecibo.Receptor.Domicilio.noInterior = "";
                                    comprobanteRecibo.Receptor.Domicilio.referencia = "";
                                    comprobanteRecibo.Receptor.Domicilio.colonia = "";
                                    comprobanteRecibo.Receptor.Domicilio.localidad = "";
                                    comprobanteRecibo.Receptor.Domicilio.municipio = "";
                                    comprobanteRecibo.Receptor.Domicilio.estado = "";
                                    comprobanteRecibo.Receptor.Domicilio.pais = "";
                                    comprobanteRecibo.Receptor.Domicilio.codigoPostal = "";

                                    comprobanteRecibo.serie = comprobante33.Serie;
                                    comprobanteRecibo.folio = comprobante33.Folio;
                                    comprobanteRecibo.Moneda = comprobante33.Moneda;
                                    // TipoCambio is a string in the 3.2 model, hence the
                                    // conversion.
                                    comprobanteRecibo.TipoCambio = comprobante33.TipoCambio.ToString();
                                    comprobanteRecibo.metodoDePago = comprobante33.MetodoPago;
                                    comprobanteRecibo.condicionesDePago = comprobante33.CondicionesDePago;
                                    comprobanteRecibo.formaDePago = comprobante33.FormaPago;
                                    comprobanteRecibo.subTotal = comprobante33.SubTotal;
                                    comprobanteRecibo.total = comprobante33.Total;

                                    comprobanteRecibo.Conceptos = new List<Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteConcepto>();
                                    // Each 3.3 concept is mapped field by field; the unit key
                                    // (ClaveUnidad) goes into the 3.2 unit field.
                                    foreach (Zalrevik.Core.EntityObjects.cfdv3_3.ComprobanteConcepto con in comprobante33.Conceptos)
                                    {
                                        var conncepto = new Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteConcepto();
                                        conncepto.cantidad = con.Cantidad;
                                        conncepto.descripcion = con.Descripcion;
                                        conncepto.importe = con.Importe;
                                        conncepto.noIdentificacion = con.NoIdentificacion;
                                        conncepto.unidad = con.ClaveUnidad;
                                        conncepto.valorUnitario = con.ValorUnitario;
                                        comprobanteRecibo.Conceptos.Add(conncepto);
                                    }
                                    // Indexing [0] requires the 3.3 document to have at least one
                                    // concept.
                                    comprobanteRecibo.Conceptos[0].descripcion = comprobante33.Conceptos[0].Descripcion;
                                    #endregion
                                }
                                else
                                {
                                    // For other versions the already parsed 3.2 document is used
                                    // directly as the receipt.
                                    comprobanteRecibo = comprobante32;
                                }

                                System.Data.DataSet dsXML = new System.Data.DataSet();
                                // DataSet.ReadXml infers a table per element name, so the payroll
                                // complement shows up as a "Nomina" table.
                                dsXML.ReadXml(sFilePath);

                                List<LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset> historicListDatasets =
                                    new List<LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset>();

                                string recibosVersion = "";
                                // Without a Nomina table with rows, or without a Version column,
                                // both payroll lists stay empty and the file is saved once as an
                                // ordinary receipt.
                                if ((dsXML != null) && (dsXML.Tables.Contains("Nomina")) && (dsXML.Tables["Nomina"].Rows.Count > 0))
                                {
                                    if (dsXML.Tables["Nomina"].Columns.Contains("Version"))
                                    {
                                        // Version "1.2" builds Nomina 1.2 entities from the
                                        // DataSet; any other value is read as 1.1 directly from
                                        // the file.
                                        if (dsXML.Tables["Nomina"].Rows[0]["Version"].ToString() == "1.2")
                                        {
                                            recibosVersion = "1.2";
                                            reciboNomina12Info = reciboBAL.CreateNomina12Object3_3_List(dsXML, comprobanteRecibo);
                                        }
                                        else
                                        {
                                            recibosVersion = "1.1";
                                            reciboNominaInfo = reciboBAL.CreateNominaObject_List(sFilePath, comprobanteRecibo);
                                        }
                                    }
                                }
                            }

                            // Passed by ref to every Save2 call, so it is shared across all saves
                            // of this file.
                            int inconsistenciasXMLCount = 0;

                            // With no payments and no payroll entries, everything is saved in one
                            // call with the full lists.
                            if (pagoSATList.Count == 0 && reciboNomina12Info.Count == 0 && reciboNominaInfo.Count == 0)
                            {
                                string strResult = gMaestraDAL.Save2(gMaestraInfo, gcomprobanteInfo_array, itList, irList,
                                    "Aud_ImpuestosTraslados", "Aud_ImpuestosRetenciones", comprobanteHeaderTable, comprobanteDetalleTable, ProductKeysTable,
                        paygrpHeaderTable, paygrpDoctoRelacionadoTable, paygrpImpuestosTable, paygrpRetencionesTable, paygrpTrasladosTable,
                                    ref inconsistenciasXMLCount, pagoSATList,
                                    reciboNomina12Info, recibosHeaderTable, comprobanteRecibo, reciboNomina33Info,
                                    comercioExteriorSATList, ComercioExteriorHeaderTable,
                                    ComercioExteriorMercanciaTable, MercanciaDescripcionEspecificaHeaderTable,
                                    null, "", null, "",
                                    "", null, "");
                                // Save2 reports failure as a non-empty string, turned into an
                                // exception so the file is logged and moved as an error.
                                if (!string.IsNullOrEmpty(strResult))
                                    throw new Exception(strResult);
                            }
                            else
                            {
                                // Base UUID kept so each split record gets a distinct suffix.
                                string uuid = gMaestraInfo.uuid;

                                if (pagoSATList.Count > 0)
                                {
                                    // Each payment is saved on its own with a one-element list.
                                    // The first keeps the base UUID and later ones get "-i", so
                                    // payments for UUID U are saved as U, U-1 and U-2.
                                    for (int i = 0; i < pagoSATList.Count; i++)
                                    {
                                        List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_PagoSATInfo> monoPagoList =
                                            new List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_PagoSATInfo>();
                                        monoPagoList.Add(pagoSATList[i]);
                                        if (i > 0)
                                        {
                                            gMaestraInfo.uuid = string.Format("{0}-{1}", uuid, i.ToString());
                                            gcomprobanteInfo_array.UUID = string.Format("{0}-{1}", uuid, i.ToString());
                                        }

                                        // The payroll list passed here is empty unless the file
                                        // also carried payroll entries.
                                        string strResult = gMaestraDAL.Save2(gMaestraInfo, gcomprobanteInfo_array, itList, irList,
                                            "Aud_ImpuestosTraslados", "Aud_ImpuestosRetenciones", comprobanteHeaderTable, comprobanteDetalleTable, ProductKeysTable,
                                paygrpHeaderTable, paygrpDoctoRelacionadoTable, paygrpImpuestosTable, paygrpRetencionesTable, paygrpTrasladosTable,
                                            ref inconsistenciasXMLCount, monoPagoList,
                                            reciboNomina12Info, recibosHeaderTable, comprobanteRecibo, reciboNomina33Info,
                                            comercioExteriorSATList, ComercioExteriorHeaderTable,
                                            ComercioExteriorMercanciaTable, MercanciaDescripcionEspecificaHeaderTable,
                                            null, "", null, "",
                                            "", null, "");

                                        if (bolMssg)
                                            System.Windows.Forms.MessageBox.Show(string.Format("[{0}] {1} : {2}", DateTime.Now, "Termina de guardar el comprobante con pago", strResult));
                                        if (!string.IsNullOrEmpty(strResult))
                                            throw new Exception(strResult);
                                    }
                                }

                                if (reciboNomina12Info.Count > 0)
                                {
                                    // Nomina 1.2 entries are split the same way, one entity per
                                    // Save2 call with the same UUID suffix scheme.
                                    for (int i = 0; i < reciboNomina12Info.Count; i++)
                                    {
                                        List<CFDLib.Entities.Complementos.Nomina12.NominaEntity> monoNominaList =
                                            new List<CFDLib.Entities.Complementos.Nomina12.NominaEntity>();
                                        monoNominaList.Add(reciboNomina12Info[i]);
                                        if (i > 0)
                                        {
                                            gMaestraInfo.uuid = string.Format("{0}-{1}", uuid, i.ToString());
                                            gcomprobanteInfo_array.UUID = string.Format("{0}-{1}", uuid, i.ToString());
                                        }

                                        string strResult = gMaestraDAL.Save2(gMaestraInfo, gcomprobanteInfo_array, itList, irList,
                                            "Aud_ImpuestosTraslados", "Aud_ImpuestosRetenciones", comprobanteHeaderTable, comprobanteDetalleTable, ProductKeysTable,
                                paygrpHeaderTable, paygrpDoctoRelacionadoTable, paygrpImpuestosTable, paygrpRetencionesTable, paygrpTrasladosTable,
                                            ref inconsistenciasXMLCount, pagoSATList,
                                            monoNominaList, recibosHeaderTable, comprobanteRecibo, reciboNomina33Info,
                                            comercioExteriorSATList, ComercioExteriorHeaderTable,
                                            ComercioExteriorMercanciaTable, MercanciaDescripcionEspecificaHeaderTable,
                                            null, "", null, "",
                                            "", null, "");

                                        if (bolMssg)
                                            System.Windows.Forms.MessageBox.Show(string.Format("[{0}] {1} : {2}", DateTime.Now, "Termina de guardar el comprobante con nomina12", strResult));
                                        if (!string.IsNullOrEmpty(strResult))
                                            throw new Exception(strResult);
                                    }
                                }

                                if (reciboNominaInfo.Count > 0)
                                {
                                    // Nomina 1.1 entries are passed one by one in the
                                    // single-entity argument instead of a one-element list.
                                    for (int i = 0; i < reciboNominaInfo.Count; i++)
                                    {
                                        if (i > 0)
                                        {
                                            gMaestraInfo.uuid = string.Format("{0}-{1}", uuid, i.ToString());
                                            gcomprobanteInfo_array.UUID = string.Format("{0}-{1}", uuid, i.ToString());
                                        }

                                        string strResult = gMaestraDAL.Save2(gMaestraInfo, gcomprobanteInfo_array, itList, irList,
                                            "Aud_ImpuestosTraslados", "Aud_ImpuestosRetenciones", comprobanteHeaderTable, comprobanteDetalleTable, ProductKeysTable,
                                paygrpHeaderTable, paygrpDoctoRelacionadoTable, paygrpImpuestosTable, paygrpRetencionesTable, paygrpTrasladosTable,
                                            ref inconsistenciasXMLCount, pagoSATList,
                                            reciboNomina12Info, recibosHeaderTable, comprobanteRecibo, reciboNominaInfo[i],
                                            comercioExteriorSATList, ComercioExteriorHeaderTable,
                                            ComercioExteriorMercanciaTable, MercanciaDescripcionEspecificaHeaderTable,
                                            null, "", null, "",
                                            "", null, "");

                                        if (bolMssg)
                                            System.Windows.Forms.MessageBox.Show(string.Format("[{0}] {1} : {2}", DateTime.Now, "Termina de guardar el comprobante con nomina11", strResult));
                                        // The first failed save stops the loop; earlier splits
                                        // have already gone through Save2.
                                        if (!string.IsNullOrEmpty(strResult))
                                            throw new Exception(strResult);
                                    }
                                }
                            }

                            Zalrevik.Core.BusinessLayer.CLS_AdditionalComponentsBAL addtionalcompBAL =
                                new Zalrevik.Core.BusinessLayer.CLS_AdditionalComponentsBAL();

                            try
                            {
                                // Fills the class's client, supplier, worker and product datasets
                                // by ref from the file; any error here is swallowed, so it does
                                // not mark the import as failed.
                                addtionalcompBAL.FillAdditionalBooks(gMaestraInfo.Origen, sFilePath,
                                ref ClientsDataset, ref SuppliersDataset, ref TrabajadorDataset, ref ProductDataset,
                                ref SupplierProductDataset, ref TrabajadorProductDataset);
                            }
                            catch (Exception) { }
                        }
                        else
                            throw new Exception("El archivo XML no es válido");
                    }
                    catch (Exception ex)
                    {
                        // Shows the error, then keeps it for the log: it is run through
                        // StringLimit with a limit of 100 and "...", then through sqlEscape.
                        System.Windows.Forms.MessageBox.Show(ex.Message);
                        strErrorMssg = PROCNASA.Funciones.sqlEscape(PROCNASA.Funciones.StringLimit(ex.Message, 100, "..."));
                    }
                    finally
                    {
                        // The error folder lives under the issued-invoices folder from
                        // configuration. For example, "D:\Emitidas" gives
                        // "D:\Emitidas\ERRORES_IMPORTAR\<UUID>.xml".
                        if (boolMoveFile)
                        {
                            string strPathErrores = string.Format(@"{0}\ERRORES_IMPORTAR\", ConfGeneralInfo.FolderFacturasEmitidas);
                            if (!System.IO.Directory.Exists(strPathErrores))
                                System.IO.Directory.CreateDirectory(strPathErrores);
                            string strPathNewFile = System.IO.Path.Combine(strPathErrores, string.Format("{0}.xml", UUIDActivo));
                            // An earlier file with the same name is removed first, because
                            // File.Move throws if the destination already exists.
                            if (System.IO.File.Exists(strPathNewFile))
                                System.IO.File.Delete(strPathNewFile);
                            if (string.IsNullOrEmpty(strErrorMssg))
                            {
                                if (!bDeleteFile)
                                    if (System.IO.File.Exists(sFilePath))
                                        System.IO.File.Delete(sFilePath);
                            }
                            else
                            {
                                // Only a failed import moves the source file into the error
                                // folder.
                                if (System.IO.File.Exists(sFilePath))
                                    System.IO.File.Move(sFilePath, strPathNewFile);
                            }
                            // The message gains the error-file path so the log shows where the
                            // file went.
                            if (!string.IsNullOrEmpty(strErrorMssg)) strErrorMssg = string.Format("{0} [{1}]", strErrorMssg, strPathNewFile);
                        }

                        // A new record replaces the one handed to the parser; it is written
                        // whether the import succeeded ("OK") or failed (the error text).
                        bitacoraInfo = new Zalrevik.Core.EntityObjects.CLS_BitacoraInfo();
                        bitacoraInfo.Message = string.IsNullOrEmpty(strErrorMssg) ? "OK" : strErrorMssg;
                        bitacoraInfo.Evento = "Importación";
                        bitacoraInfo.FileName = UUIDActivo + ".xml";
                        bitacoraInfo.FullFileName = sFilePath;
                        bitacoraInfo.FechaImportacion = DateTime.Now;
                        // Without parsed data, the XML is blank and the origin falls back to
                        // "Desconocido".
                        if (gMaestraInfo != null)
                        {
                            bitacoraInfo.XML = string.IsNullOrEmpty(gMaestraInfo.XML) ? "" : gMaestraInfo.XML;
                            bitacoraInfo.Origen = string.IsNullOrEmpty(gMaestraInfo.Origen) ? "Desconocido" : gMaestraInfo.Origen;
                        }
                        else
                        {
                            bitacoraInfo.XML = "";
                            bitacoraInfo.Origen = "Desconocido";
                        }
                        bitacoraInfo.FechaDeEvento = System.DateTime.Now;
                        bitacoraInfo.Usuario = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login;

                        // Written once per file, after the move.
                        bitacoraBAL.Save(bitacoraInfo);
                    }
                }

                try
                {
                    // Each dataset is written back only when its auto-import flag is on and it
                    // holds header rows; any failure here is swallowed.
                    if (AutoImmportClient && ClientsDataset != null && ClientsDataset.HeaderTable.Rows.Count > 0)
                        ClientsDataset.Update();
                    if (AutoImmportSupplier && SuppliersDataset != null && SuppliersDataset.HeaderTable.Rows.Count > 0)
                        SuppliersDataset.Update();
                    if (AutoImmportTrabajador && TrabajadorDataset != null && TrabajadorDataset.HeaderTable.Rows.Count > 0)
                        TrabajadorDataset.Update();
                    if (AutoImmportProduct && ProductDataset != null && ProductDataset.HeaderTable.Rows.Count > 0)
                        ProductDataset.Update();
                    if (AutoImportSupplierProduct && SupplierProductDataset != null && SupplierProductDataset.HeaderTable.Rows.Count > 0)
                        SupplierProductDataset.Update();
                    if (AutoImportTrabajadorProduct && TrabajadorProductDataset != null && TrabajadorProductDataset.HeaderTable.Rows.Count > 0)
                        TrabajadorProductDataset.Update();
                }
                catch { }
            }
            catch (Exception ex)
            {
                // Errors outside the per-file loop, such as a failed configuration load, end up in
                // ErrorMssg with a "Test_Overwrite:" prefix.
                System.Windows.Forms.MessageBox.Show(ex.Message);
                ErrorMssg = string.Format("Test_Overwrite:{0}", ex.Message);
            }
            finally
            {
                System.Windows.Forms.MessageBox.Show("TEST finalizado");
            }
        }

        /// <summary>
        /// Builds the test dialog in code and returns the ResultLabel text after it closes:
        /// "file|logFolder|True/False|True/False" on a successful OK, otherwise empty. Every
        /// control is added directly to the form, so the handlers find them by Name through
        /// f.Controls.
        /// </summary>
        public String ShowFormTest(string Opcion = "")
        {
            System.Windows.Forms.Form f = new System.Windows.Forms.Form();
            f.Name = "TestXML";
            f.Text = "Test XML " + Opcion;
            f.Size = new System.Drawing.Size(300, 300);

            System.Windows.Forms.Label l = new System.Windows.Forms.Label();
            l.Dock = System.Windows.Forms.DockStyle.Bottom;
            l.Text = "Archivo XML";
            f.Controls.Add(l);

            System.Windows.Forms.TextBox t = new System.Windows.Forms.TextBox();
            t.Dock = System.Windows.Forms.DockStyle.Bottom;
            t.Name = "FileNameTextBox";
            // Both text boxes share one double-click handler that picks a file or a folder
            // depending on the box's Name.
            t.DoubleClick += GenericTextBox_DoubleClick;
            f.Controls.Add(t);

            l = new System.Windows.Forms.Label();
            l.Dock = System.Windows.Forms.DockStyle.Bottom;
            l.Text = "Ruta de Log";
            f.Controls.Add(l);

            t = new System.Windows.Forms.TextBox();
            t.Dock = System.Windows.Forms.DockStyle.Bottom;
            t.Name = "LogTextBox";
            t.DoubleClick += GenericTextBox_DoubleClick;
            f.Controls.Add(t);

            System.Windows.Forms.Button b = new System.Windows.Forms.Button();
            b.Dock = System.Windows.Forms.DockStyle.Bottom;
            b.Name = "OKButton";
            b.Text = "OK";
            b.Click += GenericButton_Click;
            f.Controls.Add(b);

            l = new System.Windows.Forms.Label();
            l.Dock = System.Windows.Forms.DockStyle.Bottom;
            // A hidden carrier for the result; GenericButton_Click writes into it, and
            // ShowFormTest reads it once the dialog closes.
            l.Name = "ResultLabel";
            l.Text = "";
            f.Controls.Add(l);

            System.Windows.Forms.CheckBox chk = new System.Windows.Forms.CheckBox();
            chk.Dock = System.Windows.Forms.DockStyle.Bottom;
            chk.Name = "MessagesCheckBox";
            chk.Text = "Mostrar mensajes durante el proceso";
            f.Controls.Add(chk);

            chk = new System.Windows.Forms.CheckBox();
            chk.Dock = System.Windows.Forms.DockStyle.Bottom;
            chk.Name = "LogCheckBox";
            chk.Text = "Guardar mensajes durante el proceso [Ruta de Log]";
            f.Controls.Add(chk);

            // Modal; returns when GenericButton_Click closes the form or the user closes the
            // window.
            f.ShowDialog();
            return f.Controls["ResultLabel"].Text;
        }
        private void GenericTextBox_DoubleClick(object sender, EventArgs e)
        {
            System.Windows.Forms.TextBox t = (System.Windows.Forms.TextBox)sender;
            // The cast holds because the text boxes are added straight to the form.
            System.Windows.Forms.Form f = (System.Windows.Forms.Form)t.Parent;

            if (t.Name == "FileNameTextBox")
            {
                System.Windows.Forms.OpenFileDialog o = new System.Windows.Forms.OpenFileDialog();
                o.Filter = "Archivos XML|*.XML";
                o.ShowDialog();
                // A cancelled dialog leaves FileName empty, so the existence check keeps the
                // current text.
                if (System.IO.File.Exists(o.FileName))
                    f.Controls["FileNameTextBox"].Text = o.FileName;
            }
            if (t.Name == "LogTextBox")
            {
                System.Windows.Forms.FolderBrowserDialog o = new System.Windows.Forms.FolderBrowserDialog();
                o.ShowDialog();
                // Likewise, a cancelled folder dialog leaves the text box unchanged.
                if (System.IO.Directory.Exists(o.SelectedPath))
                    f.Controls["LogTextBox"].Text = o.SelectedPath;
            }
        }
        private void GenericButton_Click(object sender, EventArgs e)
        {
            System.Windows.Forms.Button b = (System.Windows.Forms.Button)sender;
            System.Windows.Forms.Form f = (System.Windows.Forms.Form)b.Parent;

            try
            {
                var strXMLFile1 = f.Controls["FileNameTextBox"].Text;
                var strLogFile = f.Controls["LogTextBox"].Text;
                var bolMssg = ((System.Windows.Forms.CheckBox)f.Controls["MessagesCheckBox"]).Checked;
                var bolLog = ((System.Windows.Forms.CheckBox)f.Controls["LogCheckBox"]).Checked;

                // The XML file must be given and exist. The log folder is checked only when
                // logging is ticked, so the message box flag alone needs no folder.
                if (string.IsNullOrEmpty(strXMLFile1)) throw new Exception("Falta capturar Archivo XML");
                if (!System.IO.File.Exists(strXMLFile1)) throw new Exception("No existe el archivo XML");
                if (bolLog)
                    if (string.IsNullOrEmpty(strLogFile)) throw new Exception("Falta capturar Directorio de Log");
                if (bolLog)
                    if (!System.IO.Directory.Exists(strLogFile)) throw new Exception("Falta capturar Directorio de Log");

                // Booleans format as "True"/"False", matching what Convert.ToBoolean expects in
                // test_overwrite.
                f.Controls["ResultLabel"].Text = string.Format("{0}|{1}|{2}|{3}", strXMLFile1, strLogFile, bolMssg, bolLog);
                f.Close();
            }
            catch (Exception ex)
            {
                // On a validation failure the form stays open, so the user can correct the input
                // and press OK again.
                System.Windows.Forms.MessageBox.Show(string.Format("GenericButton_Click:{0}", ex.Message));
            }
        }


        public string PathXMLs { get; set; }
        public System.Data.DataTable dtImported { get; set; }

        public int ProgressImport { get; set; }
        public string MssgByXML { get; set; }
        public string MssgGeneral { get; set; }
        public LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo WSSolicitudInfo { get; set; }
        #endregion
    }
}
