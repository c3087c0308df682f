/*
 * Registers a set of receivables and products-per-client items in the eBook configuration store:
 * reports, subsets that display them, a template filter, a view, and toolbar buttons that open
 * those subsets. Each item is first looked up by a fixed code, name, or prompt, and is then either
 * reused or created. Reports are created before the subsets that point at them, and subsets before
 * the buttons that reference them. Buttons are saved only when a temporary icon file can be
 * written beside the running program. The button methods call the subset methods, which in turn
 * call the report methods, so one button call can save three records.
 */
using System;
using System.Collections.Generic;
using System.IO;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// Stateless helper: no fields are kept between calls, and every method opens its own
    /// business-layer objects, so calls can run in any order and can be repeated.
    /// </summary>
    public class CLS_Clientes_BAL
    {
        #region .:Constructors:.
        public CLS_Clientes_BAL()
        { }
        #endregion

        /// <summary>
        /// Reads the subset stored under code "CMSC.0006" and starts a blank one if none exists,
        /// then overwrites every listed property. Because of this, repeated calls update the same
        /// record instead of adding a new one, provided the lookup finds it.
        /// </summary>
        public CLS_SubsetInfo createDefaultSubset()
        {
            CLS_SubSet bal = new CLS_SubSet();

            CLS_SubsetInfo objInfo = bal.GetSubSetConfiguration("CMSC.0006");

            if (objInfo == null)
                objInfo = new CLS_SubsetInfo();

            objInfo.Code = "CMSC.0006";
            objInfo.SourceType = CLS_SubsetInfo.eSubSetSourceType.ReportViewer;
            // The receivables report is looked up or created, and saved again, on every call. The
            // subset then displays that report's id through the report viewer.
            objInfo.SourceId = getorCreateReportFacturasCliente();
            objInfo.Title = "Cuentas por cobrar";
            objInfo.DisplayEmailButton = false;
            objInfo.DisplayExcelButton = true;
            objInfo.DisplayPreviewButton = false;
            objInfo.AllowNew = false;
            objInfo.AllowEdit = false;
            objInfo.ReadOnly = true;
            objInfo.MultiSelect = true;
            // The id returned by Save is written back into the object, so callers can read the
            // stored id from the return value.
            objInfo.Id = bal.Save(objInfo);

            return objInfo;
        }

        /// <summary>
        /// Returns the id of the template filter with the description "Facturas de cliente" on the
        /// template of the book named by CLS_gMaestraSAT_DAL. If no such filter exists, it creates
        /// one that asks for a client code. It throws if that template has no positive id.
        /// </summary>
        public int getOrCreateDefaultFilter()
        {
            int filterId = 0;

            var gMaestraSATDAL = new CLS_gMaestraSAT_DAL();

            CLS_Template objTemplate = new CLS_Template(gMaestraSATDAL.BookName);

            // A template id of 0 or less means the book's template was not found, and that case
            // leads to the exception below.
            if (objTemplate != null && objTemplate.Id > 0)
            {
                CLS_TemplateFilters objTemplateFilters;

                string cadenaFiltro = "Facturas de cliente";
                // The same object is used as the search key and, if nothing matches, as the new
                // filter. This keeps the stored description equal to the one used for lookup.
                objTemplateFilters = new CLS_TemplateFilters { TemplateId = objTemplate.Id, FilterDescription = cadenaFiltro };

                List<CLS_TemplateFilters> lstFilters = CLS_TemplateFilters.FindBy(objTemplateFilters);

                if (lstFilters == null || lstFilters.Count <= 0)
                {
                    if (objTemplateFilters.FilterCollection == null)
                        objTemplateFilters.FilterCollection = new List<CLS_TemplateFilters_Detail>();

                    // The prompted variable "Dato1" is the same name used by the report questions
                    // built in the report methods below, which ties the filter's prompt to the
                    // report parameter.
                    objTemplateFilters.FilterCollection.Add(new CLS_TemplateFilters_Detail
                    {
                        Ask = true,
                        FieldBookType = "Char",
                        FieldDescription = "Cliente",
                        FieldName = "CodigoClienteProveedor",
                        Obligatorio = true,
                        Operator = "=",
                        SectionType = 'H',
                        VariableName = "Dato1"
                    });

                    // The doubled braces are escapes for literal braces. The result reads as
                    // {TEMPIMPO.<column>} = "Dato1", where <column> is the value of
                    // CLS_Constants.COL_COSTUMER_ID.
                    objTemplateFilters.FilterSelection = $"{{TEMPIMPO.{CLS_Constants.COL_COSTUMER_ID}}} = \"Dato1\"";

                    objTemplateFilters.ModifiedQuery = true;

                    filterId = objTemplateFilters.Save();
                }
                else
                {
                    // If more than one filter matches, only the first one in the list is used.
                    filterId = lstFilters[0].FilterId;
                }
            }
            else
            {
                throw new Exception(string.Format("No se pudo recuperar la plantilla {0}.", gMaestraSATDAL.BookName));
            }


            return filterId;
        }

        /// <summary>
        /// Builds the view "Cuentas por cobrar" from the fields of the book's header template, sets
        /// which fields are shown, their order, and their format, and saves it. The method returns
        /// whatever id View.Save gives back.
        /// </summary>
        public int getOrCreateDefaultView()
        {
            try
            {
                CLS_View objView = new CLS_View();

                CLS_Book objBookBAL = new CLS_Book();

                CLS_BookInfo objBookInfo = objBookBAL.GetBook(new CLS_gMaestraSAT_DAL().BookName);

                CLS_Template objTemplateHeader = new CLS_Template(objBookInfo.TemplateId);

                // The template is looked up by the view's description. If it exists, its id is
                // given to the view so that Save writes to the existing record.
                CLS_Template objTemplate = new CLS_Template("Cuentas por cobrar");
            
                objView.Description = "Cuentas por cobrar";
                objView.Fields = objTemplateHeader.Fields;
                objView.BookId = objBookInfo.Id;
                objView.ParentTemplate = objBookInfo.TemplateId;

                if (objTemplate != null && objTemplate.Id > 0)
                    objView.Id = objTemplate.Id;

                // Every field is looked up in section 'E'. Each lookup result is used below
                // without a null check, so any failure there is caught by the handler at the end
                // of the method.
                CLS_Template_Fields objFieldCantidad = objView.Fields.GetField("Cantidad", 'E');
                CLS_Template_Fields objFieldConcepto = objView.Fields.GetField("Concepto", 'E');
                CLS_Template_Fields objFieldFechaEmision = objView.Fields.GetField("FechaEmision", 'E');
                CLS_Template_Fields objFieldFolio = objView.Fields.GetField("Folio", 'E');
                CLS_Template_Fields objFieldImporte = objView.Fields.GetField("Importe", 'E');
                CLS_Template_Fields objFieldCliente = objView.Fields.GetField("CodigoClienteProveedor", 'E');
                CLS_Template_Fields objFieldSerie = objView.Fields.GetField("Serie", 'E');
                CLS_Template_Fields objFieldTipoComprobante = objView.Fields.GetField("TipoComprobante", 'E');
                CLS_Template_Fields objFieldIva = objView.Fields.GetField("IVA", 'E');
                CLS_Template_Fields objFieldSubtotal = objView.Fields.GetField("Subtotal", 'E');

                CLS_Template_Fields objFieldDiasTranscurridos = objView.Fields.GetField("DiasTranscurridos", 'E');
                CLS_Template_Fields objFieldDiasCredito = objView.Fields.GetField("DiasCredito", 'E');
                CLS_Template_Fields objFieldTotalCobrar = objView.Fields.GetField("TotalPorCobrar", 'E');
                CLS_Template_Fields objFieldCobranza = objView.Fields.GetField("Cobranza", 'E');

                // Hide is set explicitly on each field, whether true or false, so a saved view
                // ends up with the same visibility however the header template had it.
                objFieldCantidad.Hide = true;
                objFieldConcepto.Hide = true;
                objFieldFechaEmision.Hide = true;
                objFieldFolio.Hide = true;
                objFieldImporte.Hide = false;
                objFieldCliente.Hide = true;
                objFieldSerie.Hide = false;
                objFieldTipoComprobante.Hide = false;
                objFieldDiasTranscurridos.Hide = false;
                objFieldDiasCredito.Hide = false;
                objFieldTotalCobrar.Hide = false;
                objFieldCobranza.Hide = true;

                // Tab indexes go up in steps of 4, from Subtotal at 4 to Importe at 40. Fields not
                // listed here keep the index they got from the header template.
                objFieldSubtotal.TabIndex = 4;
                objFieldIva.TabIndex = 8;
                objFieldCobranza.TabIndex = 12;
                objFieldSerie.TabIndex = 16;
                objFieldTipoComprobante.TabIndex = 20;
                objFieldFechaEmision.TabIndex = 24;
                objFieldDiasCredito.TabIndex = 28;
                objFieldDiasTranscurridos.TabIndex = 32;
                objFieldTotalCobrar.TabIndex = 36;
                objFieldImporte.TabIndex = 40;

                // The day counts and the amount still due are shown with the two-decimal numeric
                // format.
                objFieldDiasCredito.DisplayFormat = MinetraData.v5.Common.efld_Format.Numeric_2;
                objFieldDiasTranscurridos.DisplayFormat = MinetraData.v5.Common.efld_Format.Numeric_2;
                objFieldTotalCobrar.DisplayFormat = MinetraData.v5.Common.efld_Format.Numeric_2;

                return objView.Save();
            }
            catch (Exception exc)
            {
                // Only the message of the original exception is kept. Its type and stack trace are
                // replaced by a plain Exception.
                throw new Exception(string.Format("Ocurrió un error al recuperar la vista {0}.", exc.Message));
            }
        }

        /// <summary>
        /// Adds two buttons, "Cuentas por cobrar" and "Excel", to the "Clientes internos" section
        /// of the "Catálogos" program for the given integrator. A button is added only if no button
        /// with the same integrator, program, section, and prompt already exists. The method
        /// returns true in every case, including when IntegradorId is 0 or less and nothing is
        /// done.
        /// </summary>
        public Boolean addButon2Integrador(int IntegradorId)
        {
            CLS_ButtonInfo btnInfo;
            string iconPath = string.Empty;
            CLS_Button bal;
            List<CLS_ButtonInfo> lstButtons;

            int id = 0;

            if (IntegradorId > 0)
            {
                bal = new CLS_Button();
                btnInfo = new CLS_ButtonInfo { IdConfiguracion = IntegradorId, ProgramName = "Catálogos", ProgramSectionName = "Clientes internos", Prompt = "Cuentas por cobrar" };

                // FindBy uses the initialized key fields (integrator, program, section, prompt) to
                // check whether the button already exists. A null list and an empty list are both
                // treated as "not found".
                lstButtons = bal.FindBy(btnInfo);

                if (lstButtons == null || lstButtons.Count <= 0)
                {
                    //Subconjunto
                    btnInfo.IdConfiguracion = IntegradorId;
                    btnInfo.ProgramName = "Catálogos";
                    btnInfo.ProgramSectionName = "Clientes internos";
                    btnInfo.Prompt = "Cuentas por cobrar";
                    btnInfo.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Subset;
                    btnInfo.Description = "Facturas del conjunto Cuentas por cobrar";
                    btnInfo.MinetraParameters = "WhereQuery=;";
                    // The subset is created or updated before this button is saved, and the
                    // subset's stored id is kept as text in OptionTypeId.
                    btnInfo.OptionTypeId = createDefaultSubset().Id.ToString();
                    btnInfo.Order = 1;
                    btnInfo.ProcessType = CLS_ButtonInfo.eType.ButtonAction;

                    iconPath = getIconTempPath("Reports_icon");

                    // The button is saved only when the icon file was actually written. If it was
                    // not, no record is created, and the next call will try again.
                    if (!string.IsNullOrEmpty(iconPath) && File.Exists(iconPath))
                    {
                        btnInfo.IconPath = iconPath;
                        id = bal.Save(btnInfo);
                        // The icon image is uploaded under the id just returned by Save, tagged
                        // with the current user's initials.
                        bal.UploadIconImageFile(id, iconPath, LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales);
                    }
                }


                // A new key object is built for the second button. It reuses the same CLS_Button
                // instance.
                btnInfo = new CLS_ButtonInfo { IdConfiguracion = IntegradorId, ProgramName = "Catálogos", ProgramSectionName = "Clientes internos", Prompt = "Excel" };

                lstButtons = bal.FindBy(btnInfo);

                if (lstButtons == null || lstButtons.Count <= 0)
                {
                    btnInfo.IdConfiguracion = IntegradorId;
                    btnInfo.ProgramName = "Catálogos";
                    btnInfo.ProgramSectionName = "Clientes internos";
                    btnInfo.Prompt = "Excel";
                    // The option type is a web page, the process type is an executable, and both
                    // target fields are empty strings. Those values are what get stored.
                    btnInfo.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.WebPage;
                    btnInfo.Description = "Generar plantilla de Excel";
                    btnInfo.ExeFullPath = string.Empty;
                    btnInfo.ExeParameters = string.Empty;
                    btnInfo.Enabled = true;
                    btnInfo.Order = 2;
                    btnInfo.ProcessType = CLS_ButtonInfo.eType.ExecutableFile;

                    iconPath = getIconTempPath("RFCWarning");

                    if (!string.IsNullOrEmpty(iconPath) && File.Exists(iconPath))
                    {
                        btnInfo.IconPath = iconPath;
                        id = bal.Save(btnInfo);
                        bal.UploadIconImageFile(id, iconPath, LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales);
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// Does the same as the first half of addButon2Integrador, but puts the "Cuentas por
        /// cobrar" button in the "Detail" section instead of "Clientes internos". Because the
        /// section is part of the lookup key, the two methods do not see each other's buttons.
        /// </summary>
        public Boolean addButon2IntegradorDetalle(int IntegradorId)
        {
            string iconPath = string.Empty;

            int id = 0;

            if (IntegradorId > 0)
            {
                CLS_Button bal = new CLS_Button();
                CLS_ButtonInfo btnInfo = new CLS_ButtonInfo { IdConfiguracion = IntegradorId, ProgramName = "Catálogos", ProgramSectionName = "Detail", Prompt = "Cuentas por cobrar" };

                List<CLS_ButtonInfo> lstButtons = bal.FindBy(btnInfo);

                if (lstButtons == null || lstButtons.Count <= 0)
                {
                    //Subconjunto
                    btnInfo.IdConfiguracion = IntegradorId;
                    btnInfo.ProgramName = "Catálogos";
                    btnInfo.ProgramSectionName = "Detail";
                    btnInfo.Prompt = "Cuentas por cobrar";
                    btnInfo.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Subset;
                    btnInfo.Description = "Facturas del conjunto Cuentas por cobrar";
                    btnInfo.MinetraParameters = "WhereQuery=;";
                    btnInfo.OptionTypeId = createDefaultSubset().Id.ToString();
                    btnInfo.Order = 1;
                    btnInfo.ProcessType = CLS_ButtonInfo.eType.ButtonAction;

                    iconPath = getIconTempPath("Reports_icon");

                    if (!string.IsNullOrEmpty(iconPath) && File.Exists(iconPath))
                    {
                        btnInfo.IconPath = iconPath;
                        id = bal.Save(btnInfo);
                        bal.UploadIconImageFile(id, iconPath, LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales);
                    }

                }
            }

            return true;
        }

        public Boolean addButontoSubset(int subsetId)
        {
            CLS_ButtonInfo btnInfo;
            string iconPath = string.Empty;
            CLS_Button bal;
            List<CLS_ButtonInfo> lstButtons;

            int id = 0;

            // The default print format is fetched or created before subsetId is checked, so this
            // call happens even when subsetId is 0 or less.
            int formatId = new CLS_gComprobanteSAT_BAL().GetOrCreateDefaultFormatPrint();

            if (subsetId > 0)
            {
                bal = new CLS_Button();
                btnInfo = new CLS_ButtonInfo { IdConfiguracion = subsetId, ProgramName = "Subconjuntos internos", ProgramSectionName = "Todos", Prompt = "Carga XML" };

                lstButtons = bal.FindBy(btnInfo);

                if (lstButtons == null || lstButtons.Count <= 0)
                {
                    btnInfo.IdConfiguracion = subsetId;
                    btnInfo.ProgramName = "Subconjuntos internos";
                    btnInfo.ProgramSectionName = "Todos";
                    btnInfo.Prompt = "Carga XML";
                    btnInfo.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Runable;
                    btnInfo.Description = "Carga de complementos desde xml";
                    btnInfo.ExeFullPath = string.Empty;
                    btnInfo.ExeParameters = string.Empty;
                    // This "1" is replaced a few lines below by the print format id, so the format
                    // id is the value that gets saved.
                    btnInfo.OptionTypeId = "1";
                    btnInfo.Order = 1;
                    btnInfo.ProcessType = CLS_ButtonInfo.eType.ButtonAction;

                    btnInfo.OptionTypeId = formatId.ToString();
                    // Semicolon-separated key=value parameters are passed to the runnable element.
                    btnInfo.MinetraParameters = "IsBatch=1;EnabledField=1;TypePayment=2;";

                    iconPath = getIconTempPath("Reports_icon");

                    if (!string.IsNullOrEmpty(iconPath) && File.Exists(iconPath))
                    {
                        btnInfo.IconPath = iconPath;
                        id = bal.Save(btnInfo);
                        bal.UploadIconImageFile(id, iconPath, LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales);
                    }
                }


                // The initializer sets the integrator, program, and section again, so the fields
                // that follow only need to fill in the rest of the "RFC" button.
                btnInfo = new CLS_ButtonInfo { IdConfiguracion = subsetId, ProgramName = "Subconjuntos internos", ProgramSectionName = "Todos", Prompt = "RFC" };

                lstButtons = bal.FindBy(btnInfo);

                if (lstButtons == null || lstButtons.Count <= 0)
                {
                    btnInfo.ProcessType = CLS_ButtonInfo.eType.ExecutableFile;
                    btnInfo.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.WebPage;
                    btnInfo.Description = "Validación de RFC en SAT";
                    btnInfo.ExeFullPath = @"https://www.sat.gob.mx/aplicacion/29204/consulta-a-los-contribuyentes-con-operaciones-presuntamente-inexistentes";
                    // ExeParameters holds a second address with a leading and trailing comma. It
                    // is stored exactly as written.
                    btnInfo.ExeParameters = @",https://www.sat.gob.mx/personas/obten-el-documento-de-consultas-presuntamente-efos,";
                    btnInfo.Order = 2;

                    iconPath = getIconTempPath("XML_Data");

                    if (!string.IsNullOrEmpty(iconPath) && File.Exists(iconPath))
                    {
                        btnInfo.IconPath = iconPath;
                        id = bal.Save(btnInfo);
                        bal.UploadIconImageFile(id, iconPath, LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales);
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// Writes the embedded image that matches fileName to a PNG in the "XML_Temp" folder under
        /// the current directory, and returns that path. The name is fileName plus a timestamp in
        /// the pattern yyyyMMdd_HHmms. If fileName matches none of the three known names, nothing
        /// is written, but the path is still returned. The caller's File.Exists check then skips
        /// the save.
        /// </summary>
        private string getIconTempPath(string fileName)
        {
            string fullPath;
            string localPath;
            string iconPath;

            try
            {
                localPath = Path.Combine(Environment.CurrentDirectory, "XML_Temp");

                string temp = string.Format("{0}_{1}.png", fileName, DateTime.Now.ToString("yyyyMMdd_HHmms"));

                fullPath = Path.Combine(localPath, temp);

                // The folder is created on the first use, and an existing folder is left as it is.
                if (!Directory.Exists(localPath))
                    Directory.CreateDirectory(localPath);

                if (fileName == "Reports_icon")
                    Resources.Reports_icon.Save(fullPath);
                else if (fileName == "XML_Data")
                    Resources.XML_Data_2.Save(fullPath);
                else if (fileName == "RFCWarning")
                    Resources.RFCWarning.Save(fullPath);

                iconPath = fullPath;
            }
            catch (Exception exc)
            {
                // Any error while building the path or writing the image is thrown again to the
                // caller.
                throw exc;
            }

            return iconPath;
        }

        /// <summary>
        /// Creates or updates the receivables subset and links it to the integrator by saving a
        /// CLS_SubConjuntosIntegradorInfo that carries the subset's id and title. Nothing here
        /// checks whether the link already exists first.
        /// </summary>
        public void addSubset2Integrador(int IntegradorId)
        {
            CLS_SubsetInfo subsetInfo = createDefaultSubset();
            CLS_SubConjuntosIntegradorBAL bal = new CLS_SubConjuntosIntegradorBAL();

            CLS_SubConjuntosIntegradorInfo objInfo = new CLS_SubConjuntosIntegradorInfo
            {
                IntegradorId = IntegradorId,
                SubconjuntoId = subsetInfo.Id,
                SubconjuntoName = subsetInfo.Title
            };

            bal.Save(objInfo);
        }

        /// <summary>
        /// Looks up the report "CMSC.0007", or starts a new one. It sets the SQL text for products
        /// per client, with one required "Dato1" client question, and returns the report id.
        /// </summary>
        public int getorCreateReportProductosCliente()
        {
            CLS_ReportInfo objInfo;
            CLS_ReportQuestionInfo objInfoQuestion;
            int id = 0;

            CLS_ReportBAL bal = new CLS_ReportBAL();

            string reportName = "CMSC.0007";

            objInfo = bal.GetReport(reportName);

            // A report found with an id of 0 or less is treated as missing and replaced by a blank
            // object.
            if (objInfo == null || objInfo.Id <= 0 )
                objInfo = new CLS_ReportInfo();

            objInfo.Name = reportName;
            objInfo.Description = "Productos por cliente";
            objInfo.ReportType = CLS_ReportInfo.eReportType.SQL_Query;
            objInfo.SQLStatement = Resources.GetProductsClient;

            List<CLS_ReportQuestionInfo> reportQuestions = new List<CLS_ReportQuestionInfo>();
            objInfoQuestion = new CLS_ReportQuestionInfo();
            objInfoQuestion.FilterName = "Dato1";
            objInfoQuestion.FilterPrompt = "Cliente";
            objInfoQuestion.FieldType = "Char";
            objInfoQuestion.CompareOperator = "=";
            objInfoQuestion.Obligatorio = true;
            reportQuestions.Add(objInfoQuestion);

            // The report is saved only when ActualizarPorChk is true. If it is false, the stored
            // report, or the blank object, is left unsaved.
            if (objInfo.ActualizarPorChk)
                id = bal.Save(objInfo, reportQuestions);

            // An existing report's own id takes precedence over the id from Save. If the report is
            // new and Save did not run, the method returns 0.
            if (objInfo.Id > 0)
                id = objInfo.Id;

            return id;
        }

        /// <summary>
        /// Reads the subset for code "CMSC.0007" or starts a blank one. It points the subset at the
        /// products-per-client report through the report viewer and saves it read-only: no new
        /// records, no edits, no deletes. The stored id is written back into the returned object.
        /// </summary>
        public CLS_SubsetInfo getOrCreateProductClientSubset()
        {
            CLS_SubSet bal = new CLS_SubSet();

            CLS_SubsetInfo objInfo = bal.GetSubSetConfiguration("CMSC.0007");

            if (objInfo == null)
                objInfo = new CLS_SubsetInfo();

            objInfo.AllowDelete = false;
            objInfo.AllowEdit = false;
            objInfo.AllowNew = false;
            objInfo.Code = "CMSC.0007";
            objInfo.Title = "Productos por cliente";
            objInfo.SourceType = CLS_SubsetInfo.eSubSetSourceType.ReportViewer;
            objInfo.SourceId = getorCreateReportProductosCliente();
            objInfo.DisplayEmailButton = false;
            objInfo.DisplayExcelButton = true;
            objInfo.DisplayPreviewButton = false;
            objInfo.Id = bal.Save(objInfo);

            return objInfo;
        }

        /// <summary>
        /// Adds a "Productos por cliente" button to "Catálogos" / "Clientes internos" for the
        /// integrator. It follows the same steps as the receivables button but uses the products
        /// subset. It returns true in every case.
        /// </summary>
        public Boolean addProductsClientButon2Integrador(int IntegradorId)
        {
            string iconPath = string.Empty;

            int id = 0;

            if (IntegradorId > 0)
            {
                CLS_Button bal = new CLS_Button();
                CLS_ButtonInfo btnInfo = new CLS_ButtonInfo { IdConfiguracion = IntegradorId, ProgramName = "Catálogos", ProgramSectionName = "Clientes internos", Prompt = "Productos por cliente" };

                List<CLS_ButtonInfo> lstButtons = bal.FindBy(btnInfo);

                if (lstButtons == null || lstButtons.Count <= 0)
                {
                    //Subconjunto
                    btnInfo.IdConfiguracion = IntegradorId;
                    btnInfo.ProgramName = "Catálogos";
                    btnInfo.ProgramSectionName = "Clientes internos";
                    btnInfo.Prompt = "Productos por cliente";
                    btnInfo.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Subset;
                    btnInfo.Description = "Productos por cliente seleccionado";
                    btnInfo.MinetraParameters = "WhereQuery=;";
                    // The products subset, and with it the products report, is created or updated
                    // before the button is saved.
                    btnInfo.OptionTypeId = getOrCreateProductClientSubset().Id.ToString();
                    btnInfo.Order = 1;
                    btnInfo.ProcessType = CLS_ButtonInfo.eType.ButtonAction;

                    iconPath = getIconTempPath("Reports_icon");

                    if (!string.IsNullOrEmpty(iconPath) && File.Exists(iconPath))
                    {
                        btnInfo.IconPath = iconPath;
                        id = bal.Save(btnInfo);
                        bal.UploadIconImageFile(id, iconPath, LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales);
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// Does the same as addProductsClientButon2Integrador but in the "Detail" section. Because
        /// the section is part of the key, each section gets its own button.
        /// </summary>
        public Boolean addProductsClientButon2IntegradorDetalle(int IntegradorId)
        {
            string iconPath = string.Empty;

            int id = 0;

            if (IntegradorId > 0)
            {
                CLS_Button bal = new CLS_Button();
                CLS_ButtonInfo btnInfo = new CLS_ButtonInfo { IdConfiguracion = IntegradorId, ProgramName = "Catálogos", ProgramSectionName = "Detail", Prompt = "Productos por cliente" };

                List<CLS_ButtonInfo> lstButtons = bal.FindBy(btnInfo);

                if (lstButtons == null || lstButtons.Count <= 0)
                {
                    //Subconjunto
                    btnInfo.IdConfiguracion = IntegradorId;
                    btnInfo.ProgramName = "Catálogos";
                    btnInfo.ProgramSectionName = "Detail";
                    btnInfo.Prompt = "Productos por cliente";
                    btnInfo.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Subset;
                    btnInfo.Description = "Productos por cliente seleccionado";
                    btnInfo.MinetraParameters = "WhereQuery=;";
                    btnInfo.OptionTypeId = getOrCreateProductClientSubset().Id.ToString();
                    btnInfo.Order = 1;
                    btnInfo.ProcessType = CLS_ButtonInfo.eType.ButtonAction;

                    iconPath = getIconTempPath("Reports_icon");

                    if (!string.IsNullOrEmpty(iconPath) && File.Exists(iconPath))
                    {
                        btnInfo.IconPath = iconPath;
                        id = bal.Save(btnInfo);
                        bal.UploadIconImageFile(id, iconPath, LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales);
                    }

                }
            }

            return true;
        }

        /// <summary>
        /// Looks up the report "CMSC.0006", or starts a new one. It fills in its receivables SQL
        /// and one required "Dato1" client question, always saves it, and returns its id.
        /// </summary>
        public int getorCreateReportFacturasCliente()
        {
            CLS_ReportInfo objInfo;
            CLS_ReportQuestionInfo objInfoQuestion;
            int id = 0;

            CLS_ReportBAL bal = new CLS_ReportBAL();

            string reportName = "CMSC.0006";

            objInfo = bal.GetReport(reportName);

            if (objInfo == null || objInfo.Id <= 0)
                objInfo = new CLS_ReportInfo();

            objInfo.Name = reportName;
            objInfo.Description = "Cuentas por cobrar";
            objInfo.ReportType = CLS_ReportInfo.eReportType.SQL_Query;

            // The resource SQL contains the placeholder @@TABLE_COMP. Every occurrence is replaced
            // with the header table name for "TEMPIMPO", so the stored query refers to the real
            // table.
            string nombrecomp = new CLS_MAESTRA().GetHeaderTableName("TEMPIMPO");

            objInfo.SQLStatement = Resources.GetFacturasCliente.Replace("@@TABLE_COMP", nombrecomp);

            List<CLS_ReportQuestionInfo> reportQuestions;

            reportQuestions = new List<CLS_ReportQuestionInfo>();
            objInfoQuestion = new CLS_ReportQuestionInfo();
            objInfoQuestion.FilterName = "Dato1";
            objInfoQuestion.FilterPrompt = "Cliente";
            objInfoQuestion.FieldType = "Char";
            objInfoQuestion.CompareOperator = "=";
            objInfoQuestion.Obligatorio = true;
            reportQuestions.Add(objInfoQuestion);

            // Unlike the products report, this one is saved on every call, so the stored SQL and
            // question are rewritten each time.
            id = bal.Save(objInfo, reportQuestions);

            // An existing report keeps the id it was read with. A new report returns the id that
            // Save gave back.
            if (objInfo.Id > 0)
            {
                return objInfo.Id;
            }
            else
            {
                return id;
            }
        }
    }
}
