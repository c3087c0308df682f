/*
 * Pulls stored CFDI XML from the book database, either for a date range or for a list of UUIDs,
 * and parses each comprobante as version 3.3 or 3.2. From each one it gathers clients, suppliers,
 * employees, products, supplier products, payroll concepts and tax lines into in-memory staging
 * DataTables, one per book, chosen by the Import* flags. Each staging table is registered once per
 * cycle in dtLogUpload. ImportData then creates a SQL table for every registered book, inserts its
 * rows deduplicated by key, and runs csp_UTILIDADES_IMPORTAR_DATOS. GetData must run before
 * ProcessCFDIs, and both report progress through CallBack, which must be assigned first.
 */
using Ionic.Zip;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Xml;
using System.Linq;
using CFDLib;
using LORVAVEX.PROCNASA.DataAccess;
using static LORVAVEX.PROCNASA.GLOBAL;
using LORVAVEX.PROCNASA.BackgroundTask;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using System.Text.RegularExpressions;
using System.Xml.XPath;
using System.Xml.Serialization;
using System.Text;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer;
using System.Data.SqlClient;
using cfdv3_3 = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3;
using cfdv3_2 = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    /// <summary>
    /// Holds the state of one import cycle: dtCFDIs from GetData, the staging tables filled by
    /// ReadXML, and the dtLogUpload registry. ImportData resets all of these to null, so the next
    /// cycle has to begin again with GetData.
    /// </summary>
    public class CLS_UtilImport
    {
        /// <summary>
        /// Staging tables, one per book. ReadXML creates each one the first time its flag is seen
        /// on, and the table keeps gaining rows across every CFDI of the run. ImportData sets it
        /// back to null.
        /// </summary>
        private DataTable dtClient;
        private DataTable dtSupplier;
        private DataTable dtEmployee;
        private DataTable dtProduct;
        private DataTable dtSupProduct;
        private DataTable dtEmployeeConcept;
        private DataTable dtTraslados;
        private DataTable dtRetenciones;
        /// <summary>
        /// Registry of books to upload, keyed by Book. Each row holds the timestamped SQL table
        /// name, the Columns list that GetTemplateFields fills in, the key columns passed as
        /// Return_Columns, and the Delete_Data flag for the stored procedure. AddRowMovementLog and
        /// AddBook build it.
        /// </summary>
        private DataTable dtLogUpload;
        /// <summary>
        /// Period set by GetData. It is used for the SQL date filter and repeated in each progress
        /// message of ProcessCFDIs.
        /// </summary>
        private DateTime _InitialDate;
        private DateTime _FinalDate;
        /// <summary>
        /// Final summary text that ProcessCFDIs sends with the FinishProcess event.
        /// </summary>
        private string _strMessage = string.Empty;
        /// <summary>
        /// Columns removed from every staging header table right after it is created.
        /// DataColumnCollection.Remove throws when a name is absent, so each book's header table
        /// must contain all eleven of these columns.
        /// </summary>
        private string[] _strColumnsGosocket = new string[]{"SISEMP","SISDIR","SISCONTR","SISEDOCIV","SISSEXO","SISCODESC","SISFECINGITV","SISFECANTER","SISCODBANCO","SISPUESTOS","SISCIUDAD"};
        /// <summary>
        /// Used only to read the comprobante version in ReadXML.
        /// </summary>
        private CLS_gMaestraSAT_BAL objMaestraBAL = new CLS_gMaestraSAT_BAL();

        /// <summary>
        /// Receiver of all progress and UI events. GetData, ProcessCFDIs and ExecuteAuto call it
        /// without a null check, so it must be set before any of them runs.
        /// </summary>
        private LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundCallBack _CallBack = null;
        public LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundCallBack CallBack
        {
            get { return _CallBack; }
            set { _CallBack = value; }
        }

        /// <summary>
        /// When on, ReadXML collects traslados and retenciones from every CFDI, whatever its RFC
        /// classification.
        /// </summary>
        private bool _IMPORT_TAXES;
        public bool ImportTaxes
        {
            get { return _IMPORT_TAXES; }
            set { _IMPORT_TAXES = value; }
        }

        /// <summary>
        /// Each Import* flag switches one section of ReadXML on or off. The flags are read again
        /// for every CFDI, so changing one during a run only affects the documents that follow.
        /// </summary>
        private bool _IMPORT_CLIENT;
        public bool ImportClient
        {
            get { return _IMPORT_CLIENT; }
            set { _IMPORT_CLIENT = value; }
        }

        private bool _IMPORT_SUPPLIER;
        public bool ImportSupplier
        {
            get { return _IMPORT_SUPPLIER; }
            set { _IMPORT_SUPPLIER = value; }
        }

        private bool _IMPORT_EMPLOYEE;
        public bool ImportEmployee
        {
            get { return _IMPORT_EMPLOYEE; }
            set { _IMPORT_EMPLOYEE = value; }
        }

        private bool _IMPORT_PRODUCT;
        public bool ImportProduct
        {
            get { return _IMPORT_PRODUCT; }
            set { _IMPORT_PRODUCT = value; }
        }

        private bool _IMPORT_SUPPLIER_PRODUCT;
        public bool ImportSupplierProduct
        {
            get { return _IMPORT_SUPPLIER_PRODUCT; }
            set { _IMPORT_SUPPLIER_PRODUCT = value; }
        }

        private bool _IMPORT_EMPLOYEE_CONCEPT;
        public bool ImportEmployeeConcept
        {
            get { return _IMPORT_EMPLOYEE_CONCEPT; }
            set { _IMPORT_EMPLOYEE_CONCEPT = value; }
        }

        /// <summary>
        /// Unlike the other flags, this one makes ReadXML write straight to BL_FACTURA_CONCEPTOS
        /// for each CFDI instead of filling a staging table.
        /// </summary>
        private bool _IMPORT_CONCEPT;
        public bool  ImportConcept
        {
            get { return _IMPORT_CONCEPT; }
            set { _IMPORT_CONCEPT = value; }
        }

        /// <summary>
        /// Step selector for ExecuteAuto. Only the exact, case-sensitive values "getData" and
        /// "ProcessData" do anything.
        /// </summary>
        private string _AUTOStep;
        public string AUTOStep
        {
            get { return _AUTOStep; }
            set { _AUTOStep = value; }
        }

        /// <summary>
        /// _CompanyInfo starts out null, so a new instance always loads the company info, whose Rfc
        /// ValidateRFC compares against. It also creates the empty dtLogUpload registry.
        /// </summary>
        public CLS_UtilImport()
        {
            if (CompanyInfo == null)
                CompanyInfo = new CLS_CompaniaBAL().GetCompaniaInfo();
            AddRowMovementLog();
        }

        private CLS_CompaniaInfo _CompanyInfo;
        public CLS_CompaniaInfo CompanyInfo
        {
            get { return _CompanyInfo; }
            set { _CompanyInfo = value; }
        }

        /// <summary>
        /// Result of GetData, with columns CFDI_ID, NUMERO, UUID and FE_XML_STR. ProcessCFDIs reads
        /// it, and ImportData clears it.
        /// </summary>
        private DataTable _dtCFDIs;
        public DataTable dtCFDIs
        {
            get { return _dtCFDIs;}
            set { _dtCFDIs = value;}
        }

        /// <summary>
        /// Block key used by the ImportConcept section, both to find the existing concept and to
        /// tag the rows it inserts. Defaults to 0.
        /// </summary>
        private int _Concept_CVE_BLOQ = 0;
        public int Concept_CVE_BLOQ {
            get { return _Concept_CVE_BLOQ; }
            set { _Concept_CVE_BLOQ = value; }
        }
        #region "Metodos para obtención de xml obtenidos del web services"
        /// <summary>
        /// Loads the CFDIs to process into dtCFDIs. If UUIDs is empty, it selects by issue date
        /// within the given period and leaves out transaction type 18. Otherwise it selects only
        /// the listed UUIDs and ignores both the dates and the type filter.
        /// </summary>
        public void GetData (DateTime _InitialDate, DateTime _FinalDate, string UUIDs)
        {
            // Disables the controls and clears the grid first; the last two events at the end load
            // the result and turn the controls back on.
            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "btnControls", BoolValue = false });
            this._InitialDate = _InitialDate;
            this._FinalDate = _FinalDate;
            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "GridData", TableValue = null });
            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "GetData" });

            // Widens the range to whole days. For example, an initial date at 14:30 and a final
            // date at 09:00 give start at 00:00:00 of the first day and finish at 23:59:59 of the
            // last day, and BETWEEN includes both ends.
            DateTime start = new DateTime(this._InitialDate.Year, this._InitialDate.Month, this._InitialDate.Day, 00, 00, 00);
            DateTime finish = new DateTime(this._FinalDate.Year, this._FinalDate.Month, this._FinalDate.Day, 23, 59, 59);
            string strQuery =
                string.Format(@"SELECT ISNULL(FA.NUMERO,ISNULL(FAR.NUMERO,PAG.NUMERO)) AS CFDI_ID, ISNULL(FA.NUMERO,ISNULL(FAR.NUMERO,PAG.NUMERO)) AS NUMERO, a.UUID, FE_XML_STR FROM ARCHIVOS_GENERADOS_FE a INNER JOIN 
                                FACTURAS FA ON FA.DOCUMENTO_ID = a.DOCUMENTO_ID AND FA.TIPO_TRANSACCION = a.TIPO_TRANSACCION
                                LEFT JOIN FACTURAS_RENTAS FAR ON FAR.DOCUMENTO_ID = a.DOCUMENTO_ID AND FAR.TIPO_TRANSACCION = a.TIPO_TRANSACCION
                                LEFT JOIN PAGOS_CLIENTES PAG ON PAG.Documento_ID = a.DOCUMENTO_ID AND PAG.TIPO_TRANSACCION = a.TIPO_TRANSACCION
                                WHERE a.TIPO_TRANSACCION NOT IN (18) AND
                                (a.COM_FEC BETWEEN '{0}' AND '{1}')", start.ToString("yyyy-MM-dd HH:mm:ss"), finish.ToString("yyyy-MM-dd HH:mm:ss"));
            // UUID mode. The list is parsed here and bound as SQL parameters instead of being
            // formatted into the query text.
            if(!string.IsNullOrEmpty(UUIDs))
            {
                // Splits on commas and strips spaces and single quotes around each entry, dropping
                // empty ones. For example, " 'A1', B2 ,," becomes ["A1", "B2"].
                List<string> uuidList = UUIDs.Split(',')
                                             .Select(x => x.Trim().Trim('\'').Trim())
                                             .Where(x => x.Length > 0)
                                             .ToList();
                // One placeholder per UUID in list order (@UUID0, @UUID1, …). The loop below pairs
                // each one with uuidList at the same index.
                List<string> paramNames = uuidList.Select((x, i) => "@UUID" + i).ToList();

                strQuery = string.Format(@"SELECT ISNULL(FA.NUMERO,ISNULL(FAR.NUMERO,PAG.NUMERO)) AS CFDI_ID, ISNULL(FA.NUMERO,ISNULL(FAR.NUMERO,PAG.NUMERO)) AS NUMERO, a.UUID, FE_XML_STR FROM ARCHIVOS_GENERADOS_FE a INNER JOIN 
                                FACTURAS FA ON FA.DOCUMENTO_ID = a.DOCUMENTO_ID AND FA.TIPO_TRANSACCION = a.TIPO_TRANSACCION
                                LEFT JOIN FACTURAS_RENTAS FAR ON FAR.DOCUMENTO_ID = a.DOCUMENTO_ID AND FAR.TIPO_TRANSACCION = a.TIPO_TRANSACCION
                                LEFT JOIN PAGOS_CLIENTES PAG ON PAG.Documento_ID = a.DOCUMENTO_ID AND PAG.TIPO_TRANSACCION = a.TIPO_TRANSACCION
                                WHERE 
                                a.UUID IN ({0})", string.Join(",", paramNames));

                // Uses a SqlCommand directly here, rather than SqlHelper, so that the parameters
                // can be attached before the fill.
                DataTable dtResult = new DataTable();
                using (SqlConnection connection = new SqlConnection(CONFIG.CONN_STRING_BOOK))
                using (SqlCommand command = new SqlCommand(strQuery, connection))
                {
                    // Thirty minutes, the same timeout the date-range branch passes to SqlHelper.
                    command.CommandTimeout = 1800;
                    for (int i = 0; i < uuidList.Count; i++)
                        command.Parameters.AddWithValue(paramNames[i], uuidList[i]);
                    using (SqlDataAdapter adapter = new SqlDataAdapter(command))
                    {
                        adapter.Fill(dtResult);
                    }
                }
                dtCFDIs = dtResult;
            }
            else
                dtCFDIs = SqlHelper.ExecuteDatatable(strQuery, CONFIG.CONN_STRING_BOOK, 1800);

            // Publishes the loaded rows to the grid, then signals the ProcessData step and turns
            // the controls back on.
            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "GridData", TableValue = dtCFDIs });
            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ProcessData" });
            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "btnControls", BoolValue = true });
        }
        #endregion
        #region "Métodos de obtención de datos (clientes, productos, empleados, traslados, retenciones)"
        /// <summary>
        /// Parses every row of dtCFDIs through ReadXML and logs one message per document. It then
        /// uploads everything gathered with ImportData and shows the per-document log in the grid.
        /// If dtCFDIs is null, which is the case after a previous ImportData, it only reports that
        /// there is nothing to process.
        /// </summary>
        public void ProcessCFDIs ()
        {
            if(dtCFDIs!=null)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "btnControls", BoolValue = false });

                string strMessage = string.Empty;
                string xmlString = string.Empty;
                strMessage = string.Empty;
                DataRow rwLog = null;
                // The log table copies the structure of dtCFDIs without its rows and adds MssgLog,
                // the result text for each document.
                var dtLog = dtCFDIs.Clone();
                dtLog.Columns.Add("MssgLog");
                int nrow = 0;
                foreach (DataRow row in dtCFDIs.Rows)
                {
                    // nrow is incremented inside the call, so the first document reads "1 de N"
                    // and the last "N de N".
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "Process",
                        MssgGral = string.Format("Documento:{0}\tLeyendo CFDI... {1} de {2} {3}", row["NUMERO"].ToString(),(nrow+=1),dtCFDIs.Rows.Count
                                                                                                                        ,string.Format("\r\n\r\nPeríodo: Del {0} al {1}", this._InitialDate.ToShortDateString(), this._FinalDate.ToShortDateString()))
                    });

                    // Copies the identifying columns before the try block, so the log row exists
                    // even when parsing fails.
                    rwLog = dtLog.NewRow();
                    rwLog["CFDI_ID"] = row["CFDI_ID"];
                    rwLog["NUMERO"] = row["NUMERO"];
                    rwLog["UUID"] = row["UUID"];
                    try
                    {
                        // A null or blank XML value is not treated as an error: the row is simply
                        // logged with the "No existe registro" message.
                        if (row["FE_XML_STR"] != DBNull.Value && !string.IsNullOrWhiteSpace(row["FE_XML_STR"].ToString()))
                        {
                            xmlString = row["FE_XML_STR"].ToString();

                            // Removes any whitespace directly in front of a tag. For example,
                            // "<a>\n  <b/>\n</a>" becomes "<a><b/></a>", and "texto  </a>" becomes
                            // "texto</a>".
                            xmlString = Regex.Replace(xmlString, @"\s*(?=<[^>]*>)", "", RegexOptions.None);//Eliminar espacios entre tags

                            // Encodes the string to UTF-8 bytes and reads it back through a
                            // StreamReader; the decoded text is what goes on to ReadXML.
                            using (StreamReader reader = new StreamReader(new MemoryStream(Encoding.UTF8.GetBytes(xmlString ?? string.Empty)), Encoding.UTF8))
                            {
                                xmlString = reader.ReadToEnd();
                                reader.Close();
                            }

                            // ReadXML returns an empty string on success or a tab-prefixed message
                            // on failure. Convert.ToInt32 throws if CFDI_ID is not numeric, and
                            // the catch below logs that exception.
                            strMessage = ReadXML(xmlString, Convert.ToInt32(rwLog["CFDI_ID"].ToString()));
                           
                            if (string.IsNullOrEmpty(strMessage))
                            {
                                strMessage = "OK";
                            }
                            else
                            {
                                // Turning the returned message into an exception sends every
                                // failure through the single catch block, which stores the
                                // message.
                                throw new Exception(strMessage);
                            }
                        }
                        else
                        {
                            strMessage = "No existe registro en CFDI.";
                        }
                    }
                    catch (Exception ex)
                    {
                        strMessage = ex.Message;
                    }
                    finally
                    {
                        // Runs on success, on failure and for missing XML alike, so every input
                        // row gets exactly one log row. The buffers are then reset for the next
                        // document.
                        rwLog["MssgLog"] = strMessage;
                        dtLog.Rows.Add(rwLog);

                        xmlString = string.Empty;
                        strMessage = string.Empty;
                    }
                }

                // Uploads only after every document has been read, because the staging tables
                // gather rows across all CFDIs of the period.
                string strPassMessage = ImportData();

                // An empty result from ImportData shows the success instructions. Otherwise the
                // tab-separated upload errors are appended to the support message.
                _strMessage = string.IsNullOrEmpty(strPassMessage)?"Inicio exitoso del proceso, por favor seleccione los datos (clientes, proveedores, empleados, productos y servicios) a procesar. Haga clic a \"Seleccionar todo\" para activar los datos, desactive los datos a procesar. Haga clic en procesar." :string.Format("Errores de procesamiento:\nPor favor contacte a soporte minetra para la resolución de los errores.\n\n{0}", strPassMessage);
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FinishProcess", MssgGral = _strMessage });
                
                // The grid switches from the source rows to the per-document log.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "GridData", TableValue = dtLog });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "btnControls", BoolValue = true });
            }
            else
            {
                // Reached when GetData was never called or ImportData has already cleared dtCFDIs.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FinishProcess", MssgGral = "No existen datos a procesar por favor modifique sus parámetros de procesamiento." });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "GridData", TableValue = null });
            }
        }

        /// <summary>
        /// Uploads every book registered in dtLogUpload and returns the accumulated errors, or an
        /// empty string if none occurred. A failure in one book does not stop the others. If
        /// dtLogUpload is null, it does nothing and returns an empty string.
        /// </summary>
        public string ImportData()
        {
            string processOK = string.Empty;

            if(dtLogUpload!=null)
            {
                
                DataTable dt;
                SqlConnection tratsaction;

                // Each book gets its own connection, opened here and closed in the finally block,
                // and the same connection is used for table creation, the insert and the procedure
                // call.
                foreach (DataRow cfdi in dtLogUpload.Rows)
                {
                    tratsaction = new SqlConnection(CONFIG.CONN_STRING_BOOK);
                    try
                    {
                        tratsaction.Open();

                        // After this progress event, GetTemplateFields creates the SQL table named
                        // in Table_Name and records its column list in the registry row. The
                        // one-argument overload then returns the staging rows (deduplicated by key
                        // except for the tax books), and InsertTable writes them into that table.
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "Process", MssgGral = string.Format("Documento:{0}\tImportando datos a la base de datos.", cfdi["Book"].ToString()) });

                        /**SE CREA ESTRUCTURA PARA INSERT DE DATOS A LA TABLA**/
                        GetTemplateFields(cfdi["Book"].ToString(), cfdi["Table_Name"].ToString(), ref tratsaction);
                        /**SE PROCEDE A INSERTAR LOS DATOS OBTENIDOS EN EL CFDI**/
                        string start = CLS_SATProcess_DAL.InsertTable(GetTemplateFields(cfdi["Book"].ToString()), string.Format("[{0}]", cfdi["Table_Name"].ToString()), ref tratsaction);
                        // An empty string from InsertTable means success; any other text is raised
                        // as this book's error.
                        if (string.IsNullOrEmpty(start))
                        {
                            // Passes seven values as quoted text: the literal "Id", the user's
                            // initials, the staging table name, the book, the column list written
                            // by GetTemplateFields, the key columns, and Delete_Data, which
                            // formats as True or False.
                            dt = SqlHelper.ExecuteDatatable(string.Format(@"EXEC [csp_UTILIDADES_IMPORTAR_DATOS] '{0}','{1}','{2}','{3}','{4}','{5}','{6}'"
                                                                                , "Id"
                                                                                , LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales
                                                                                , cfdi["Table_Name"].ToString()
                                                                                , cfdi["Book"].ToString()
                                                                                , cfdi["Columns"].ToString()
                                                                                , cfdi["Return_Columns"].ToString()
                                                                                , cfdi["Delete_Data"]), tratsaction);
                            // The procedure reports an error as non-empty text in the first cell
                            // of its first row. An empty result set, or a null or empty first
                            // cell, counts as success.
                            if (dt != null && dt.Rows.Count > 0)
                            {
                                if (dt.Rows[0][0] != DBNull.Value && !string.IsNullOrEmpty(dt.Rows[0][0].ToString()))
                                    throw new Exception(dt.Rows[0][0].ToString());
                            }
                        }
                        else
                        {
                            throw new Exception(start);
                        }
                    }
                    catch(Exception ex)
                    {
                        // Errors are joined with leading tabs. For example, two failing books with
                        // messages A and B give "\tA\tB".
                        processOK += string.Format("\t{0}", ex.Message);
                        continue;
                    }
                    finally
                    {
                        // Runs after the continue too, so every book's connection is closed and
                        // disposed whatever the outcome.
                        tratsaction.Close();
                        tratsaction.Dispose();
                    }
                }
                // Clears the source rows, the registry and all staging tables. The next cycle
                // therefore has to fetch again, and ReadXML will recreate the tables and register
                // the books afresh.
                dtCFDIs = null;
                dtLogUpload = null;
                dtClient = null;
                dtSupplier = null;
                dtEmployee = null;
                dtProduct = null;
                dtSupProduct = null;
                dtEmployeeConcept = null;
                dtTraslados = null;
                dtRetenciones = null;
            }
            return processOK;
        }
        /// <summary>
        /// Runs one step of the automatic cycle and tells the caller which step comes next: getData
        /// leads to ProcessData, and ProcessData leads back to getData. GetData is called without a
        /// UUID filter. Any other AUTOStep value does nothing and fires no event.
        /// </summary>
        public void ExecuteAuto(DateTime _InitialDate, DateTime _FinalDate)
        {
            switch (AUTOStep)
            {
                case "getData":
                    GetData(_InitialDate, _FinalDate, string.Empty);
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "NextStepAUTO", StrValue = "ProcessData" });
                    break;
                case "ProcessData":
                    ProcessCFDIs();
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "NextStepAUTO", StrValue = "getData" });
                    break;
            }
            
        }
        #endregion

        #region "Métodos de guardado de clientes, productos, empleados, traslados, retenciones"

        /// <summary>
        /// Classifies a comprobante from the company's point of view and returns EMPLEADO, CLIENTE
        /// or PROVEEDOR. It throws when the document cannot be tied to the company's RFC.
        /// </summary>
        private string ValidateRFC (List<XmlElement> Complemento, string EmisorRFC, string ReceptorRFC)
        {
            // The checks run in order, and the first match wins: a complement whose namespace
            // contains "/nomina12" gives EMPLEADO; otherwise an issuer equal to the company RFC
            // gives CLIENTE; otherwise a receiver equal to it gives PROVEEDOR. For example, with
            // company RFC X, issuer X and receiver Y give CLIENTE, issuer Y and receiver X give
            // PROVEEDOR, and X on both sides also gives CLIENTE because the issuer is checked
            // first.
            string _type = string.Empty;

            //Obtener información para identificar rfc
            if(Complemento.ToList().Exists(x => x.NamespaceURI.Contains("/nomina12")))
                _type = "EMPLEADO";

            if(string.IsNullOrEmpty(_type) && EmisorRFC == CompanyInfo.Rfc)
                _type = "CLIENTE";

            if (string.IsNullOrEmpty(_type) && ReceptorRFC == CompanyInfo.Rfc)
                _type = "PROVEEDOR";

            // Neither party is the company and there is no payroll complement, so the document
            // cannot be classified.
            if (string.IsNullOrEmpty(_type))
                throw new Exception("El RFC no coincide con Emisor ni Receptor, por favor verifique la integridad del CFDI.");

            // A payroll document must be issued by the company itself. If it is not, it is
            // rejected rather than treated as a supplier document.
            if (_type == "EMPLEADO" && CompanyInfo.Rfc != EmisorRFC)
                throw new Exception("El RFC proporcionado en el complemento de Nómina, no corresponde con el emisor del CFDI.");

            return _type;
        }

        /// <summary>
        /// Parses one CFDI and appends its data to the staging tables selected by the flags. When
        /// ImportConcept is on, it also rewrites the invoice's block concepts in the database. It
        /// returns an empty string on success, or the first exception's message with a leading tab,
        /// so an error stops the rest of the sections for this document only.
        /// </summary>
        public string ReadXML(string XMLString, int Num_Doc)
        {
            try
            {
                // Both models are created so that the expressions below can refer to either one;
                // only the one matching the version is filled from the XML.
                var comprobante33 = new cfdv3_3.Comprobante();
                var comprobante32 = new cfdv3_2.Comprobante();
                
                // Only an exact "3.3" selects the 3.3 model. Any other version text is parsed with
                // the 3.2 model, and if that parse fails, the failure surfaces through the catch.
                bool XMLVersion = objMaestraBAL.GetVersionComprobante(XMLString) == "3.3";

                if (XMLVersion)
                {
                    comprobante33 = cfdv3_3.Comprobante.Deserialize(XMLString);
                }
                else
                {
                    comprobante32 = cfdv3_2.Comprobante.Deserialize(XMLString);
                }


                // The classification is computed once and decides which sections add rows. A
                // classification failure aborts the whole document before any row is added.
                var TypeRFC = ValidateRFC(XMLVersion ? comprobante33.Complemento.Any : comprobante32.Complemento.Any
                                            , XMLVersion ? comprobante33.Emisor.Rfc : comprobante32.Emisor.rfc
                                            , XMLVersion ? comprobante33.Receptor.Rfc : comprobante32.Receptor.rfc);

                #region "OBTENCIÓN DE CLIENTES"
                // Client rows come only from documents the company issued (CLIENTE), with the data
                // taken from the receiver.
                if (ImportClient)
                {
                    // The staging table and its registry entry are created when the flag is on,
                    // even if this document adds no row. A registered book is uploaded by
                    // ImportData even when its table stays empty.
                    if (dtClient == null)
                    {
                        dtClient = new CLS_BookDataset("Zeus(CLIE)", "Hypothesis").HeaderTable;
                        //Remover columnas gosocket
                        foreach (string columnName in _strColumnsGosocket)
                        {
                            dtClient.Columns.Remove(columnName);
                        }

                        // Registers the book with RFC as its key. ImportData later keeps one row
                        // per RFC, the first one added.
                        AddBook("Zeus(CLIE)", new string[] { "RFC" }, false);
                    }

                    if (TypeRFC == "CLIENTE")
                    {
                        if (XMLVersion)
                            dtClient.Rows.Add(FillRowClientFrom33(dtClient.NewRow(), comprobante33));
                        else
                            dtClient.Rows.Add(FillRowClientFrom32(dtClient.NewRow(), comprobante32));
                    }
                        
                }
                #endregion
                #region "OBTENCIÓN DE PROVEEDORES"
                // Supplier rows come only from documents received by the company (PROVEEDOR), with
                // the data taken from the issuer.
                if (ImportSupplier)
                {
                    if (dtSupplier == null)
                    {
                        dtSupplier = new CLS_BookDataset("Zeus(PROV)", "Hypothesis").HeaderTable;
                        //Remover columnas gosocket
                        foreach (string columnName in _strColumnsGosocket)
                        {
                            dtSupplier.Columns.Remove(columnName);
                        }
                        AddBook("Zeus(PROV)", new string[] { "RFC" }, false);
                    }

                    if (TypeRFC == "PROVEEDOR")
                    {
                        if (XMLVersion)
                            dtSupplier.Rows.Add(FillRowSupplierFrom33(dtSupplier.NewRow(), comprobante33));
                        else
                            dtSupplier.Rows.Add(FillRowSupplierFrom32(dtSupplier.NewRow(), comprobante32));
                    }
                        
                }
                #endregion
                #region "OBTENCIÓN DE EMPLEADOS"
                // Employee rows come only from payroll documents, keyed by NUM_EMPLEADO when the
                // upload deduplicates them.
                if (ImportEmployee)
                {
                    if (dtEmployee == null)
                    {
                        dtEmployee = new CLS_BookDataset("Zeus(NOMI)", "Hypothesis").HeaderTable;
                        //Remover columnas gosocket
                        foreach (string columnName in _strColumnsGosocket)
                        {
                            dtEmployee.Columns.Remove(columnName);
                        }
                        AddBook("Zeus(NOMI)", new string[] { "NUM_EMPLEADO" }, false);
                    }

                    if (TypeRFC == "EMPLEADO")
                    {
                        if (XMLVersion)
                            dtEmployee.Rows.Add(FillRowEmployeeFrom33(dtEmployee.NewRow(), comprobante33));
                        else
                            dtEmployee.Rows.Add(FillRowEmployeeFrom32(dtEmployee.NewRow(), comprobante32));
                    }
                        
                }
                #endregion
                #region "OBTENCIÓN DE PRODUCTOS (INVENTARIO / CONTRARECIBOS)"
                // Product rows come only from documents the company issued, one per concepto,
                // keyed by CODIGO.
                if (ImportProduct)
                {
                    if (dtProduct == null)
                    {
                        dtProduct = new CLS_BookDataset("Zeus(INVE)", "Hypothesis").HeaderTable;
                        //Remover columnas gosocket
                        foreach (string columnName in _strColumnsGosocket)
                        {
                            dtProduct.Columns.Remove(columnName);
                        }
                        AddBook("Zeus(INVE)", new string[] { "CODIGO" }, false);
                    }

                    if(TypeRFC == "CLIENTE")
                    {
                        if (XMLVersion)
                        {
                            // In 3.3 documents, conceptos with ClaveProdServ "84111506" are left
                            // out; the 3.2 branch has no such filter.
                            foreach (var value in comprobante33.Conceptos)
                                if(value.ClaveProdServ!= "84111506")
                                    dtProduct.Rows.Add(FillRowProductFrom33(dtProduct.NewRow(), value));
                        }
                        else
                        {
                            foreach (var value in comprobante32.Conceptos)
                                dtProduct.Rows.Add(FillRowProductFrom32(dtProduct.NewRow(), value));
                        }
                    }
                        
                }
                #endregion
                #region "OBTENCIÓN DE PRODUCTOS PROVEEDORES"
                // Supplier product rows come from received documents. Their key is CODIGO plus
                // PROPIEDAD_ID, the issuer's RFC, so the same code from two suppliers stays as two
                // rows.
                if (ImportSupplierProduct)
                {
                    if (dtSupProduct == null)
                    {
                        dtSupProduct = new CLS_BookDataset("Zeus(CFDIsPXP)", "Hypothesis").HeaderTable;
                        //Remover columnas gosocket
                        foreach (string columnName in _strColumnsGosocket)
                        {
                            dtSupProduct.Columns.Remove(columnName);
                        }
                        AddBook("Zeus(CFDIsPXP)", new string[] { "CODIGO", "PROPIEDAD_ID" }, false);
                    }

                    if (TypeRFC == "PROVEEDOR")
                    {
                        if (XMLVersion)
                        {
                            foreach (var value in comprobante33.Conceptos)
                                if (value.ClaveProdServ != "84111506")
                                    dtSupProduct.Rows.Add(FillRowProductSupplierFrom33(dtSupProduct.NewRow(), value, comprobante33));
                        }
                        else
                        {
                            foreach (var value in comprobante32.Conceptos)
                                dtSupProduct.Rows.Add(FillRowProductSupplierFrom32(dtSupProduct.NewRow(), value, comprobante32));
                        }
                    }
                        
                }
                #endregion
                #region "OBTENCIÓN DE EMPLEADOS CONCEPTOS NÓMINA"
                // Payroll concept rows come from payroll documents, and the method called below
                // reads the XML again with the payroll library to produce them.
                if (ImportEmployeeConcept)
                {
                    if (dtEmployeeConcept == null)
                    {
                        dtEmployeeConcept = new CLS_BookDataset("Zeus(CONC)", "Hypothesis").HeaderTable;
                        //Remover columnas gosocket
                        foreach (string columnName in _strColumnsGosocket)
                        {
                            dtEmployeeConcept.Columns.Remove(columnName);
                        }
                        AddBook("Zeus(CONC)", new string[] { "CODIGO", "PROPIEDAD_ID" }, false);
                    }

                    if (TypeRFC == "EMPLEADO")
                    {
                        if (XMLVersion)
                            FillDtEmployeeConceptFrom12(comprobante33, null, XMLString);
                        else
                            FillDtEmployeeConceptFrom12(null, comprobante32, XMLString);
                    }
                        
                }
                #endregion

                #region "OBTENCIÓN DE IMPUESTOS TRASLADOS Y RETENCIONES"
                // Tax lines are taken from every document whatever its classification, each
                // stamped with Num_Doc, the document number passed in.
                if (ImportTaxes)
                {
                    if (dtTraslados == null)
                    {
                        dtTraslados = new CLS_BookDataset("Zeus(IMPT)", "Hypothesis").HeaderTable;
                        //Remover columnas gosocket
                        foreach (string columnName in _strColumnsGosocket)
                        {
                            dtTraslados.Columns.Remove(columnName);
                        }
                        // The tax books are registered with Num_Doc as their return column and
                        // with Delete_Data set to true. Unlike the other books, GetTemplateFields
                        // uploads them without deduplication.
                        AddBook("Zeus(IMPT)", new string[] { "Num_Doc" }, true);
                    }

                    if (dtRetenciones == null)
                    {
                        dtRetenciones = new CLS_BookDataset("Zeus(IMPTR)", "Hypothesis").HeaderTable;
                        //Remover columnas gosocket
                        foreach (string columnName in _strColumnsGosocket)
                        {
                            dtRetenciones.Columns.Remove(columnName);
                        }
                        AddBook("Zeus(IMPTR)", new string[] { "Num_Doc" }, true);
                    }

                    // Only document-level taxes are read here; the taxes attached to each concepto
                    // are not. A missing Impuestos node, or a missing Traslados or Retenciones
                    // list, simply adds no rows.
                    if (XMLVersion)
                    {
                        if (comprobante33.Impuestos != null && comprobante33.Impuestos.Traslados != null)
                        {
                            foreach (var value in comprobante33.Impuestos.Traslados)
                            {
                                dtTraslados.Rows.Add(FillRowTrasladoFrom33(dtTraslados.NewRow(), value, Num_Doc));
                            }
                        }
                        if (comprobante33.Impuestos != null && comprobante33.Impuestos.Retenciones != null)
                        {
                            foreach (var value in comprobante33.Impuestos.Retenciones)
                            {
                                dtRetenciones.Rows.Add(FillRowRetencionFrom33(dtRetenciones.NewRow(), value, Num_Doc));
                            }
                        }
                    }
                    else
                    {
                        if (comprobante32.Impuestos != null && comprobante32.Impuestos.Traslados != null)
                        {
                            foreach (var value in comprobante32.Impuestos.Traslados)
                            {
                                dtTraslados.Rows.Add(FillRowTrasladoFrom32(dtTraslados.NewRow(), value, Num_Doc));
                            }
                        }
                        if (comprobante32.Impuestos != null && comprobante32.Impuestos.Retenciones != null)
                        {
                            foreach (var value in comprobante32.Impuestos.Retenciones)
                            {
                                dtRetenciones.Rows.Add(FillRowRetencionFrom32(dtRetenciones.NewRow(), value, Num_Doc));
                            }
                        }
                    }
                }
                #endregion

                #region "OBTENCIÓN DE CONCEPTOS PARA BLOQUES"
                // Finds the first concept of invoice NUMERO = Num_Doc in block Concept_CVE_BLOQ,
                // deletes every other concept of that block for the same CFD, and inserts one row
                // per concepto of this XML. The inserted rows reuse the FAC_CFD_ID and
                // FAC_CON_NUMERO of the concept that was found. If no concept is found, nothing is
                // changed.
                if (ImportConcept)
                {
                    DataTable dt = SqlHelper.ExecuteDatatable(string.Format(@"SELECT FAC_CON_ID FROM BL_FACTURA_CONCEPTOS WHERE FAC_CFD_ID IN
                                                                            (SELECT CFD_ID FROM BL_FACTURA_OTROS WHERE FAC_DOCUMENTO_ID IN (SELECT DOCUMENTO_ID FROM FACTURAS WHERE NUMERO = {1})) AND FAC_CON_CVE_BLOQ = {0}"
                                                    , Concept_CVE_BLOQ, Num_Doc), CONFIG.CONN_STRING_BOOK, 900);
                // Proceeds only when the lookup returned a non-blank id in its first cell. Only
                // that first id is used, even if several match.
                if(dt!=null && dt.Rows.Count>0 && dt.Rows[0][0] != DBNull.Value && !string.IsNullOrWhiteSpace(dt.Rows[0][0].ToString()))
                    {
                        int FAC_CON_ID = Convert.ToInt32(dt.Rows[0][0].ToString());
                        // The kept concept is excluded by id, so running the import twice keeps
                        // the original row and replaces only the rows added before.
                        SqlHelper.ExecuteNonQuery(string.Format(@"DELETE FROM BL_FACTURA_CONCEPTOS WHERE FAC_CFD_ID IN
                                                                (SELECT FAC_CFD_ID FROM BL_FACTURA_CONCEPTOS WHERE FAC_CON_ID = {1}) AND FAC_CON_CVE_BLOQ = {0} AND FAC_CON_ID <> {1}"
                                                    , Concept_CVE_BLOQ, FAC_CON_ID), CONFIG.CONN_STRING_BOOK, 900);

                        // Common INSERT prefix: the column list and the first eight values (block,
                        // CFD id and number copied from the found concept, flags S, S and N, the
                        // user's initials and active = 1). Each concepto then appends its own
                        // values and closing parenthesis.
                        string query = string.Empty;

                        query += string.Format("INSERT INTO BL_FACTURA_CONCEPTOS(FAC_CON_CVE_BLOQ,FAC_CFD_ID,FAC_CON_NUMERO,FAC_CON_APLICA_IVA,FAC_CON_IMP_TIPO_ID,FAC_CON_TIPO_CARGO_ID,FAC_CON_USUARIO,FAC_CON_ACTIVO", Concept_CVE_BLOQ);
                        query += string.Format(",FAC_CON_DESCRIPCION,FAC_CON_NO_IDENTIFICACION,FAC_CON_UNIDAD,FAC_CON_UNIDAD_MEDIDA,FAC_CON_CLAVE_PRO_SERV,FAC_CON_CVE_UNIDAD,FAC_CON_CANTIDAD,FAC_CON_UNITARIO,FAC_CON_SUBTOTAL,FAC_CON_DESCUENTO,FAC_CON_FACTURADO");
                        query += string.Format(",FAC_CON_IVA_CODIGO,FAC_CON_IVA_TIPO,FAC_CON_IEP_CODIGO,FAC_CON_IEP_TIPO,FAC_CON_IVA_BASE,FAC_CON_IVA_TASA,FAC_CON_IVA_IMPORTE,FAC_CON_IEP_BASE,FAC_CON_IEP_TASA,FAC_CON_IEP_IMPORTE)");
                        query += "VALUES(";
                        query += string.Format("{0},(SELECT FAC_CFD_ID FROM BL_FACTURA_CONCEPTOS WHERE FAC_CON_ID = {1}),(SELECT FAC_CON_NUMERO FROM BL_FACTURA_CONCEPTOS WHERE FAC_CON_ID = {2}),'{3}','{4}','{5}','{6}',{7}"
                                                , Concept_CVE_BLOQ, FAC_CON_ID, FAC_CON_ID, "S", "S", "N", EscapeSql(LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales), 1);//CUENTA INICIALES POR DEFAULT

                        // ctoUnidadMedida is never assigned, so FAC_CON_UNIDAD_MEDIDA is always
                        // inserted as an empty string.
                        string ctoNumero = string.Empty;
                        string ctoMarca = string.Empty;
                        string ctoUnidad = string.Empty;
                        string ctoUnidadMedida = string.Empty;
                        string ctoCON_CLAVE_PRO_SERV = string.Empty;
                        string ctoCVE_UNIDAD = string.Empty;
                        decimal ctoCantidad = 0;
                        decimal ctoUnitario = 0;
                        decimal ctoSubtotal = 0;
                        decimal ctoDescuento = 0;
                        string codigoIva = string.Empty;
                        string tipoIva = string.Empty;
                        string codigoIep = string.Empty;
                        string tipoIep = string.Empty;
                        decimal ctoIvaBase = 0;
                        decimal ctoIvaTasa = 0;
                        decimal ctoIvaImporte = 0;
                        decimal ctoIepBase = 0;
                        decimal ctoIepTasa = 0;
                        decimal ctoIepImporte = 0;
                        if (XMLVersion)
                        {
                            foreach (var value in comprobante33.Conceptos)
                            {
                                ctoNumero = value.NoIdentificacion;
                                ctoMarca = value.Descripcion;
                                ctoUnidad = value.Unidad;
                                ctoCON_CLAVE_PRO_SERV = value.ClaveProdServ;
                                ctoCVE_UNIDAD = value.ClaveUnidad;
                                ctoCantidad = value.Cantidad;
                                ctoUnitario = value.ValorUnitario;
                                ctoSubtotal = value.Importe;
                                ctoDescuento = value.Descuento;

                                // Only the first traslado of a concepto fills the IVA columns, and
                                // only the first retención fills the IEP columns.
                                if (value.Impuestos != null && value.Impuestos.Traslados != null && value.Impuestos.Traslados.Count > 0)
                                {
                                    codigoIva = value.Impuestos.Traslados[0].Impuesto.ToString();
                                    // Pads a one-character tax code with a leading zero. For
                                    // example, an Impuesto value that prints as "2" is stored as
                                    // "02"; longer codes are kept as they are.
                                    if (codigoIva.Length == 1)
                                        codigoIva = string.Format("0{0}", value.Impuestos.Traslados[0].Impuesto);
                                    
                                    tipoIva = value.Impuestos.Traslados[0].TipoFactor.ToString();

                                    ctoIvaBase = value.Impuestos.Traslados[0].Base;
                                    ctoIvaTasa = value.Impuestos.Traslados[0].TasaOCuota;
                                    ctoIvaImporte = value.Impuestos.Traslados[0].Importe;
                                }

                                if (value.Impuestos != null && value.Impuestos.Retenciones != null && value.Impuestos.Retenciones.Count > 0)
                                {
                                    codigoIep = value.Impuestos.Retenciones[0].Impuesto;
                                    tipoIep = value.Impuestos.Retenciones[0].TipoFactor.ToString();

                                    ctoIepBase = value.Impuestos.Retenciones[0].Base;
                                    ctoIepTasa = value.Impuestos.Retenciones[0].TasaOCuota;
                                    ctoIepImporte = value.Impuestos.Retenciones[0].Importe;
                                }

                                // One INSERT is run per concepto on its own connection, outside
                                // the upload connections. Text values go through EscapeSql, and
                                // the decimals are written in their default string form.
                                SqlHelper.ExecuteNonQuery(query
                                    + string.Format(@",'{0}','{1}','{2}','{3}','{4}','{5}'", EscapeSql(ctoMarca), EscapeSql(ctoNumero), EscapeSql(ctoUnidad), EscapeSql(ctoUnidadMedida), EscapeSql(ctoCON_CLAVE_PRO_SERV), EscapeSql(ctoCVE_UNIDAD))
                                    + string.Format(@",{0},{1},{2},{3},0", ctoCantidad, ctoUnitario, ctoSubtotal, ctoDescuento)
                                    + string.Format(@",'{0}','{1}','{2}','{3}'", EscapeSql(codigoIva), EscapeSql(tipoIva), EscapeSql(codigoIep), EscapeSql(tipoIep))
                                    + string.Format(@",{0},{1},{2},{3},{4},{5})", ctoIvaBase, ctoIvaTasa, ctoIvaImporte, ctoIepBase, ctoIepTasa, ctoIepImporte)
                                    + ";", CONFIG.CONN_STRING_BOOK, 900);
                            }
                        }
                        else
                        {
                            // 3.2 conceptos fill only the identifier, description, unit, quantity,
                            // unit price and amount. The remaining columns keep their initial
                            // empty or zero values.
                            foreach (var value in comprobante32.Conceptos)
                            {
                                ctoNumero = value.noIdentificacion;
                                ctoMarca = value.descripcion;
                                ctoUnidad = value.unidad;
                                ctoCantidad = value.cantidad;
                                ctoUnitario = value.valorUnitario;
                                ctoSubtotal = value.importe;

                                SqlHelper.ExecuteNonQuery(query
                                    + string.Format(@",'{0}','{1}','{2}','{3}','{4}','{5}'", EscapeSql(ctoMarca), EscapeSql(ctoNumero), EscapeSql(ctoUnidad), EscapeSql(ctoUnidadMedida), EscapeSql(ctoCON_CLAVE_PRO_SERV), EscapeSql(ctoCVE_UNIDAD))
                                    + string.Format(@",{0},{1},{2},{3},0", ctoCantidad, ctoUnitario, ctoSubtotal, ctoDescuento)
                                    + string.Format(@",'{0}','{1}','{2}','{3}'", EscapeSql(codigoIva), EscapeSql(tipoIva), EscapeSql(codigoIep), EscapeSql(tipoIep))
                                    + string.Format(@",{0},{1},{2},{3},{4},{5})", ctoIvaBase, ctoIvaTasa, ctoIvaImporte, ctoIepBase, ctoIepTasa, ctoIepImporte)
                                    + ";", CONFIG.CONN_STRING_BOOK, 900);
                            }
                        }
                    }
                }
                #endregion

                // Success is an empty string, which ProcessCFDIs turns into "OK".
                return string.Empty;
            }
            catch (Exception ex)
            {
                // The leading tab matches the format ImportData uses, so messages can be joined
                // into one list.
                return string.Format("\t{0}", ex.Message);
            }
        }

        /// <summary>
        /// Doubles every single quote for use inside a T-SQL string literal, for example O'Neil
        /// becomes O''Neil. Null is returned as null, which string.Format writes as an empty
        /// string.
        /// </summary>
        private static string EscapeSql(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        #region "PRIVATE / FOR EACH FILL"
        #region "VERSIÓN 3.3"
        /// <summary>
        /// Client from a 3.3 document: the receiver's RFC and name, plus the 3.3-only fields for
        /// CFDI use and foreign tax residence.
        /// </summary>
        public DataRow FillRowClientFrom33(DataRow rw, cfdv3_3.Comprobante comprobante)
        {
            rw["RFC"] = comprobante.Receptor.Rfc;		//	RFC	= RFC
            rw["EMPRESA"] = comprobante.Receptor.Nombre;//	EMPRESA	= NOMBRE
            rw["RAZON_SOCIAL"] = comprobante.Receptor.Nombre;// RAZON_SOCIAL = NOMBRE APELLIDOS

            rw["USO_CFDI"] = comprobante.Receptor.UsoCFDI;//USO CFDI
            rw["NumRegIdTrib"] = comprobante.Receptor.NumRegIdTrib;//Numero de identificación tributaria
            rw["ResidenciaFiscal"] = comprobante.Receptor.ResidenciaFiscal;//Residencia fiscal

            return rw;
        }

        /// <summary>
        /// Supplier from a 3.3 document. Only the issuer's RFC and name are filled, because 3.3
        /// carries no address data.
        /// </summary>
        public DataRow FillRowSupplierFrom33(DataRow rw, cfdv3_3.Comprobante comprobante)
        {
            rw["RFC"] = comprobante.Emisor.Rfc;				//	RFC	= RFC
            rw["EMPRESA"] = comprobante.Emisor.Nombre;		//	EMPRESA	= NOMBRE
            rw["RAZON_SOCIAL"] = comprobante.Emisor.Nombre;	// RAZON_SOCIAL = NOMBRE APELLIDOS

            return rw;
        }

        /// <summary>
        /// Employee from a payroll document. The receiver fields come from the payroll complement,
        /// which CreateReceptorNominaObject builds from the complement elements, and the invoicing
        /// fields come from the issuing company.
        /// </summary>
        public DataRow FillRowEmployeeFrom33(DataRow rw, cfdv3_3.Comprobante comprobante)
        {
            var nomina = new CLS_ReciboBAL().CreateReceptorNominaObject(comprobante.Complemento.Any);

            rw["RFC"] = comprobante.Receptor.Rfc;				//	RFC	= RFC
            rw["NOMBRE"] = comprobante.Receptor.Nombre;		    //	NOMBRE	= NOMBRE CONCATENADO DE EMPLEADO
            rw["NUM_EMPLEADO"] = nomina.Receptor.NumEmpleado;  //	NUM_EMPLEADO	= NUM_EMPLEADO

            rw["CURP"] = nomina.Receptor.Curp;  //CURP
            rw["DEPARTAMENTO"] = nomina.Receptor.Departamento;//departamento

            rw["PUESTO"] = nomina.Receptor.Puesto; //puesto
            rw["ANTIGUEDAD"] = nomina.Receptor.Antigüedad;//Antigüedad
            rw["NSS"] = nomina.Receptor.NumSeguridadSocial; //NUMERO DE SEGURIDAD SOCIAL
            rw["RIESGO_PUESTO"] = nomina.Receptor.RiesgoPuesto; //RIESGO DE PUESTO
            rw["TIPO_REGIMEN"] = nomina.Receptor.TipoRegimen;//TIPO DE REGIMEN
            rw["TIPO_JORNADA"] = nomina.Receptor.TipoJornada;//TIPO DE JORNADA
            rw["TIPO_CONTRATO"] = nomina.Receptor.TipoContrato;//TIPO DE CONTRATO
            rw["SINDICALIZADO"] = nomina.Receptor.Sindicalizado;//SINDICALIZADO
            // ValidDate replaces an out-of-range start date with the current time.
            rw["FEC_INGRESO"] = ValidDate(nomina.Receptor.FechaInicioRelLaboral);//FECHA DE INICIO DE RELACION LABORAL
            rw["PERIODO_PAGO"] = nomina.Receptor.PeriodicidadPago;//PERIODICIDAD DE PAGO
            rw["SALARIO_COTIZADO"] = nomina.Receptor.SalarioBaseCotApor;//SALARIO BASE DE COTIZACION
            rw["SALARIO_DIARIO_INTEGRADO"] = nomina.Receptor.SalarioDiarioIntegrado;//SALARIO DIARIO INTEGRADO
            rw["CUENTA_BANCARIA"] = nomina.Receptor.CuentaBancaria;//CUENTA BANCARIA
            rw["BANCO"] = nomina.Receptor.Banco;//BANCO
            rw["ENTIDAD_ID"] = nomina.Receptor.ClaveEntFed;//ENTIDAD_ID
            
            //FACTURACION
            rw["RFCFAC"] = comprobante.Emisor.Rfc;				//	RFC	= RFC
            // For employee rows, EMPRESA holds the issuer's name, not the receiver's.
            rw["EMPRESA"] = comprobante.Emisor.Nombre;		//	EMPRESA	= NOMBRE
            rw["METODO_PAGO"] = comprobante.MetodoPago;
            // Always 0, whatever the payment method.
            rw["GENERA_CHEQUE"] = 0;

            return rw;
        }

        /// <summary>
        /// The code is trimmed and lower-cased, so " AB-1 " and "ab-1" both become "ab-1" and later
        /// count as one product. A blank NoIdentificacion becomes "-", which makes every uncoded
        /// concepto share that one key.
        /// </summary>
        public DataRow FillRowProductFrom33(DataRow rw, cfdv3_3.ComprobanteConcepto concepto)
        {
            rw["CODIGO"] = !string.IsNullOrWhiteSpace(concepto.NoIdentificacion) ? concepto.NoIdentificacion.Trim().ToLower() : "-";			//	CODIGO	=  NoIdentificacion
            rw["MARCA"] = concepto.Descripcion;		//	MARCA	= Descripcion                                        
            rw["UNIDAD"] = concepto.Unidad;            //	UNIDAD	= Unidad
            rw["COSTO_PROMEDIO"] = concepto.ValorUnitario;	//  COSTO_PROMEDIO = ValorUnitario

            return rw;
        }

        /// <summary>
        /// Unlike the client product, the code is kept as written (only a blank becomes "-"), and
        /// the issuer is recorded as the owner in PROPIEDAD_ID and PROPIEDAD_NOMBRE.
        /// </summary>
        public DataRow FillRowProductSupplierFrom33(DataRow rw, cfdv3_3.ComprobanteConcepto concepto, cfdv3_3.Comprobante comprobante)
        {
            rw["CODIGO"] = !string.IsNullOrWhiteSpace(concepto.NoIdentificacion) ? concepto.NoIdentificacion : "-";         //	CODIGO	= NoIdentificacion
            rw["MARCA"] = concepto.Descripcion;			            //	MARCA	= Descripcion            
            rw["UNIDAD"] = concepto.Unidad;		                    //	UNIDAD	= Unidad
            rw["COSTO_PROMEDIO"] = concepto.ValorUnitario;			//  COSTO_PROMEDIO = ValorUnitario            
            rw["PROPIEDAD_ID"] = comprobante.Emisor.Rfc;
            rw["PROPIEDAD_NOMBRE"] = comprobante.Emisor.Nombre;

            return rw;
        }

        /// <summary>
        /// Adds one row per perception, overtime entry, deduction and disability found in the
        /// payroll complements of the XML. Exactly one of the two comprobante arguments is expected
        /// to be non-null; if both are null, no rows are added.
        /// </summary>
        public void FillDtEmployeeConceptFrom12(cfdv3_3.Comprobante comprobante33, cfdv3_2.Comprobante comprobante32, string strXML)
        {
            var ds = new DataSet();
            // The raw XML is loaded into a DataSet because the payroll list builders read their
            // data from it together with the comprobante.
            ds.ReadXml(new StringReader(strXML));
            List<CFDLib.Entities.Complementos.Nomina12.NominaEntity> nominaList = new List<CFDLib.Entities.Complementos.Nomina12.NominaEntity>();
            if(comprobante33!=null)
                nominaList = new CLS_ReciboBAL().CreateNomina12Object3_3_List(ds, comprobante33);
            else if (comprobante32 != null)
                nominaList = new CLS_ReciboBAL().CreateNomina12Object3_3_List(ds, comprobante32);

            ds.Dispose();

            // A document can hold several payroll complements, and each one adds its own rows.
            foreach (var nomina in nominaList)
            {
                // Perceptions are tagged CONCEPTO. PROPIEDAD_ID is part of this book's key, so the
                // same Clave used as a perception and as a deduction stays as two distinct rows.
                if (nomina.Percepciones != null && nomina.Percepciones.Percepciones != null && nomina.Percepciones.Percepciones.Count > 0)
                {
                    foreach (var value in nomina.Percepciones.Percepciones)
                    {
                        var rwComplementPercep = dtEmployeeConcept.NewRow();
                        rwComplementPercep["CODIGO"] = value.Clave;
                        rwComplementPercep["MARCA"] = value.Concepto;
                        rwComplementPercep["UNIDAD"] = "N/A";
                        rwComplementPercep["PROPIEDAD_ID"] = "CONCEPTO";
                        rwComplementPercep["COSTO_PROMEDIO"] = 0;
                        dtEmployeeConcept.Rows.Add(rwComplementPercep);

                        // Each overtime entry becomes its own row, using TipoHoras as both code
                        // and description and tagged HORA EXTRA.
                        if (value.HorasExtra != null && value.HorasExtra.Count > 0)
                        {
                            foreach (var extra in value.HorasExtra)
                            {
                                var rwComplementPercepHorasEx = dtEmployeeConcept.NewRow();
                                rwComplementPercepHorasEx["CODIGO"] = extra.TipoHoras;
                                rwComplementPercepHorasEx["MARCA"] = extra.TipoHoras;
                                rwComplementPercepHorasEx["UNIDAD"] = "N/A";
                                rwComplementPercepHorasEx["PROPIEDAD_ID"] = "HORA EXTRA";
                                rwComplementPercepHorasEx["COSTO_PROMEDIO"] = 0;
                                dtEmployeeConcept.Rows.Add(rwComplementPercepHorasEx);
                            }
                        }
                    }
                }

                // Deductions are tagged DEDUCCIONES, with UNIDAD N/A and a cost of 0 like every
                // other concept row.
                if (nomina.Deducciones != null && nomina.Deducciones.Deducciones != null && nomina.Deducciones.Deducciones.Count > 0)
                {
                    foreach (var value in nomina.Deducciones.Deducciones)
                    {
                        var rwComplementDedu = dtEmployeeConcept.NewRow();
                        rwComplementDedu["CODIGO"] = value.Clave;
                        rwComplementDedu["MARCA"] = value.Concepto;
                        rwComplementDedu["UNIDAD"] = "N/A";
                        rwComplementDedu["PROPIEDAD_ID"] = "DEDUCCIONES";
                        rwComplementDedu["COSTO_PROMEDIO"] = 0;
                        dtEmployeeConcept.Rows.Add(rwComplementDedu);
                    }
                }

                // Disabilities use TipoIncapacidad as both code and description and are tagged
                // INCAPACIDAD.
                if (nomina.Incapacidades != null && nomina.Incapacidades.Count > 0)
                {
                    foreach (var value in nomina.Incapacidades)
                    {
                        var rwComplementIncapacidad = dtEmployeeConcept.NewRow();
                        rwComplementIncapacidad["CODIGO"] = value.TipoIncapacidad;
                        rwComplementIncapacidad["MARCA"] = value.TipoIncapacidad;
                        rwComplementIncapacidad["UNIDAD"] = "N/A";
                        rwComplementIncapacidad["PROPIEDAD_ID"] = "INCAPACIDAD";
                        rwComplementIncapacidad["COSTO_PROMEDIO"] = 0;
                        dtEmployeeConcept.Rows.Add(rwComplementIncapacidad);
                    }
                }
                    
            }
        }

        /// <summary>
        /// Maps a 3.3 tax code to its block: 001 to ISR, 002 to IVA, 003 to IEP. Any other code
        /// leaves CVE_BLOQ unset.
        /// </summary>
        public DataRow FillRowTrasladoFrom33(DataRow rw, cfdv3_3.ComprobanteImpuestosTraslado traslado, int Num_doc)
        {
            switch (traslado.Impuesto)
            {
                case "001":
                    rw["CVE_BLOQ"] = "ISR"; //CLAVE
                    break;
                case "002":
                    rw["CVE_BLOQ"] = "IVA"; //CLAVE
                    break;
                case "003":
                    rw["CVE_BLOQ"] = "IEP"; //CLAVE
                    break;
            }
            rw["Num_Doc"] = Num_doc;
            rw["TIPO_FACTOR"] = traslado.TipoFactor.ToString(); //Tipo Factor
            // An Exento factor stores rate 0; any other factor converts TasaOCuota to float
            // through its string form. For example, 0.160000 becomes 0.16.
            rw["TASA"] = traslado.TipoFactor.ToString() == "Exento" ? 0 : float.Parse(traslado.TasaOCuota.ToString()); //Tasa
            rw["IMPORTE"] = float.Parse(traslado.Importe.ToString()); //Importe
            return rw;
        }
        /// <summary>
        /// Withholdings use the same code mapping but store only the document number and the
        /// amount, with no rate.
        /// </summary>
        public DataRow FillRowRetencionFrom33(DataRow rw, cfdv3_3.ComprobanteImpuestosRetencion retencion, int Num_doc)
        {
            switch (retencion.Impuesto)
            {
                case "001":
                    rw["CVE_BLOQ"] = "ISR"; //CLAVE
                    break;
                case "002":
                    rw["CVE_BLOQ"] = "IVA"; //CLAVE
                    break;
                case "003":
                    rw["CVE_BLOQ"] = "IEP"; //CLAVE
                    break;
            }
            rw["Num_Doc"] = Num_doc;
            rw["IMPORTE"] = float.Parse(retencion.Importe.ToString()); //Importe
            return rw;
        }
        #endregion
        #region "VERSIÓN 3.2"
        /// <summary>
        /// Client from a 3.2 document: the receiver plus its address. The ?. operators leave the
        /// address fields null when Domicilio is missing, and the referencia value is stored as
        /// TELEFONO.
        /// </summary>
        public DataRow FillRowClientFrom32(DataRow rw, cfdv3_2.Comprobante comprobante)
        {
            rw["RFC"] = comprobante.Receptor.rfc;		//	RFC	= RFC
            rw["EMPRESA"] = comprobante.Receptor.nombre;//	EMPRESA	= NOMBRE
            rw["RAZON_SOCIAL"] = comprobante.Receptor.nombre;// RAZON_SOCIAL = NOMBRE APELLIDOS
            rw[@"DOMICILIO"] = comprobante.Receptor.Domicilio?.calle;
            rw[@"CODIGOPOSTAL"] = comprobante.Receptor.Domicilio?.codigoPostal;
            rw[@"COLONIA"] = comprobante.Receptor.Domicilio?.colonia;
            rw[@"ESTADO"] = comprobante.Receptor.Domicilio?.estado;
            rw[@"POBLACION"] = comprobante.Receptor.Domicilio?.localidad;
            rw[@"MUNICIPIO"] = comprobante.Receptor.Domicilio?.municipio;
            rw[@"NOEXTERIOR"] = comprobante.Receptor.Domicilio?.noExterior;
            rw[@"NOINTERIOR"] = comprobante.Receptor.Domicilio?.noInterior;
            rw[@"PAIS"] = comprobante.Receptor.Domicilio?.pais;
            rw[@"TELEFONO"] = comprobante.Receptor.Domicilio?.referencia;

            return rw;
        }

        /// <summary>
        /// Supplier from a 3.2 document, with the address taken from the issuer's DomicilioFiscal
        /// the same way as the client address.
        /// </summary>
        public DataRow FillRowSupplierFrom32(DataRow rw, cfdv3_2.Comprobante comprobante)
        {
            rw["RFC"] = comprobante.Emisor.rfc;				//	RFC	= RFC
            rw["EMPRESA"] = comprobante.Emisor.nombre;		//	EMPRESA	= NOMBRE
            rw["RAZON_SOCIAL"] = comprobante.Emisor.nombre;	// RAZON_SOCIAL = NOMBRE APELLIDOS
            rw[@"DOMICILIO"] = comprobante.Emisor.DomicilioFiscal?.calle;
            rw[@"CODIGOPOSTAL"] = comprobante.Emisor.DomicilioFiscal?.codigoPostal;
            rw[@"COLONIA"] = comprobante.Emisor.DomicilioFiscal?.colonia;
            rw[@"ESTADO"] = comprobante.Emisor.DomicilioFiscal?.estado;
            rw[@"POBLACION"] = comprobante.Emisor.DomicilioFiscal?.localidad;
            rw[@"MUNICIPIO"] = comprobante.Emisor.DomicilioFiscal?.municipio;
            rw[@"NOEXTERIOR"] = comprobante.Emisor.DomicilioFiscal?.noExterior;
            rw[@"NOINTERIOR"] = comprobante.Emisor.DomicilioFiscal?.noInterior;
            rw[@"PAIS"] = comprobante.Emisor.DomicilioFiscal?.pais;
            rw[@"TELEFONO"] = comprobante.Emisor.DomicilioFiscal?.referencia;

            return rw;
        }

        /// <summary>
        /// Same field mapping as the 3.3 employee row. Only the 3.2 property names differ, such as
        /// metodoDePago for METODO_PAGO.
        /// </summary>
        public DataRow FillRowEmployeeFrom32(DataRow rw, cfdv3_2.Comprobante comprobante)
        {
            var nomina = new CLS_ReciboBAL().CreateReceptorNominaObject(comprobante.Complemento.Any);

            rw["RFC"] = comprobante.Receptor.rfc;				//	RFC	= RFC
            rw["NOMBRE"] = comprobante.Receptor.nombre;		    //	NOMBRE	= NOMBRE CONCATENADO DE EMPLEADO
            rw["NUM_EMPLEADO"] = nomina.Receptor.NumEmpleado;  //	NUM_EMPLEADO	= NUM_EMPLEADO

            rw["CURP"] = nomina.Receptor.Curp;  //CURP
            rw["DEPARTAMENTO"] = nomina.Receptor.Departamento;//departamento

            rw["PUESTO"] = nomina.Receptor.Puesto; //puesto
            rw["ANTIGUEDAD"] = nomina.Receptor.Antigüedad;//Antigüedad
            rw["NSS"] = nomina.Receptor.NumSeguridadSocial; //NUMERO DE SEGURIDAD SOCIAL
            rw["RIESGO_PUESTO"] = nomina.Receptor.RiesgoPuesto; //RIESGO DE PUESTO
            rw["TIPO_REGIMEN"] = nomina.Receptor.TipoRegimen;//TIPO DE REGIMEN
            rw["TIPO_JORNADA"] = nomina.Receptor.TipoJornada;//TIPO DE JORNADA
            rw["TIPO_CONTRATO"] = nomina.Receptor.TipoContrato;//TIPO DE CONTRATO
            rw["SINDICALIZADO"] = nomina.Receptor.Sindicalizado;//SINDICALIZADO
            rw["FEC_INGRESO"] = ValidDate(nomina.Receptor.FechaInicioRelLaboral);//FECHA DE INICIO DE RELACION LABORAL
            rw["PERIODO_PAGO"] = nomina.Receptor.PeriodicidadPago;//PERIODICIDAD DE PAGO
            rw["SALARIO_COTIZADO"] = nomina.Receptor.SalarioBaseCotApor;//SALARIO BASE DE COTIZACION
            rw["SALARIO_DIARIO_INTEGRADO"] = nomina.Receptor.SalarioDiarioIntegrado;//SALARIO DIARIO INTEGRADO
            rw["CUENTA_BANCARIA"] = nomina.Receptor.CuentaBancaria;//CUENTA BANCARIA
            rw["BANCO"] = nomina.Receptor.Banco;//BANCO
            rw["ENTIDAD_ID"] = nomina.Receptor.ClaveEntFed;//ENTIDAD_ID

            //FACTURACION
            rw["RFCFAC"] = comprobante.Emisor.rfc;				//	RFC	= RFC
            rw["EMPRESA"] = comprobante.Emisor.nombre;		    //	EMPRESA	= NOMBRE
            rw["METODO_PAGO"] = comprobante.metodoDePago;
            rw["GENERA_CHEQUE"] = 0;

            return rw;
        }

        /// <summary>
        /// 3.2 product code: a blank code becomes "-", and the code is not trimmed or lower-cased
        /// as it is in the 3.3 version.
        /// </summary>
        public DataRow FillRowProductFrom32(DataRow rw, cfdv3_2.ComprobanteConcepto concepto)
        {
            rw["CODIGO"] = !string.IsNullOrWhiteSpace(concepto.noIdentificacion) ? concepto.noIdentificacion : "-";			//	CODIGO	=  NoIdentificacion
            rw["MARCA"] = concepto.descripcion;		//	MARCA	= Descripcion                                        
            rw["UNIDAD"] = concepto.unidad;            //	UNIDAD	= Unidad
            rw["COSTO_PROMEDIO"] = concepto.valorUnitario;	//  COSTO_PROMEDIO = ValorUnitario

            return rw;
        }

        /// <summary>
        /// Same as the 3.3 supplier product row, with the issuer's RFC and name as the owner.
        /// </summary>
        public DataRow FillRowProductSupplierFrom32(DataRow rw, cfdv3_2.ComprobanteConcepto concepto, cfdv3_2.Comprobante comprobante)
        {
            rw["CODIGO"] = !string.IsNullOrWhiteSpace(concepto.noIdentificacion) ? concepto.noIdentificacion : "-";         //	CODIGO	= NoIdentificacion
            rw["MARCA"] = concepto.descripcion;			            //	MARCA	= Descripcion            
            rw["UNIDAD"] = concepto.unidad;		                    //	UNIDAD	= Unidad
            rw["COSTO_PROMEDIO"] = concepto.valorUnitario;			//  COSTO_PROMEDIO = ValorUnitario            
            rw["PROPIEDAD_ID"] = comprobante.Emisor.rfc;
            rw["PROPIEDAD_NOMBRE"] = comprobante.Emisor.nombre;

            return rw;
        }

        /// <summary>
        /// In 3.2, CVE_BLOQ stores the impuesto value exactly as written, with no mapping to ISR,
        /// IVA or IEP, and the rate is converted from its string form.
        /// </summary>
        public DataRow FillRowTrasladoFrom32(DataRow rw, cfdv3_2.ComprobanteImpuestosTraslado traslado, int Num_doc)
        {
            rw["Num_Doc"] = Num_doc;
            rw["CVE_BLOQ"] = traslado.impuesto;    //Clave de bloque
            rw["TASA"] = float.Parse(traslado.tasa.ToString()); //Tasa
            rw["IMPORTE"] = float.Parse(traslado.importe.ToString()); //Importe
            return rw;
        }
        /// <summary>
        /// 3.2 withholding: document number, raw impuesto value and amount only.
        /// </summary>
        public DataRow FillRowRetencionFrom32(DataRow rw, cfdv3_2.ComprobanteImpuestosRetencion retencion, int Num_doc)
        {
            rw["Num_Doc"] = Num_doc;
            rw["CVE_BLOQ"] = retencion.impuesto;    //Clave de bloque
            rw["IMPORTE"] = float.Parse(retencion.importe.ToString()); //Importe
            return rw;
        }
        #endregion
        #endregion

        #region "Métodos para obtención de campos de plantillas"
        /// <summary>
        /// Creates the SQL table for one book on the given connection and records in the registry
        /// which columns it has. The columns are those of the in-memory staging table that the
        /// book's template also defines, and each one's SQL type comes from the template field
        /// type.
        /// </summary>
        private void GetTemplateFields(string Book_Name, string Table_Name, ref SqlConnection _strConnection)
        {
            CLS_Template_Fields book_field;
            List<string> strinsertSQL = new List<string>();

            // Looks up the book to get its template id, then loads that template's field
            // definitions.
            CLS_Template template = new CLS_Template(new CLS_Book().GetBook(Book_Name).TemplateId);
            if (template == null)
                return;

            List<string> lstReturnColumns = new List<string>();
            
            // Walks the staging table's columns in order, so the created table and the Columns
            // list follow that order. Columns that the template does not contain are left out of
            // both.
            foreach (DataColumn column in GetColumnByBook(Book_Name))
            {
                if (template.Fields.Contains(column.ColumnName))
                {
                    book_field = template.Fields.GetField(column.ColumnName, 'E');
                    if (book_field !=  null)
                    {
                        // A field is listed in Columns before its type is checked, so a type
                        // outside the four cases below is named in Columns but gets no column in
                        // the created table.
                        lstReturnColumns.Add(book_field.FieldName);
                        switch (book_field.FieldType.ToUpper())
                        {
                            case "CHAR":
                            case "VARCHAR":
                            case "NCHAR":
                                // Text fields become nullable VARCHAR. For example, a length of 50
                                // gives VARCHAR (50) and a length of 5000 gives VARCHAR (MAX).
                                strinsertSQL.Add(string.Format("{0} VARCHAR ({1}) NULL",
                                                book_field.FieldName,
                                                book_field.Length > 4000 ? "MAX" : book_field.Length.ToString()));
                                break;
                            case "DATETIME":
                                strinsertSQL.Add(string.Format("{0} DATETIME NULL", book_field.FieldName));
                                break;
                            case "INT":
                                strinsertSQL.Add(string.Format("{0} INT NULL", book_field.FieldName));
                                break;
                            case "BIT":
                                strinsertSQL.Add(string.Format("{0} BIT NULL", book_field.FieldName));
                                break;
                        }
                    }
                }
            }

            // The table name comes from the registry row created by AddBook and is bracketed here.
            // All created columns allow NULL.
            SqlHelper.ExecuteNonQuery(string.Format(@"CREATE TABLE [{0}]({1})"
                                        , Table_Name
                                        , string.Join(",", strinsertSQL)
                                        ), _strConnection, null, 0);
            
            /*ACTUALIZA COLUMNAS DE INSERTABLE*/
            dtLogUpload.Rows.Find(Book_Name).BeginEdit();
            // Finds the registry row by its Book primary key and writes the comma-separated column
            // list that ImportData later passes to the procedure.
            dtLogUpload.Rows.Find(Book_Name)["Columns"] = string.Join(",", lstReturnColumns);
            dtLogUpload.Rows.Find(Book_Name).EndEdit();
        }

        /// <summary>
        /// Returns the rows to upload for a book. Client, supplier, employee, product and concept
        /// books are reduced to one row per key, and this also replaces the matching staging field
        /// with the reduced table. Tax books are returned whole because many rows share one
        /// Num_Doc. An unknown book name returns null.
        /// </summary>
        private DataTable GetTemplateFields (string Book)
        {
            switch (Book)
            {
                case "Zeus(CLIE)":
                    return GetColumnTreated(ref dtClient, new string[] { "RFC" });
                case "Zeus(PROV)":
                    return GetColumnTreated(ref dtSupplier, new string[] { "RFC" });
                case "Zeus(NOMI)":
                    return GetColumnTreated(ref dtEmployee, new string[] { "NUM_EMPLEADO" });
                case "Zeus(INVE)":
                    return GetColumnTreated(ref dtProduct, new string[] { "CODIGO" });
                case "Zeus(CFDIsPXP)":
                    return GetColumnTreated(ref dtSupProduct, new string[] { "CODIGO", "PROPIEDAD_ID" });
                case "Zeus(CONC)":
                    return GetColumnTreated(ref dtEmployeeConcept, new string[] { "CODIGO", "PROPIEDAD_ID" });
                case "Zeus(IMPT)":
                    return dtTraslados;
                case "Zeus(IMPTR)":
                    return dtRetenciones;
            }
            return null;
        }

        /// <summary>
        /// Keeps the first row for each distinct combination of key values, preserving the staging
        /// table's column names and types. For example, rows RFC A (name 1), B and A (name 2)
        /// reduce to A (name 1) and B. The ref parameter makes the caller's field point to the
        /// reduced table afterwards.
        /// </summary>
        private DataTable GetColumnTreated (ref DataTable dt, string[] columnsTreated)
        {
            // Distinct key combinations, taken in order of first appearance.
            var dtDS = dt.DefaultView.ToTable(true, columnsTreated);

            DataTable tb1 = new DataTable();
            foreach (DataColumn col in dt.Columns)
                tb1.Columns.Add(new DataColumn(col.ColumnName, col.DataType));

            foreach (DataRow value in dtDS.Rows)
            {
                List<string> strFilter = new List<string>();

                for(int i = 0;i< columnsTreated.Length; i++)
                {
                    // Builds an equality filter per key column, doubling quotes inside values. For
                    // example, CODIGO "o'k" and PROPIEDAD_ID "X" give "CODIGO = 'o''k' AND
                    // PROPIEDAD_ID = 'X'".
                    strFilter.Add(string.Format(@"{0} = '{1}'",columnsTreated[i],value[i].ToString().Replace("'", "''")));
                }

                // Select returns the matching rows in table order, so index 0 is the first row
                // added for that key.
                tb1.ImportRow(dt.Select(string.Join(" AND ", strFilter))[0]);
            }
            dt = tb1;
            return dt;
        }

        /// <summary>
        /// Returns the column collection of the staging table for a book name. The table for that
        /// book must already exist, and an unknown name returns null.
        /// </summary>
        private DataColumnCollection GetColumnByBook(string Book)
        {
            switch (Book)
            {
                case "Zeus(CLIE)":
                    return dtClient.Columns;
                case "Zeus(PROV)":
                    return dtSupplier.Columns;
                case "Zeus(NOMI)":
                    return dtEmployee.Columns;
                case "Zeus(INVE)":
                    return dtProduct.Columns;
                case "Zeus(CFDIsPXP)":
                    return dtSupProduct.Columns;
                case "Zeus(CONC)":
                    return dtEmployeeConcept.Columns;
                case "Zeus(IMPT)":
                    return dtTraslados.Columns;
                case "Zeus(IMPTR)":
                    return dtRetenciones.Columns;
            }
            return null;
        }
        /// <summary>
        /// Creates the registry once, with Book as primary key, and leaves an existing registry as
        /// it is. This lets both the constructor and AddBook call it.
        /// </summary>
        private void AddRowMovementLog()
        {
            if (dtLogUpload == null)
            {
                dtLogUpload = new DataTable();
                dtLogUpload.Columns.Add(new DataColumn() { ColumnName = "Book", DataType = typeof(string) });
                dtLogUpload.Columns.Add(new DataColumn() { ColumnName = "Table_Name", DataType = typeof(string) });
                dtLogUpload.Columns.Add(new DataColumn() { ColumnName = "Columns", DataType = typeof(string) });
                dtLogUpload.Columns.Add(new DataColumn() { ColumnName = "Return_Columns", DataType = typeof(string) });
                dtLogUpload.Columns.Add(new DataColumn() { ColumnName = "Delete_Data", DataType = typeof(bool) });
                // With Book as the key, Rows.Find in GetTemplateFields can locate a book's row,
                // and registering the same book twice would throw a constraint error. ReadXML
                // avoids that by registering each book only when its staging table is first
                // created.
                dtLogUpload.PrimaryKey = new DataColumn[1] { dtLogUpload.Columns[0] };
            }
        }

        /// <summary>
        /// Adds one registry row. The Columns value stays empty until GetTemplateFields fills it
        /// during ImportData.
        /// </summary>
        private void AddBook (string Book, string[] columns, bool Delete_Data)
        {
            AddRowMovementLog();
            // The name is the book, year, month and day joined by underscores, followed by hour
            // and minute with no separator or padding. For example, month 3, day 7 at 9:05 gives
            // "Zeus(CLIE)_<year>_3_7_95". The seconds argument has no placeholder, so the name
            // carries no seconds.
            string Table_Name = string.Format("{0}_{1}_{2}_{3}{4}{5}",Book,DateTime.Now.Year,DateTime.Now.Month,DateTime.Now.Day,DateTime.Now.Hour,DateTime.Now.Minute,DateTime.Now.Second);

            var rw = dtLogUpload.NewRow();
            rw["Book"] = Book;
            rw["Table_Name"] = Table_Name;
            rw["Return_Columns"] = string.Join(",", columns);
            rw["Delete_Data"] = Delete_Data;
            dtLogUpload.Rows.Add(rw);
        }

        /// <summary>
        /// Runs CREATE TABLE with the column definitions given, joined by commas, on the passed
        /// connection. Any failure is rethrown with a prefix naming the temporary table step.
        /// </summary>
        public void CreateTableTemp(string tableName,string[] columns,ref SqlConnection ConnectionString)
        {
            try
            {
                SqlHelper.ExecuteNonQuery(string.Format(@"CREATE TABLE {0}({1})"
                                                        ,tableName
                                                        ,string.Join(",",columns)
                                                        ), ConnectionString, null, 0);
            }
            catch(Exception ex)
            {
                throw new Exception(string.Format("Error al generar tabla temporal: {0}",ex.Message));
            }
        }
        /// <summary>
        /// Writes the table's rows to the SQL table named by its TableName through
        /// CLS_SATProcess_DAL.InsertTable, and rethrows any exception with an insert-specific
        /// prefix.
        /// </summary>
        public void InsertDataTable(DataTable dt, ref SqlConnection Connection)
        {
            try
            {
                
                CLS_SATProcess_DAL.InsertTable(dt, dt.TableName, ref Connection);
            }catch(Exception ex)
            {
                throw new Exception(string.Format("Error al insertar en datatable a sql: {0}", ex.Message));
            }
        }
        #endregion

        #endregion

        #region "Métodos de utilidad"
        /// <summary>
        /// Returns the date if it lies strictly between DateTime.MinValue and DateTime.MaxValue,
        /// and the current time otherwise. For example, a default DateTime, which equals MinValue,
        /// becomes DateTime.Now.
        /// </summary>
        public DateTime ValidDate(DateTime date)
        {
            if (date > DateTime.MinValue && date < DateTime.MaxValue)
                return date;
            else
                return DateTime.Now;
        }
        #endregion
    }
}
