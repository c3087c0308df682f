internal sealed partial class CfdiImporter
{
    /// <summary>
    /// Runs one interactive import. It asks for options, parses the chosen XML invoice, saves it
    /// through CLS_gMaestraSAT_DAL.Save2, and logs the outcome. It then updates the client,
    /// supplier, employee and product books. The filePath argument only seeds xmlPath, and the
    /// first field of the dialog result replaces it before use.
    /// </summary>
    public void ImportInvoices(string filePath)
    {
        LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante voucher32;
        LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_gMaestraInfo masterInfo;
        LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3.Comprobante comprobante33;
        LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_BitacoraInfo logEntry;
        LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_IoXML_BAL xmlBal;
        LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_gComprobanteInfo comprobanteInfo;
        System.Collections.Generic.List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_PagoSATInfo> payments;
        System.Collections.Generic.List<CFDLib.Entities.Complementos.Nomina12.NominaEntity> payrollList12;
        // Created up front because ExtractNumOrden receives the current instance and returns the
        // one kept afterwards.
        LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_AddendaNumOrden_Info orderNumberInfo = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_AddendaNumOrden_Info();
        new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_ValesDeDespensa_Info();
        new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_EstadoDeCuentaCombustibleInfo();
        string errorText;
        System.Data.DataSet xmlDataSet;
        LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteConcepto concept;
        string options;
        bool showDebugMessages;
        string baseUuid;
        LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante comprobante32;
        System.Collections.Generic.List<CFDLib.Entities.NominaEntity> payrollList;
        int paymentIndex, payroll12Index, payrollIndex;
        LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.CLS_gMaestraSAT_DAL masterDal;
        System.Collections.Generic.List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_ImpuestosTrasladosInfo> transferredTaxes;
        System.Collections.Generic.List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_ImpuestosRetencionesInfo> withheldTaxes;
        System.Collections.Generic.List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior.CLS_ComercioExteriorSATInfo> foreignTradeList;
        string tableName1, detailTableName1, tableName2, tableName3, tableName4, tableName5, tableName6, tableName7, tableName8, tableName9, tableName10, tableName11, errorFilePath;
        CFDLib.Entities.NominaEntity payrollEntity;
        string paymentSaveResult, payroll12SaveResult, payrollSaveResult, errorFolder;
        string xmlPath = filePath;
        // PromptForImportOptions returns the text of a hidden result label. ConfirmImportOptions
        // fills that label only after its checks pass, so closing the dialog any other way gives
        // an empty string.
        options = this.PromptForImportOptions(StringLookup.wk(996483466));
        // An empty result means the dialog was dismissed. The method returns before the try block,
        // so no final message box is shown in that case.
        if (string.IsNullOrEmpty(options))
        {
            return;
        }
        // The result holds pipe-separated fields in a fixed order: XML path, log folder,
        // show-debug flag and write-log flag. ConfirmImportOptions formats them in that same
        // order, so the indices 0 to 3 here must stay in step with that format.
        xmlPath = options.Split(new char[] { '|' })[0].ToString();
        string logFolder = options.Split(new char[] { '|' })[1].ToString();
        LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess.CLS_SATProcess_DAL satProcessDal;
        LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL masterBal;
        bool fileFound;
        string version;
        LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_ReciboSAT_BAL receiptBal;
        string saveResult;
        System.Collections.Generic.List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_PagoSATInfo> singlePayment;
        System.Collections.Generic.List<CFDLib.Entities.Complementos.Nomina12.NominaEntity> singlePayroll12;
        // The log file name combines the log folder with a formatted timestamp. When the folder is
        // empty the path is empty. ConfirmImportOptions rejects write-log with an empty or missing
        // folder, so the path is non-empty whenever writeLogFile is true.
        string logFilePath = !string.IsNullOrEmpty(logFolder) ? System.IO.Path.Combine(logFolder, string.Format(StringLookup.wk(996483567), System.DateTime.Now.ToString(StringLookup.wk(996483486)))) : string.Empty;
        // Convert.ToBoolean parses the text that string.Format produced from a bool, so the field
        // holds "True" or "False". Any other text throws here, before the try block.
        showDebugMessages = System.Convert.ToBoolean(options.Split(new char[] { '|' })[2]);
        bool writeLogFile = System.Convert.ToBoolean(options.Split(new char[] { '|' })[3]);
        try
        {
            // Created once, outside the file loop, and reused by the finally block that records
            // one log entry per file.
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_Bitacora_BAL logBal = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_Bitacora_BAL() { ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK };
            satProcessDal = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess.CLS_SATProcess_DAL();
            logEntry = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_BitacoraInfo();
            masterInfo = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_gMaestraInfo();
            masterBal = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL();
            masterDal = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.CLS_gMaestraSAT_DAL();
            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL companyBal = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL();
            // The company info, general config, groupings and company list are read once here.
            // Each per-file CLS_IoXML_BAL then receives them as its settings.
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo companyInfo = companyBal.GetCompaniaInfo();
            this.generalConfig = this.generalConfigBal.GetGeneralConfigInfo();
            System.Collections.Generic.List<LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_AgrupacionesInfo> groupings = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_AgrupacionesSAT_BAL().GetAgreupacionesDefault();
            System.Collections.Generic.List<LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_CompConInfo> companies = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer.CLS_ComConBAL().GetEntityObjects();
            this.generalConfig = this.generalConfigBal.GetGeneralConfigInfo();
            if (showDebugMessages)
            {
                System.Windows.Forms.MessageBox.Show(string.Format(StringLookup.wk(996483515), System.DateTime.Now, StringLookup.wk(996483499)));
            }
            if (writeLogFile)
            {
                System.IO.File.AppendAllText(logFilePath, string.Format(StringLookup.wk(996483450), System.DateTime.Now, StringLookup.wk(996483499), System.Environment.NewLine));
            }
            // Sets up the book datasets before the loop. FillAdditionalBooks writes into those
            // fields for each file, and the block after the loop writes them back.
            this.InitializeBookDatasets(masterBal);
            // The list always holds exactly the one path from the dialog, so the loop runs once.
            // The per-file structure still governs its error and log handling.
            System.Collections.Generic.List<string> files = new System.Collections.Generic.List<string>();
            files.Add(xmlPath);
            this.generalConfig = this.generalConfigBal.GetGeneralConfigInfo();
            LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer.CLS_AdditionalComponentsBAL additionalComponents;
            foreach (string xmlFile in files)
            {
                // These are reset for each file. An empty errorText is treated as success by the
                // finally block, and fileFound decides whether the error-folder handling runs.
                errorText = string.Empty;
                fileFound = true;
                try
                {
                    try
                    {
                        this.currentUuid = xmlFile.Substring(xmlFile.LastIndexOf(StringLookup.wk(996496219)) + 1, xmlFile.LastIndexOf(StringLookup.wk(996499159)) - xmlFile.LastIndexOf(StringLookup.wk(996496219)) - 1);
                        // On a missing file, fileFound is cleared before the throw. The finally
                        // block then skips the move and only writes the log entry.
                        if (!System.IO.File.Exists(xmlFile))
                        {
                            fileFound = false;
                            throw new System.Exception(StringLookup.wk(996496351));
                        }
                        logEntry = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_BitacoraInfo();
                        xmlBal = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_IoXML_BAL() { FacturakInfo = companyInfo, GralConfig = this.generalConfig, AgrupacionesList = groupings, CompanyList = companies };
                        // If IsValid returns false nothing is parsed or saved and nothing is
                        // thrown. errorText stays empty, so the log records the same message as a
                        // successful import.
                        if (xmlBal.IsValid(xmlFile))
                        {
                            masterInfo = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_gMaestraInfo();
                            masterInfo.XML = xmlBal.ReadTextFile(xmlFile, (System.Text.Encoding)null);
                            // Builds a first comprobante object from masterInfo, which holds only
                            // the raw XML at this point. Both version branches below pass this
                            // object back in to be completed.
                            comprobanteInfo = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer.CLS_IoXMLBAL.CreategComprobanteObject((LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_gComprobanteInfo)null, masterInfo, 0);
                            comprobante33 = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3.Comprobante();
                            comprobante32 = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante();
                            // The version read from the XML text picks the parser. A match loads
                            // the file with the cfdv3_3 model; any other value uses the cfdv3_2
                            // model.
                            version = masterBal.GetVersionComprobante(masterInfo.XML);
                            if (version == StringLookup.wk(996471509))
                            {
                                comprobante33 = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(xmlFile);
                                // GetXMLInfo3_3 returns the masterInfo used from here on, so
                                // masterInfo.uuid, Origen and AgrupacionId are only reliable after
                                // this call.
                                masterInfo = xmlBal.GetXMLInfo3_3(masterInfo, comprobante33, logEntry);
                                xmlBal.SetRetencionesLocales33(comprobante33);
                                comprobanteInfo = xmlBal.CreategComprobanteObject3_3(comprobanteInfo, comprobante33, xmlFile);
                                // currentUuid switches from the file-name guess to the parsed
                                // UUID. Error-file and log names then follow the document's own
                                // UUID.
                                this.currentUuid = masterInfo.uuid;
                                if (showDebugMessages)
                                {
                                    System.Windows.Forms.MessageBox.Show(string.Format(StringLookup.wk(996483430), new object[] {
                                        System.DateTime.Now,
                                        StringLookup.wk(996483336),
                                        masterInfo.AgrupacionId,
                                        masterInfo.Origen,
                                        masterInfo.TipoComprobante
                                    }));
                                }
                                orderNumberInfo = this.ExtractNumOrden(masterInfo, orderNumberInfo);
                                this.ParseVoucher(masterInfo);
                                // The && short-circuits, so ParseFuelStatement runs only when the
                                // fuel-statement setting is on. A null result from it sets a flag
                                // on satProcessDal.
                                if (this.generalConfig.EstadoDeCuentaCombustible && this.ParseFuelStatement(masterInfo) == null)
                                {
                                    satProcessDal.IsNullEstadoDeCuentaCombustible = true;
                                }
                                // Writes a small text file under the current directory whose name
                                // contains DateTime.Now.Ticks, so each import normally gets a new
                                // file. AppendText creates the file when it does not exist. This
                                // is done only in the cfdv3_3 branch.
                                using (System.IO.StreamWriter writer = System.IO.File.AppendText(string.Format(StringLookup.wk(996483383), System.Environment.CurrentDirectory, System.DateTime.Now.Ticks)))
                                {
                                    // Holds the order number and UUID from ExtractNumOrden. When
                                    // it returned null, a fixed looked-up line is written instead.
                                    if (orderNumberInfo != null)
                                    {
                                        writer.WriteLine(StringLookup.wk(996483791) + orderNumberInfo.numOrden + StringLookup.wk(996483838) + orderNumberInfo.UUID);
                                    }
                                    else
                                    {
                                        writer.WriteLine(StringLookup.wk(996483823));
                                    }
                                    writer.Close();
                                }
                            }
                            else
                            {
                                try
                                {
                                    comprobante32 = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(xmlFile);
                                }
                                catch
                                {
                                    throw;
                                }
                                masterInfo = xmlBal.GetXMLInfo(masterInfo, comprobante32, logEntry);
                                // SetImpuestoISH takes masterInfo by ref, so it may replace the
                                // instance that the rest of the method uses.
                                xmlBal.SetImpuestoISH(ref masterInfo, comprobante32);
                                comprobanteInfo = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer.CLS_IoXMLBAL.CreategComprobanteObject(comprobanteInfo, comprobante32, xmlFile);
                                // Same switch as in the other branch: the parsed UUID replaces the
                                // name derived from the file.
                                this.currentUuid = masterInfo.uuid;
                                orderNumberInfo = this.ExtractNumOrden(masterInfo, orderNumberInfo);
                                this.ParseVoucher(masterInfo);
                                if (this.generalConfig.EstadoDeCuentaCombustible && this.ParseFuelStatement(masterInfo) == null)
                                {
                                    satProcessDal.IsNullEstadoDeCuentaCombustible = true;
                                }
                            }
                            // Taxes, payments and foreign-trade data are read from the xmlBal
                            // instance that parsed this file, after the parse has run.
                            transferredTaxes = xmlBal.GetImpuestosTrasladados();
                            withheldTaxes = xmlBal.GetImpuestosRetenidos();
                            payments = xmlBal.GetPagos();
                            // Shows the payment count only when debug messages are on and at least
                            // one payment was found.
                            if (showDebugMessages && payments.Count > 0)
                            {
                                System.Windows.Forms.MessageBox.Show(string.Format(StringLookup.wk(996483722), System.DateTime.Now, StringLookup.wk(996451600), payments.Count));
                            }
                            foreignTradeList = xmlBal.GetComercioExteriorList();
                            this.masterData.GetHeaderTableName(StringLookup.wk(996417701));
                            this.masterData.GetHeaderTableName(StringLookup.wk(996419517));
                            // Table names are resolved through masterData by looked-up keys and
                            // passed to Save2 in a fixed order. Save2 receives the first two keys
                            // themselves, not resolved names.
                            tableName1 = this.masterData.GetHeaderTableName(StringLookup.wk(996428319));
                            detailTableName1 = this.masterData.GetDetailTableName(StringLookup.wk(996428319));
                            tableName2 = this.masterData.GetHeaderTableName(StringLookup.wk(996428768));
                            tableName3 = this.masterData.GetHeaderTableName(StringLookup.wk(996428673));
                            tableName4 = this.masterData.GetHeaderTableName(StringLookup.wk(996428630));
                            tableName5 = this.masterData.GetHeaderTableName(StringLookup.wk(996428658));
                            tableName6 = this.masterData.GetHeaderTableName(StringLookup.wk(996428558));
                            tableName7 = this.masterData.GetHeaderTableName(StringLookup.wk(996423436));
                            tableName8 = this.masterData.GetHeaderTableName(StringLookup.wk(996423834));
                            tableName9 = this.masterData.GetHeaderTableName(StringLookup.wk(996423808));
                            tableName10 = this.masterData.GetHeaderTableName(StringLookup.wk(996456362));
                            tableName11 = this.masterData.GetHeaderTableName(StringLookup.wk(996498646));
                            this.masterData.GetHeaderTableName(StringLookup.wk(996426103));
                            this.masterData.GetHeaderTableName(StringLookup.wk(996416179));
                            this.masterData.GetDetailTableName(StringLookup.wk(996416179));
                            this.masterData.GetHeaderTableName(StringLookup.wk(996498683));
                            receiptBal = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_ReciboSAT_BAL();
                            // Default values for the case where Origen does not match below.
                            // voucher32 stays an empty cfdv3_2 object and both payroll lists stay
                            // empty, so the Count checks at the save step still work.
                            voucher32 = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante();
                            new CFDLib.Entities.Complementos.Nomina12.NominaEntity();
                            payrollList12 = new System.Collections.Generic.List<CFDLib.Entities.Complementos.Nomina12.NominaEntity>();
                            payrollEntity = new CFDLib.Entities.NominaEntity();
                            payrollList = new System.Collections.Generic.List<CFDLib.Entities.NominaEntity>();
                            // Payroll data is read only when Origen matches this looked-up value.
                            // For every other origin the payroll lists stay empty and the invoice
                            // is saved once.
                            if (masterInfo.Origen == StringLookup.wk(996471523))
                            {
                                // The receipt layer takes a cfdv3_2 voucher. A cfdv3_3 document is
                                // therefore copied field by field into a cfdv3_2 object:
                                // complement, issuer, receiver, totals and concepts.
                                if (version == StringLookup.wk(996471509))
                                {
                                    voucher32.Complemento = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteComplemento();
                                    voucher32.Complemento.Any = comprobante33.Complemento.Any;
                                    voucher32.Emisor = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteEmisor();
                                    voucher32.Emisor.rfc = comprobante33.Emisor.Rfc;
                                    voucher32.Emisor.nombre = comprobante33.Emisor.Nombre;
                                    voucher32.Receptor = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteReceptor();
                                    voucher32.Receptor.rfc = comprobante33.Receptor.Rfc;
                                    voucher32.Receptor.nombre = comprobante33.Receptor.Nombre;
                                    // Every receiver address field is set to an empty string
                                    // rather than left null.
                                    voucher32.Receptor.Domicilio = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.t_Ubicacion();
                                    voucher32.Receptor.Domicilio.calle = string.Empty;
                                    voucher32.Receptor.Domicilio.noExterior = string.Empty;
                                    voucher32.Receptor.Domicilio.noInterior = string.Empty;
                                    voucher32.Receptor.Domicilio.referencia = string.Empty;
                                    voucher32.Receptor.Domicilio.colonia = string.Empty;
                                    voucher32.Receptor.Domicilio.localidad = string.Empty;
                                    voucher32.Receptor.Domicilio.municipio = string.Empty;
                                    voucher32.Receptor.Domicilio.estado = string.Empty;
                                    voucher32.Receptor.Domicilio.pais = string.Empty;
                                    voucher32.Receptor.Domicilio.codigoPostal = string.Empty;
                                    voucher32.serie = comprobante33.Serie;
                                    voucher32.folio = comprobante33.Folio;
                                    voucher32.Moneda = comprobante33.Moneda;
                                    // TipoCambio is stored as text in the cfdv3_2 model, so the
                                    // cfdv3_3 value is converted with ToString.
                                    voucher32.TipoCambio = comprobante33.TipoCambio.ToString();
                                    voucher32.metodoDePago = comprobante33.MetodoPago;
                                    voucher32.condicionesDePago = comprobante33.CondicionesDePago;
                                    voucher32.formaDePago = comprobante33.FormaPago;
                                    voucher32.subTotal = comprobante33.SubTotal;
                                    voucher32.total = comprobante33.Total;
                                    voucher32.Conceptos = new System.Collections.Generic.List<LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteConcepto>();
                                    // Copies each cfdv3_3 concept into a cfdv3_2 concept.
                                    // ClaveUnidad goes into unidad.
                                    foreach (LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3.ComprobanteConcepto sourceConcept in comprobante33.Conceptos)
                                    {
                                        concept = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteConcepto();
                                        concept.cantidad = sourceConcept.Cantidad;
                                        concept.descripcion = sourceConcept.Descripcion;
                                        concept.importe = sourceConcept.Importe;
                                        concept.noIdentificacion = sourceConcept.NoIdentificacion;
                                        concept.unidad = sourceConcept.ClaveUnidad;
                                        concept.valorUnitario = sourceConcept.ValorUnitario;
                                        voucher32.Conceptos.Add(concept);
                                    }
                                    voucher32.Conceptos[0].descripcion = comprobante33.Conceptos[0].Descripcion;
                                }
                                else
                                {
                                    // For cfdv3_2 documents the parsed comprobante32 instance
                                    // itself becomes the voucher. No copy is made.
                                    voucher32 = comprobante32;
                                }
                                xmlDataSet = new System.Data.DataSet();
                                // DataSet.ReadXml infers tables and columns from the document
                                // structure. The check below looks up the payroll table by a
                                // looked-up name.
                                xmlDataSet.ReadXml(xmlFile);
                                // Requires the table to exist, to have at least one row and to
                                // contain the version column. Without all three, no payroll list
                                // is built and both lists stay empty.
                                if (xmlDataSet != null && xmlDataSet.Tables.Contains(StringLookup.wk(996471473)) && (xmlDataSet.Tables[StringLookup.wk(996471473)].Rows.Count > 0 && xmlDataSet.Tables[StringLookup.wk(996471473)].Columns.Contains(StringLookup.wk(996471460))))
                                {
                                    // The value in the first row picks the payroll reader. A match
                                    // builds the Nomina12 list from the DataSet; any other value
                                    // builds the older NominaEntity list from the file path.
                                    if (xmlDataSet.Tables[StringLookup.wk(996471473)].Rows[0][StringLookup.wk(996471460)].ToString() == StringLookup.wk(996471435))
                                    {
                                        payrollList12 = receiptBal.CreateNomina12Object3_3_List(xmlDataSet, (object)voucher32);
                                    }
                                    else
                                    {
                                        payrollList = receiptBal.CreateNominaObject_List(xmlFile, voucher32);
                                    }
                                }
                            }
                            {
                                // Passed by ref to every Save2 call below, so it carries across
                                // the payment and payroll loops.
                                int savedCount = 0;
                                // A plain invoice with no payments and no payroll is saved once.
                                // The empty lists and the default payrollEntity are passed as they
                                // are.
                                if (payments.Count == 0 && payrollList12.Count == 0 && payrollList.Count == 0)
                                {
                                    // Save2 reports failure through a non-empty string, not an
                                    // exception. Turning it into an exception sends control to the
                                    // catch block, which sets errorText and so moves the file to
                                    // the error folder.
                                    saveResult = masterDal.Save2(masterInfo, comprobanteInfo, transferredTaxes, withheldTaxes, StringLookup.wk(996417701), StringLookup.wk(996419517), tableName1, detailTableName1, tableName11, tableName2, tableName3, tableName4, tableName5, tableName6, ref savedCount, payments, payrollList12, tableName7, voucher32, payrollEntity, foreignTradeList, tableName8, tableName9, tableName10, null, string.Empty, null, string.Empty, string.Empty, null, string.Empty);
                                    if (!string.IsNullOrEmpty(saveResult))
                                    {
                                        throw new System.Exception(saveResult);
                                    }
                                }
                                else
                                {
                                    // The original UUID is kept so every suffix is built from it,
                                    // not from the previous suffix.
                                    baseUuid = masterInfo.uuid;
                                    if (payments.Count > 0)
                                    {
                                        // Saves one record per payment, each with a one-item
                                        // payment list. Index 0 keeps the UUID from the document.
                                        // A later index uses the looked-up format with the base
                                        // UUID and the index; for example, three payments give the
                                        // base UUID, then format(base, "1"), then format(base,
                                        // "2").
                                        for (paymentIndex = 0; paymentIndex < payments.Count; ++paymentIndex)
                                        {
                                            singlePayment = new System.Collections.Generic.List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_PagoSATInfo>();
                                            singlePayment.Add(payments[paymentIndex]);
                                            if (paymentIndex > 0)
                                            {
                                                masterInfo.uuid = string.Format(StringLookup.wk(996499184), baseUuid, paymentIndex.ToString());
                                                comprobanteInfo.UUID = string.Format(StringLookup.wk(996499184), baseUuid, paymentIndex.ToString());
                                            }
                                            paymentSaveResult = masterDal.Save2(masterInfo, comprobanteInfo, transferredTaxes, withheldTaxes, StringLookup.wk(996417701), StringLookup.wk(996419517), tableName1, detailTableName1, tableName11, tableName2, tableName3, tableName4, tableName5, tableName6, ref savedCount, singlePayment, payrollList12, tableName7, voucher32, payrollEntity, foreignTradeList, tableName8, tableName9, tableName10, null, string.Empty, null, string.Empty, string.Empty, null, string.Empty);
                                            if (showDebugMessages)
                                            {
                                                System.Windows.Forms.MessageBox.Show(string.Format(StringLookup.wk(996483722), System.DateTime.Now, StringLookup.wk(996483764), paymentSaveResult));
                                            }
                                            if (!string.IsNullOrEmpty(paymentSaveResult))
                                            {
                                                // A failed save throws at once, so any remaining
                                                // payments in this file are not saved.
                                                throw new System.Exception(paymentSaveResult);
                                            }
                                        }
                                    }
                                    if (payrollList12.Count > 0)
                                    {
                                        // Same scheme for Nomina12 payroll: one Save2 call per
                                        // entry, each with a one-item payroll list. The full
                                        // payments list is passed unchanged with each call.
                                        for (payroll12Index = 0; payroll12Index < payrollList12.Count; ++payroll12Index)
                                        {
                                            singlePayroll12 = new System.Collections.Generic.List<CFDLib.Entities.Complementos.Nomina12.NominaEntity>();
                                            singlePayroll12.Add(payrollList12[payroll12Index]);
                                            if (payroll12Index > 0)
                                            {
                                                masterInfo.uuid = string.Format(StringLookup.wk(996499184), baseUuid, payroll12Index.ToString());
                                                comprobanteInfo.UUID = string.Format(StringLookup.wk(996499184), baseUuid, payroll12Index.ToString());
                                            }
                                            payroll12SaveResult = masterDal.Save2(masterInfo, comprobanteInfo, transferredTaxes, withheldTaxes, StringLookup.wk(996417701), StringLookup.wk(996419517), tableName1, detailTableName1, tableName11, tableName2, tableName3, tableName4, tableName5, tableName6, ref savedCount, payments, singlePayroll12, tableName7, voucher32, payrollEntity, foreignTradeList, tableName8, tableName9, tableName10, null, string.Empty, null, string.Empty, string.Empty, null, string.Empty);
                                            if (showDebugMessages)
                                            {
                                                System.Windows.Forms.MessageBox.Show(string.Format(StringLookup.wk(996483722), System.DateTime.Now, StringLookup.wk(996483651), payroll12SaveResult));
                                            }
                                            if (!string.IsNullOrEmpty(payroll12SaveResult))
                                            {
                                                throw new System.Exception(payroll12SaveResult);
                                            }
                                        }
                                    }
                                    if (payrollList.Count > 0)
                                    {
                                        // Older payroll entries are passed one at a time as the
                                        // single payrollEntity argument, not as a list. The
                                        // index-based UUID suffix works as in the loops above.
                                        for (payrollIndex = 0; payrollIndex < payrollList.Count; ++payrollIndex)
                                        {
                                            if (payrollIndex > 0)
                                            {
                                                masterInfo.uuid = string.Format(StringLookup.wk(996499184), baseUuid, payrollIndex.ToString());
                                                comprobanteInfo.UUID = string.Format(StringLookup.wk(996499184), baseUuid, payrollIndex.ToString());
                                            }
                                            payrollSaveResult = masterDal.Save2(masterInfo, comprobanteInfo, transferredTaxes, withheldTaxes, StringLookup.wk(996417701), StringLookup.wk(996419517), tableName1, detailTableName1, tableName11, tableName2, tableName3, tableName4, tableName5, tableName6, ref savedCount, payments, payrollList12, tableName7, voucher32, payrollList[payrollIndex], foreignTradeList, tableName8, tableName9, tableName10, null, string.Empty, null, string.Empty, string.Empty, null, string.Empty);
                                            if (showDebugMessages)
                                            {
                                                System.Windows.Forms.MessageBox.Show(string.Format(StringLookup.wk(996483722), System.DateTime.Now, StringLookup.wk(996483598), payrollSaveResult));
                                            }
                                            if (!string.IsNullOrEmpty(payrollSaveResult))
                                            {
                                                throw new System.Exception(payrollSaveResult);
                                            }
                                        }
                                    }
                                }
                                // Adds clients, suppliers, employees and products found in this
                                // file to the book fields, chosen by masterInfo.Origen.
                                additionalComponents = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer.CLS_AdditionalComponentsBAL();
                                try
                                {
                                    // An exception here is caught and ignored, so errorText stays
                                    // empty, the import counts as successful and the file is not
                                    // moved.
                                    additionalComponents.FillAdditionalBooks(masterInfo.Origen, xmlFile, ref this.clientsBook, ref this.suppliersBook, ref this.employeesBook, ref this.productsBook, ref this.supplierProductsBook, ref this.employeeProductsBook);
                                }
                                catch (System.Exception)
                                {
                                }
                            }
                        }
                    }
                    catch (System.Exception ex)
                    {
                        // Shows the full message to the user. The stored text is cut to 100
                        // characters by StringLimit and passed through sqlEscape before it reaches
                        // the log entry.
                        System.Windows.Forms.MessageBox.Show(ex.Message);
                        errorText = LORVAVEX.PROCNASA.Funciones.sqlEscape(LORVAVEX.PROCNASA.Funciones.StringLimit(ex.Message, 100, StringLookup.wk(996499131)));
                    }
                }
                finally
                {
                    // Runs whether or not an exception occurred. The error-folder handling is
                    // skipped only when the XML file did not exist.
                    if (fileFound)
                    {
                        // The error folder is derived from FolderFacturasEmitidas in the general
                        // config. It is created when missing so the move below has a destination.
                        errorFolder = string.Format(StringLookup.wk(996499121), this.generalConfig.FolderFacturasEmitidas);
                        if (!System.IO.Directory.Exists(errorFolder))
                        {
                            System.IO.Directory.CreateDirectory(errorFolder);
                        }
                        errorFilePath = System.IO.Path.Combine(errorFolder, string.Format(StringLookup.wk(996421103), this.currentUuid));
                        // An existing error file with the same UUID-based name is deleted even
                        // when this import succeeded. A later failure can then move the file
                        // without a name clash.
                        if (System.IO.File.Exists(errorFilePath))
                        {
                            System.IO.File.Delete(errorFilePath);
                        }
                        // The XML file is moved into the error folder only when an error was
                        // recorded and the file is still in place.
                        if (!string.IsNullOrEmpty(errorText) && System.IO.File.Exists(xmlFile))
                        {
                            System.IO.File.Move(xmlFile, errorFilePath);
                        }
                        if (!string.IsNullOrEmpty(errorText))
                        {
                            // Adds the error-file path to the message, so the log entry shows
                            // where the failed XML was moved.
                            errorText = string.Format(StringLookup.wk(996499029), errorText, errorFilePath);
                        }
                    }
                    // A fresh entry is built for every file, including missing or invalid ones,
                    // and saved through the logBal created before the loop.
                    logEntry = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_BitacoraInfo();
                    logEntry.Message = string.IsNullOrEmpty(errorText) ? StringLookup.wk(996439139) : errorText;
                    logEntry.Evento = StringLookup.wk(996421030);
                    logEntry.FileName = string.Format(StringLookup.wk(996421103), this.currentUuid);
                    logEntry.FullFileName = xmlFile;
                    logEntry.FechaImportacion = System.DateTime.Now;
                    // masterInfo is null only if it was never assigned. In that case the XML is
                    // logged as empty and the origin falls back to a looked-up default.
                    if (masterInfo != null)
                    {
                        logEntry.XML = string.IsNullOrEmpty(masterInfo.XML) ? string.Empty : masterInfo.XML;
                        logEntry.Origen = string.IsNullOrEmpty(masterInfo.Origen) ? StringLookup.wk(996421048) : masterInfo.Origen;
                    }
                    else
                    {
                        logEntry.XML = string.Empty;
                        logEntry.Origen = StringLookup.wk(996421048);
                    }
                    logEntry.FechaDeEvento = System.DateTime.Now;
                    // The entry is stamped with the login of the user in the global session.
                    logEntry.Usuario = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login;
                    logBal.Save(logEntry);
                }
            }
            // After the loop, each book is written back only when its import flag is set, the book
            // exists and its header table has rows. Any exception in this step is swallowed.
            try
            {
                if (this.importClient && this.clientsBook != null && this.clientsBook.HeaderTable.Rows.Count > 0)
                {
                    this.clientsBook.Update();
                }
                if (this.importSupplier && this.suppliersBook != null && this.suppliersBook.HeaderTable.Rows.Count > 0)
                {
                    this.suppliersBook.Update();
                }
                if (this.importEmployee && this.employeesBook != null && this.employeesBook.HeaderTable.Rows.Count > 0)
                {
                    this.employeesBook.Update();
                }
                if (this.importProduct && this.productsBook != null && this.productsBook.HeaderTable.Rows.Count > 0)
                {
                    this.productsBook.Update();
                }
                if (this.importSupplierProduct && this.supplierProductsBook != null && this.supplierProductsBook.HeaderTable.Rows.Count > 0)
                {
                    this.supplierProductsBook.Update();
                }
                if (this.importEmployeeConcept && this.employeeProductsBook != null && this.employeeProductsBook.HeaderTable.Rows.Count > 0)
                {
                    this.employeeProductsBook.Update();
                }
            }
            catch
            {
            }
        }
        catch (System.Exception ex)
        {
            // Catches failures outside the per-file handling, such as the setup reads. It shows
            // the message and stores a formatted version in errorMessage.
            System.Windows.Forms.MessageBox.Show(ex.Message);
            this.errorMessage = string.Format(StringLookup.wk(996484057), ex.Message);
        }
        finally
        {
            // Runs on every path through the try block, so a closing message box appears after
            // both success and failure.
            System.Windows.Forms.MessageBox.Show(StringLookup.wk(996484032));
        }
    }

    /// <summary>
    /// Builds the options dialog in code and shows it modally. The two text boxes open a file or
    /// folder browser on double-click, and the OK button runs ConfirmImportOptions. The return
    /// value is the text of a hidden result label, empty unless the confirm handler accepted the
    /// input.
    /// </summary>
    public string PromptForImportOptions(string title)
    {
        System.Windows.Forms.Form form = new System.Windows.Forms.Form() { Name = StringLookup.wk(996484074), Text = StringLookup.wk(996483996) + title, Size = new System.Drawing.Size(300, 300) };
        System.Windows.Forms.Label label = new System.Windows.Forms.Label();
        label.Dock = System.Windows.Forms.DockStyle.Bottom;
        label.Text = StringLookup.wk(996483980);
        form.Controls.Add(label);
        System.Windows.Forms.TextBox textBox = new System.Windows.Forms.TextBox();
        textBox.Dock = System.Windows.Forms.DockStyle.Bottom;
        textBox.Name = StringLookup.wk(996484026);
        // Both text boxes share one double-click handler. It tells them apart by Name, so these
        // names must match the ones checked in BrowseOnDoubleClick and ConfirmImportOptions.
        textBox.DoubleClick += new System.EventHandler(this.BrowseOnDoubleClick);
        form.Controls.Add(textBox);
        label = new System.Windows.Forms.Label();
        label.Dock = System.Windows.Forms.DockStyle.Bottom;
        label.Text = StringLookup.wk(996484004);
        form.Controls.Add(label);
        textBox = new System.Windows.Forms.TextBox();
        textBox.Dock = System.Windows.Forms.DockStyle.Bottom;
        textBox.Name = StringLookup.wk(996483922);
        textBox.DoubleClick += new System.EventHandler(this.BrowseOnDoubleClick);
        form.Controls.Add(textBox);
        System.Windows.Forms.Button okButton = new System.Windows.Forms.Button();
        okButton.Dock = System.Windows.Forms.DockStyle.Bottom;
        okButton.Name = StringLookup.wk(996483905);
        okButton.Text = StringLookup.wk(996439139);
        okButton.Click += new System.EventHandler(this.ConfirmImportOptions);
        form.Controls.Add(okButton);
        // This label has empty text and is used only to carry the confirmed options string back to
        // the caller through its Text property.
        label = new System.Windows.Forms.Label();
        label.Dock = System.Windows.Forms.DockStyle.Bottom;
        label.Name = StringLookup.wk(996483954);
        label.Text = string.Empty;
        form.Controls.Add(label);
        System.Windows.Forms.CheckBox checkBox = new System.Windows.Forms.CheckBox();
        checkBox.Dock = System.Windows.Forms.DockStyle.Bottom;
        checkBox.Name = StringLookup.wk(996483936);
        checkBox.Text = StringLookup.wk(996483849);
        form.Controls.Add(checkBox);
        checkBox = new System.Windows.Forms.CheckBox();
        checkBox.Dock = System.Windows.Forms.DockStyle.Bottom;
        checkBox.Name = StringLookup.wk(996486367);
        checkBox.Text = StringLookup.wk(996486349);
        form.Controls.Add(checkBox);
        // ShowDialog blocks until the form closes. ConfirmImportOptions closes it only after its
        // checks pass; otherwise the user closes the window.
        form.ShowDialog();
        // form.Controls is looked up by the control's Name. Closing without confirming leaves this
        // label empty, which the caller treats as cancel.
        return form.Controls[StringLookup.wk(996483954)].Text;
    }

    /// <summary>
    /// The sender's Name decides which browser opens: a file dialog for the XML box, a folder
    /// dialog for the log box. The text box is changed only when the chosen path exists, so
    /// cancelling a browser leaves the typed text as it was.
    /// </summary>
    private void BrowseOnDoubleClick(object sender, System.EventArgs args)
    {
        System.Windows.Forms.TextBox textBox = (System.Windows.Forms.TextBox)sender;
        // The text boxes are added straight to the form, so Parent is the form and sibling
        // controls can be looked up by name.
        System.Windows.Forms.Form form = (System.Windows.Forms.Form)textBox.Parent;
        if (textBox.Name == StringLookup.wk(996484026))
        {
            System.Windows.Forms.OpenFileDialog openDialog = new System.Windows.Forms.OpenFileDialog() { Filter = StringLookup.wk(996486293) };
            openDialog.ShowDialog();
            // A cancelled OpenFileDialog leaves FileName empty, File.Exists returns false for it,
            // and the text box keeps its value.
            if (System.IO.File.Exists(openDialog.FileName))
            {
                form.Controls[StringLookup.wk(996484026)].Text = openDialog.FileName;
            }
        }
        if (textBox.Name == StringLookup.wk(996483922))
        {
            System.Windows.Forms.FolderBrowserDialog folderDialog = new System.Windows.Forms.FolderBrowserDialog();
            folderDialog.ShowDialog();
            // A cancelled FolderBrowserDialog gives an empty or unchanged SelectedPath.
            // Directory.Exists filters out the empty case.
            if (System.IO.Directory.Exists(folderDialog.SelectedPath))
            {
                form.Controls[StringLookup.wk(996483922)].Text = folderDialog.SelectedPath;
            }
        }
    }

    /// <summary>
    /// Checks the dialog input and, when it passes, writes the four options into the hidden result
    /// label and closes the form. Any failed check throws into the local catch, which shows the
    /// message and leaves the form open with the result label empty.
    /// </summary>
    private void ConfirmImportOptions(object sender, System.EventArgs args)
    {
        System.Windows.Forms.Form form = (System.Windows.Forms.Form)((System.Windows.Forms.Button)sender).Parent;
        try
        {
            string xmlPath = form.Controls[StringLookup.wk(996484026)].Text;
            string logFolder = form.Controls[StringLookup.wk(996483922)].Text;
            bool writeLog;
            // Both check boxes are found by name and cast. The names must match those set in
            // PromptForImportOptions or the lookup gives null.
            bool showDebug = ((System.Windows.Forms.CheckBox)form.Controls[StringLookup.wk(996483936)]).Checked;
            writeLog = ((System.Windows.Forms.CheckBox)form.Controls[StringLookup.wk(996486367)]).Checked;
            // The XML path is required and must name an existing file.
            if (string.IsNullOrEmpty(xmlPath))
            {
                throw new System.Exception(StringLookup.wk(996486332));
            }
            if (!System.IO.File.Exists(xmlPath))
            {
                throw new System.Exception(StringLookup.wk(996486235));
            }
            // The log folder is checked only when logging is requested. An empty folder is allowed
            // when logging is off, and ImportInvoices then uses an empty log path.
            if (writeLog && string.IsNullOrEmpty(logFolder))
            {
                throw new System.Exception(StringLookup.wk(996486268));
            }
            if (writeLog && !System.IO.Directory.Exists(logFolder))
            {
                throw new System.Exception(StringLookup.wk(996486268));
            }
            // Values go in the order path, folder, show-debug, write-log. ImportInvoices splits
            // the result on '|' and reads indices 0 to 3 in that order. The bools become "True" or
            // "False", which Convert.ToBoolean accepts.
            form.Controls[StringLookup.wk(996483954)].Text = string.Format(StringLookup.wk(996486165), new object[] {
                xmlPath,
                logFolder,
                showDebug,
                writeLog
            });
            form.Close();
        }
        catch (System.Exception ex)
        {
            System.Windows.Forms.MessageBox.Show(string.Format(StringLookup.wk(996486207), ex.Message));
        }
    }

    /// <summary>
    /// Plain accessor pairs over private fields, with no checks or side effects. ImportInvoices
    /// does not use them and takes its path from the dialog instead.
    /// </summary>
    public string GetXmlFolder()
    {
        return this.xmlFolder;
    }

    public void SetXmlFolder(string value)
    {
        this.xmlFolder = value;
    }

    public System.Data.DataTable GetResultTable()
    {
        return this.resultTable;
    }

    public void SetResultTable(System.Data.DataTable value)
    {
        this.resultTable = value;
    }

    /// <summary>
    /// The progress value is stored as given, with no range check.
    /// </summary>
    public int GetProgress()
    {
        return this.progress;
    }

    public void SetProgress(int value)
    {
        this.progress = value;
    }

    public string GetFileMessage()
    {
        return this.fileMessage;
    }

    public void SetFileMessage(string value)
    {
        this.fileMessage = value;
    }

    public string GetStepMessage()
    {
        return this.stepMessage;
    }

    public void SetStepMessage(string value)
    {
        this.stepMessage = value;
    }

    /// <summary>
    /// Returns the stored request object itself, so changes through the returned reference also
    /// affect this instance's field.
    /// </summary>
    public LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo GetRequestInfo()
    {
        return this.requestInfo;
    }

    public void SetRequestInfo(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo value)
    {
        this.requestInfo = value;
    }
}
