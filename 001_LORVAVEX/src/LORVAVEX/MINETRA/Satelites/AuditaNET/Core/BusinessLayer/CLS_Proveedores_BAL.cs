/*
 * Sets up the supplier reporting configuration in the framework's stores. It covers two SQL-backed
 * reports, the subsets that show them, a date filter and a column view on the book named by
 * CLS_gMaestraSAT_DAL, and toolbar buttons that open those subsets or start executables. Several
 * methods look a record up by a natural key (name, code, or prompt plus configuration id) and
 * create it only when no match comes back. The button methods chain downward: a subset button
 * calls its subset method, which first calls the matching report method, so that the subset's
 * SourceId points to a saved report. Each button icon is written to disk by GetImageButton before
 * the button is saved.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
using static LORVAVEX.PROCNASA.GLOBAL;
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using CoreFoundation = LORVAVEX.MINETRA.CoreFoundation;


namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// Holds no fields, so every method builds its own framework objects and calls may run in any
    /// order.
    /// </summary>
    public class CLS_Proveedores_BAL
    {
        public CLS_Proveedores_BAL()
        {
           
        }
        /// <summary>
        /// Loads the "SGCO_Reportes" subset, or starts an empty one when the lookup returns null.
        /// It then overwrites every setting listed below and saves, so an existing subset is reset
        /// to these values on each call. The returned object carries the Id from Save, and the
        /// button methods use that Id as OptionTypeId.
        /// </summary>
        public CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo createDefaultSubset()
        {
            CLS_SubSet aux = new CLS_SubSet();

            CLS_SubsetInfo defaultSubInfo = aux.GetSubSetConfiguration("SGCO_Reportes");
            if (defaultSubInfo == null)
                defaultSubInfo = new CLS_SubsetInfo();

            defaultSubInfo.Code = "SGCO_Reportes";
            defaultSubInfo.SourceType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Report;
            // Each call also re-saves the invoice report, because
            // getorCreateReportFacturasSupplier writes on every call.
            defaultSubInfo.SourceId = getorCreateReportFacturasSupplier();
            defaultSubInfo.Title = "Reporte de Facturas";
            defaultSubInfo.DisplayEmailButton = false;
            defaultSubInfo.DisplayExcelButton = true;
            defaultSubInfo.DisplayPreviewButton = false;
            defaultSubInfo.AllowNew = false;
            defaultSubInfo.AllowEdit = false;
            defaultSubInfo.ReadOnly = true;
            defaultSubInfo.MultiSelect = true;
            defaultSubInfo.Id = aux.Save(defaultSubInfo);
            return defaultSubInfo;
        }
        /// <summary>
        /// Gets the "Por Fecha Recepción" filter of the book's template, or creates it, and returns
        /// its FilterId. A new filter asks for one mandatory date on RC15a compared with "&gt;" and
        /// adds a fixed selection on top.
        /// </summary>
        public int getOrCreateDefaultFilter()
        {
            int IntParaRetorno = 0;
            CLS_Template RegistroTemplate = new CLS_Template(new CLS_gMaestraSAT_DAL().BookName);
            // A template Id of 0 or less means the book's template was not found, and the method
            // throws instead of creating a filter without a template.
            if (RegistroTemplate != null && RegistroTemplate.Id > 0)
            {
                CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters aux = new CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters();
                aux.TemplateId = RegistroTemplate.Id;
                string subsetDescription = "Por Fecha Recepción";
                aux.FilterDescription = subsetDescription;

                // The search key is the TemplateId plus the description. When several filters
                // match, only the first one's FilterId is used.
                List<CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters> lstResult = CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters.FindBy(aux);
                if (lstResult == null || lstResult.Count <= 0)
                {
                    if (aux.FilterCollection == null)
                        aux.FilterCollection = new List<CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail>();
                    aux.FilterCollection.Add(new CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail()
                    {
                        Ask = true,
                        FieldBookType = "Date",
                        FieldDescription = "Fecha Recepción",
                        FieldName = "RC15a",
                        Obligatorio = true,
                        Operator = ">",
                        SectionType = 'I',
                        VariableName = "RC15a"
                    });
                    // With {0}=C38i, {1}=RCN37 and {2}="=", the format gives "(C38i = 1 AND (RCN37
                    // = 1))".
                    aux.FilterSelection = string.Format("({0} {2} 1 AND ({1} {2} 1))", "C38i", "RCN37", "=");
                    aux.ModifiedQuery = true;
                    // The return value of Save is taken as the id of the new filter.
                    IntParaRetorno = aux.Save();
                }
                else
                    IntParaRetorno = lstResult[0].FilterId;
            }
            else
                throw new Exception(string.Format("No se pudo obtener o crear el [{0}]", "template"));
            return IntParaRetorno;
        }
        /// <summary>
        /// Builds a view described as "Reporte de Facturas" from the field list of the book's
        /// template and saves it. When a template with that description already exists, its Id is
        /// reused, so Save writes over it instead of adding a second one. The method returns
        /// whatever Save returns.
        /// </summary>
        public int getOrCreateDefaultView()
        {
            CoreFoundation.eBook.EntityObjects.CLS_BookInfo aux;
            CLS_Template Registro;
            CLS_Template_Fields Rfm15a;
            CLS_Template_Fields Rfm11;
            CLS_Template_Fields Rfm13a;
            CLS_Template_Fields Rfm37a;
            CLS_Template_Fields Rfm37b;
            CLS_Template_Fields Rfm37c;
            CLS_Template_Fields Rfm29b;
            CLS_Template_Fields Rfm29d;
            CLS_Template_Fields Rfm29e;
            CLS_Template_Fields Rfm29a;
            CLS_Template_Fields SbpId;
            CLS_Template_Fields Pr15;
            CLS_Template_Fields Rfm25;
            CLS_Template_Fields RfmN37;
            try
            {
                Registro = new CLS_View();
                // The book is looked up by the same book name that the filter methods use. Its
                // TemplateId becomes both the field source and the ParentTemplate.
                aux = new CLS_Book().GetBook(new CLS_gMaestraSAT_DAL().BookName);
                CLS_Template clsTem = new CLS_Template(aux.TemplateId);

                CLS_Template vista = new CLS_Template("Reporte de Facturas");
                Registro.Description = "Reporte de Facturas";
                Registro.Fields = clsTem.Fields;
                Registro.BookId = aux.Id;
                Registro.ParentTemplate = aux.TemplateId;
                // An Id of 0 or less from the lookup by description means no view exists yet, so
                // Registro keeps its default Id and is saved as new.
                if (vista != null && vista.Id > 0)
                    Registro.Id = vista.Id;

                // Every field is fetched with section 'E'. If any of them is not found, the Hide
                // or TabIndex assignment below throws, and the catch block rewraps the error.
                Rfm29d = Registro.Fields.GetField("RC29d", 'E');
                Rfm15a = Registro.Fields.GetField("RC15a", 'E');
                Rfm37a = Registro.Fields.GetField("RC37a", 'E');
                Rfm25 = Registro.Fields.GetField("RC25", 'E');
                SbpId = Registro.Fields.GetField("SbpId", 'E');
                RfmN37 = Registro.Fields.GetField("RCN37", 'E');
                Pr15 = Registro.Fields.GetField("PR15", 'E');
                Rfm11 = Registro.Fields.GetField("RC11", 'E');
                Rfm13a = Registro.Fields.GetField("RC13a", 'E');
                Rfm37c = Registro.Fields.GetField("RC37c", 'E');
                Rfm37b = Registro.Fields.GetField("RC37b", 'E');
                Rfm29e = Registro.Fields.GetField("RC29e", 'E');
                Rfm29a = Registro.Fields.GetField("RC29a", 'E');
                Rfm29b = Registro.Fields.GetField("RC29b", 'E');

                // PR15 and RC11 keep their inherited Hide value. The fields set to false here are
                // forced visible even if the template hides them.
                Rfm29d.Hide = true;
                Rfm15a.Hide = true;
                Rfm37a.Hide = true;
                Rfm25.Hide = true;
                SbpId.Hide = false;
                RfmN37.Hide = true;
                Rfm37c.Hide = false;
                Rfm37b.Hide = false;
                Rfm29e.Hide = false;
                Rfm29a.Hide = false;
                Rfm29b.Hide = false;
                Rfm13a.Hide = true;

                // TabIndex goes up in steps of four, which sets the column order: PR15, RC11,
                // RC13a, RC37c, RC37b, RC29d, RC29e, RC29a, RC29b, SbpId. RC13a and RC29d get a
                // slot even though they were hidden above.
                Pr15.TabIndex = 4;
                Rfm11.TabIndex = 8;
                Rfm13a.TabIndex = 12;
                Rfm37c.TabIndex = 16;
                Rfm37b.TabIndex = 20;
                Rfm29d.TabIndex = 24;
                Rfm29e.TabIndex = 28;
                // "c" is the .NET standard numeric format string for currency.
                Rfm29e.DisplayFormat = "c";
                Rfm29a.DisplayFormat = "c";
                Rfm29b.DisplayFormat = "c";
                Rfm29a.TabIndex = 32;
                Rfm29b.TabIndex = 36;
                SbpId.TabIndex = 40;
                return Registro.Save();
                

            }
            catch (Exception ex)
            {
                // Callers get only the original exception's message inside this text.
                throw new Exception(string.Format("Ocurrió un error al crear la definición de vista '{0}'", ex.Message));
    }
        }
        /// <summary>
        /// Adds two buttons to the toolbar of the given subset: "Imprimir Factura" runs a print
        /// format, and "Exportar Excel" starts an external program. Each button is created only
        /// when no button with the same configuration id, program, section and prompt exists. The
        /// method returns true in every path.
        /// </summary>
        public bool addButontoSubset(int subsetId)
        {
            CLS_ButtonInfo ItemRegistro;
            String strLogo = String.Empty;
            CLS_Button aux;
            List<CLS_ButtonInfo> lstResult;
            int IntRetorno = 0;
            // The default print format is fetched or created before subsetId is checked, so this
            // happens even when subsetId is 0 or negative.
            int IdFormato = new CLS_gComprobanteSAT_BAL().GetOrCreateDefaultFormatPrint();
            if (subsetId > 0)
            {
                aux = new CLS_Button();

                // These four properties form the lookup key, and the same object becomes the new
                // record when nothing is found.
                ItemRegistro = new CLS_ButtonInfo() { IdConfiguracion = subsetId, ProgramName = "System", ProgramSectionName = "ListBase", Prompt = "Imprimir Factura" };
                lstResult = aux.FindBy(ItemRegistro);
                if (lstResult == null || lstResult.Count <= 0)
                {
                    ItemRegistro.IdConfiguracion = subsetId;
                    ItemRegistro.ProgramName = "System";
                    ItemRegistro.ProgramSectionName = "ListBase";
                    ItemRegistro.Prompt = "Imprimir Factura";
                    ItemRegistro.MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.FormatPrint;
                    ItemRegistro.Description = "Imprimir Factura";
                    ItemRegistro.ExeFullPath = String.Empty;
                    ItemRegistro.ExeParameters = String.Empty;
                    // The button points to the print format by storing its id as a string.
                    ItemRegistro.OptionTypeId = IdFormato.ToString();
                    ItemRegistro.Order = Convert.ToInt16(1);
                    ItemRegistro.ProcessType = CLS_ButtonInfo.eType.MinetraElement;
                    // The options are pipe-separated KEY=Value pairs.
                    ItemRegistro.MinetraParameters = "CTRL_BOTH=True|CTRL_CRYSTAL=True|CTRL_EXCEL=True|CTRL_PDF=True|CTRL_PRINT=True|CTRL_WORD=True";

                    strLogo = GetImageButton("Reports_icon");
                    // The button is saved only when the icon file was produced. When it was not,
                    // no button is created and nothing reports the omission.
                    if (!String.IsNullOrEmpty(strLogo) && File.Exists(strLogo))
                    {
                        ItemRegistro.IconPath = strLogo;
                        IntRetorno = aux.Save(ItemRegistro);
                        // The icon goes to the record whose id Save returned, tagged with the
                        // initials of the global current user.
                        aux.UploadIconImageFile(IntRetorno, strLogo, gUsuario.Iniciales);
                    }
                }

                // ItemRegistro and lstResult are reused for the second button, so the first
                // button's result does not affect this lookup.
                ItemRegistro = new CLS_ButtonInfo() { IdConfiguracion = subsetId, ProgramName = "System", ProgramSectionName = "ListBase", Prompt = "Exportar Excel" };
                lstResult = aux.FindBy(ItemRegistro);
                if (lstResult == null || lstResult.Count <= 0)
                {
                    ItemRegistro.ProcessType = CLS_ButtonInfo.eType.ExecutableApplication;
                    ItemRegistro.MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.NoMinetraElement;
                    ItemRegistro.Description = "Exportar Data a Excel";
                    // The executable is given as a bare file name, and the parameters contain
                    // $[...] placeholders, which are stored as written.
                    ItemRegistro.ExeFullPath = "SpreadsheetGear350.exe";
                    ItemRegistro.ExeParameters = "$[AUDITANET_VISUALIZADOR_DATA]Visualizador.xlsx $[DIRECTORIO_ESPECIAL]temporales";
                    ItemRegistro.Order = Convert.ToInt16(2);
                    strLogo = GetImageButton("XML_Data_2");
                    if (!String.IsNullOrEmpty(strLogo) && File.Exists(strLogo))
                    {
                        ItemRegistro.IconPath = strLogo;
                        IntRetorno = aux.Save(ItemRegistro);
                        aux.UploadIconImageFile(IntRetorno, strLogo, gUsuario.Iniciales);
                    }
                }
            }
            return true;
        }
        /// <summary>
        /// Adds two buttons to the given configuration, each only if missing. "Reportes
        /// Proveedores" opens the SGCO_Reportes subset, and "Procesar Archivos Periódicos de
        /// Proveedores" starts AuditaNETCore.exe with semicolon-separated arguments. It returns
        /// true in every path.
        /// </summary>
        public bool addButon2Integrador(int IntegradorId)
        {
            CLS_ButtonInfo ItemRegistro;
            String strImagen = String.Empty;
            CLS_Button aux;
            List<CLS_ButtonInfo> lstResult;
            int IntRetorno = 0;
            if (IntegradorId > 0)
            {
                aux = new CLS_Button();
                ItemRegistro = new CLS_ButtonInfo() { IdConfiguracion = IntegradorId, ProgramName = "SGCO", ProgramSectionName = "Proveedores", Prompt = "Reportes Proveedores" };
                lstResult = aux.FindBy(ItemRegistro);
                if (lstResult == null || lstResult.Count <= 0)
                {
                    ItemRegistro.IdConfiguracion = IntegradorId;
                    ItemRegistro.ProgramName = "SGCO";
                    ItemRegistro.ProgramSectionName = "Proveedores";
                    ItemRegistro.Prompt = "Reportes Proveedores";
                    ItemRegistro.MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.SubSet;
                    ItemRegistro.Description = "Reportes Proveedores";
                    ItemRegistro.MinetraParameters = "CTRL_BACKGROUND_IMAGE=Back_Recibos.jpg|SUBSET_TITLE=Reportes Proveedores|PER_ANAL=Si|GUL_STU=Si|CAF_REF=Si|GREY_SCALE=No|EMP_INF=Si";
                    // createDefaultSubset runs only when the button is missing. It saves the
                    // subset and its report before the icon check, so they exist even if the
                    // button is then skipped.
                    ItemRegistro.OptionTypeId = createDefaultSubset().Id.ToString();
                    ItemRegistro.Order = Convert.ToInt16(1);
                    ItemRegistro.ProcessType = CLS_ButtonInfo.eType.MinetraElement;
                    strImagen = GetImageButton("Reports_icon");
                    if (!String.IsNullOrEmpty(strImagen) && File.Exists(strImagen))
                    {
                        ItemRegistro.IconPath = strImagen;
                        IntRetorno = aux.Save(ItemRegistro);
                        aux.UploadIconImageFile(IntRetorno, strImagen, gUsuario.Iniciales);
                    }
                }

                // The second button uses the same program and section but a different prompt, so
                // it is looked up and created on its own.
                ItemRegistro = new CLS_ButtonInfo() { IdConfiguracion = IntegradorId, ProgramName = "SGCO", ProgramSectionName = "Proveedores", Prompt = "Procesar Archivos Periódicos de Proveedores" };
                lstResult = aux.FindBy(ItemRegistro);
                if (lstResult == null || lstResult.Count <= 0)
                {
                    ItemRegistro.IdConfiguracion = IntegradorId;
                    ItemRegistro.ProgramName = "SGCO";
                    ItemRegistro.ProgramSectionName = "Proveedores";
                    ItemRegistro.Prompt = "Procesar Archivos Periódicos de Proveedores";
                    ItemRegistro.MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.NoMinetraElement;
                    ItemRegistro.Description = "Procesar Archivos Periódicos de Proveedores";
                    ItemRegistro.ExeFullPath = "AuditaNETCore.exe";
                    ItemRegistro.ExeParameters = "RDSUpload;ReportesProveedores;P";
                    // Order 2 puts this button after the report button, which has Order 1.
                    ItemRegistro.Order = 2;
                    ItemRegistro.Enabled = true;
                    ItemRegistro.ProcessType = CLS_ButtonInfo.eType.ExecutableApplication;

                    // The processing button uses the RFCWarning image, one of the three names
                    // GetImageButton can write.
                    strImagen = GetImageButton("RFCWarning");
                    if (!String.IsNullOrEmpty(strImagen) && File.Exists(strImagen))
                    {
                        ItemRegistro.IconPath = strImagen;
                        IntRetorno = aux.Save(ItemRegistro);
                        aux.UploadIconImageFile(IntRetorno, strImagen, gUsuario.Iniciales);
                    }
                }
            }
            return true;
        }
        /// <summary>
        /// Does the same as the first half of addButon2Integrador. It adds only the "Reportes
        /// Proveedores" subset button, with the same key, so running both methods on one id still
        /// leaves a single such button.
        /// </summary>
        public bool addButon2IntegradorDetalle(int IntegradorId)
        {
            String strImagen = String.Empty;
            int IntRetorno = 0;
            if (IntegradorId > 0)
            {
                CLS_Button aux = new CLS_Button();
                CLS_ButtonInfo ItemRegistro = new CLS_ButtonInfo() { IdConfiguracion = IntegradorId, ProgramName = "SGCO", ProgramSectionName = "Proveedores", Prompt = "Reportes Proveedores" };
                List<CLS_ButtonInfo> lstResult = aux.FindBy(ItemRegistro);
                if (lstResult == null || lstResult.Count <= 0)
                {
                    ItemRegistro.IdConfiguracion = IntegradorId;
                    ItemRegistro.ProgramName = "SGCO";
                    ItemRegistro.ProgramSectionName = "Proveedores";
                    ItemRegistro.Prompt = "Reportes Proveedores";
                    ItemRegistro.MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.SubSet;
                    ItemRegistro.Description = "Reportes Proveedores";
                    ItemRegistro.MinetraParameters = "CTRL_BACKGROUND_IMAGE=Back_Recibos.jpg|SUBSET_TITLE=Reportes Proveedores|PER_ANAL=Si|GUL_STU=Si|CAF_REF=Si|GREY_SCALE=No|EMP_INF=Si";
                    // As in addButon2Integrador, the subset and its report are saved before the
                    // icon check.
                    ItemRegistro.OptionTypeId = createDefaultSubset().Id.ToString();
                    ItemRegistro.Order = Convert.ToInt16(1);
                    ItemRegistro.ProcessType = CLS_ButtonInfo.eType.MinetraElement;
                    strImagen = GetImageButton("Reports_icon");
                    if (!String.IsNullOrEmpty(strImagen) && File.Exists(strImagen))
                    {
                        ItemRegistro.IconPath = strImagen;
                        IntRetorno = aux.Save(ItemRegistro);
                        aux.UploadIconImageFile(IntRetorno, strImagen, gUsuario.Iniciales);
                    }
                }
            }
            return true;
        }
        
        /// <summary>
        /// Writes one of three embedded images to a timestamped file and returns that path. For any
        /// other name, nothing is written but the path is still returned, and the callers'
        /// File.Exists check then skips the button save.
        /// </summary>
        private string GetImageButton(string pImagen)
        {
            string strNombreArchivo = "";
            string strPathArchivo;
            string strNombreFinalArchivo;
            try
            {
                // The folder is relative to the current working directory, not the assembly
                // location, so it moves when the process starts elsewhere.
                strPathArchivo = Path.Combine(Environment.CurrentDirectory, "TemporalImagesMinetraFWK33");
                // The name is "ButtonImages_" + pImagen + "." + a 14-digit timestamp, so the part
                // after the dot is the time rather than an image type. With "hh" (12-hour clock),
                // two calls with the same name twelve hours apart in one day, or within one
                // second, produce the same path.
                strNombreFinalArchivo = String.Format("ButtonImages_{0}.{1}", pImagen, DateTime.Now.ToString("yyyyMMddhhmmss"));
                strNombreArchivo = Path.Combine(strPathArchivo, strNombreFinalArchivo);
                // The folder is created on the first call. Later calls write into it, and the
                // files are not removed here.
                if (!Directory.Exists(strPathArchivo))
                    Directory.CreateDirectory(strPathArchivo);

                if (pImagen == "Reports_icon")
                    Resources.Reports_icon.Save(strNombreArchivo);

                if (pImagen == "XML_Data_2")
                    Resources.XML_Data_2.Save(strNombreArchivo);

                if (pImagen == "RFCWarning")
                    Resources.RFCWarning.Save(strNombreArchivo);
            }
            catch (Exception)
            {
                // The catch block rethrows unchanged, so any IO or image save error reaches the
                // calling button method.
                throw;
            }

            return strNombreArchivo;
        }
        /// <summary>
        /// Finds the "REPORTE PRODUCTOS DE PROVEEDOR" report by name, or starts a new entity. It
        /// applies the name, description, type, SQL from the GetProductsSupplier resource and one
        /// mandatory date question on RC15a. It returns the report id.
        /// </summary>
        public int getorCreateReportProductosSupplier()
        {
            CLS_ReportInfo objReporteEntidad;
            CLS_ReportQuestionInfo objReportePregunta;
            int IntRetorno = 0;

            CLS_ReportBAL objReporte = new CLS_ReportBAL();
            String strName = "REPORTE PRODUCTOS DE PROVEEDOR";
            objReporteEntidad = objReporte.GetReport(strName);

            // A returned entity with Id of 0 or less counts as not found and is replaced by a
            // fresh one.
            if (objReporteEntidad == null || objReporteEntidad.Id <= 0)
                objReporteEntidad = new CLS_ReportInfo();

            objReporteEntidad.Name = strName;
            objReporteEntidad.Description = "CODIGO QUE REALIZA UN BUSQUEDA DE PRODUCTO DE UN PROVEEDOR";
            objReporteEntidad.ReportType = CLS_ReportInfo.eReportType.COMPROBANTE;
            objReporteEntidad.SQLStatement = Properties.Resources.GetProductsSupplier;

            List<CLS_ReportQuestionInfo> objListaPreguntasFiltro = new List<CLS_ReportQuestionInfo>();

            objReportePregunta = new CLS_ReportQuestionInfo();
            objReportePregunta.FilterName = "RC15a";
            objReportePregunta.FilterPrompt = "Fecha Recepción";
            objReportePregunta.FieldType = "Date";
            objReportePregunta.CompareOperator = ">";
            objReportePregunta.Obligatorio = true;
            objListaPreguntasFiltro.Add(objReportePregunta);

            // The write happens only when ActualizarPorChk on the loaded or new entity is true.
            // When it is false, nothing is saved and IntRetorno stays 0.
            if (objReporteEntidad.ActualizarPorChk)
                IntRetorno = objReporte.Save(objReporteEntidad, objListaPreguntasFiltro);

            // A positive entity Id takes precedence over Save's return value. An existing report
            // with Id 12 returns 12. A new one returns Save's result, or 0 if it was not saved.
            if (objReporteEntidad.Id > 0)
                IntRetorno = objReporteEntidad.Id;

            return IntRetorno;


        }
        /// <summary>
        /// Loads or starts the "Super_ProductsSupplier" subset, reapplies its settings, saves it
        /// and returns it with the Id from Save. Unlike createDefaultSubset, it also sets
        /// AllowDelete and leaves ReadOnly and MultiSelect unchanged.
        /// </summary>
        public CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo getOrCreateProductSupplierSubset()
        {
            CLS_SubSet aux = new CLS_SubSet();

            CLS_SubsetInfo defaultSubInfo = aux.GetSubSetConfiguration("Super_ProductsSupplier");
            if (defaultSubInfo == null)
                defaultSubInfo = new CLS_SubsetInfo();

            defaultSubInfo.AllowDelete = false;
            defaultSubInfo.AllowEdit = false;
            defaultSubInfo.AllowNew = false;
            defaultSubInfo.Code = "Super_ProductsSupplier";
            defaultSubInfo.Title = "Productos de Proveedores";
            defaultSubInfo.SourceType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Report;
            // SourceId becomes 0 when the products report was neither found nor saved.
            defaultSubInfo.SourceId = getorCreateReportProductosSupplier();
            defaultSubInfo.DisplayEmailButton = false;
            defaultSubInfo.DisplayExcelButton = true;
            defaultSubInfo.DisplayPreviewButton = false;
            defaultSubInfo.Id = aux.Save(defaultSubInfo);
            return defaultSubInfo;
        }
        /// <summary>
        /// Runs the same lookup and creation as getOrCreateDefaultFilter: same template,
        /// description, question and selection. Both methods therefore return the same FilterId,
        /// and whichever runs first creates the filter.
        /// </summary>
        public int getOrCreateProductSuppliertFilter()
        {
            int IntParaRetorno = 0;
            CLS_Template RegistroTemplate = new CLS_Template(new CLS_gMaestraSAT_DAL().BookName);
            if (RegistroTemplate != null && RegistroTemplate.Id > 0)
            {
                CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters aux = new CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters();
                aux.TemplateId = RegistroTemplate.Id;
                String subsetDescription = "Por Fecha Recepción";
                aux.FilterDescription = subsetDescription;

                List<CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters> lstResult = CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters.FindBy(aux);
                if (lstResult == null || lstResult.Count <= 0)
                {
                    if (aux.FilterCollection == null)
                        aux.FilterCollection = new List<CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail>();
                    aux.FilterCollection.Add(new CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail()
                    {
                        Ask = true,
                        FieldBookType = "Date",
                        FieldDescription = "Fecha Recepción",
                        FieldName = "RC15a",
                        Obligatorio = true,
                        Operator = ">",
                        SectionType = 'I',
                        VariableName = "RC15a"
                    });
                    aux.FilterSelection = string.Format("({0} {2} 1 AND ({1} {2} 1))", "C38i", "RCN37", "=");
                    aux.ModifiedQuery = true;
                    IntParaRetorno = aux.Save();
                }
                else
                    IntParaRetorno = lstResult[0].FilterId;
            }
            else
                throw new Exception(string.Format("No se pudo obtener o crear el [{0}]", "template"));
            return IntParaRetorno;
        }
        /// <summary>
        /// Adds a "Productos de Proveedores" button that opens the Super_ProductsSupplier subset,
        /// only when no button with this key exists, and returns true in every path.
        /// </summary>
        public bool addProductsSupplierButon2Integrador(int IntegradorId)
        {
            CLS_ButtonInfo ItemRegistro;
            String strImagen = String.Empty;
            CLS_Button aux;
            List<CLS_ButtonInfo> lstResult;
            int IntRetorno = 0;
            if (IntegradorId > 0)
            {
                aux = new CLS_Button();
                ItemRegistro = new CLS_ButtonInfo() { IdConfiguracion = IntegradorId, ProgramName = "SGCO", ProgramSectionName = "Proveedores", Prompt = "Productos de Proveedores" };
                lstResult = aux.FindBy(ItemRegistro);
                if (lstResult == null || lstResult.Count <= 0)
                {
                    ItemRegistro.IdConfiguracion = IntegradorId;
                    ItemRegistro.ProgramName = "SGCO";
                    ItemRegistro.ProgramSectionName = "Proveedores";
                    ItemRegistro.Prompt = "Productos de Proveedores";
                    ItemRegistro.MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.SubSet;
                    ItemRegistro.Description = "Reportes Productos de Empresa";
                    ItemRegistro.MinetraParameters = "CTRL_BACKGROUND_IMAGE=Back_Recibos.jpg|SUBSET_TITLE=Reportes Proveedores|PER_ANAL=Si|GUL_STU=Si|CAF_REF=Si|GREY_SCALE=No|EMP_INF=Si";
                    // The subset, and through it the products report, is created or refreshed only
                    // when the button is missing, and before the icon check.
                    ItemRegistro.OptionTypeId = getOrCreateProductSupplierSubset().Id.ToString();
                    ItemRegistro.Order = Convert.ToInt16(1);
                    ItemRegistro.ProcessType = CLS_ButtonInfo.eType.MinetraElement;
                    strImagen = GetImageButton("Reports_icon");
                    if (!String.IsNullOrEmpty(strImagen) && File.Exists(strImagen))
                    {
                        ItemRegistro.IconPath = strImagen;
                        IntRetorno = aux.Save(ItemRegistro);
                        aux.UploadIconImageFile(IntRetorno, strImagen, gUsuario.Iniciales);
                    }
                }
            }
            return true;
        }
        /// <summary>
        /// Has the same body as addProductsSupplierButon2Integrador, with the same lookup key, so
        /// calling both on one id creates at most one button.
        /// </summary>
        public bool addProductsSupplierButon2IntegradorDetalle(int IntegradorId)
        {
            CLS_ButtonInfo ItemRegistro;
            String strImagen = String.Empty;
            CLS_Button aux;
            List<CLS_ButtonInfo> lstResult;
            int IntRetorno = 0;
            if (IntegradorId > 0)
            {
                aux = new CLS_Button();
                ItemRegistro = new CLS_ButtonInfo() { IdConfiguracion = IntegradorId, ProgramName = "SGCO", ProgramSectionName = "Proveedores", Prompt = "Productos de Proveedores" };
                lstResult = aux.FindBy(ItemRegistro);
                if (lstResult == null || lstResult.Count <= 0)
                {
                    ItemRegistro.IdConfiguracion = IntegradorId;
                    ItemRegistro.ProgramName = "SGCO";
                    ItemRegistro.ProgramSectionName = "Proveedores";
                    ItemRegistro.Prompt = "Productos de Proveedores";
                    ItemRegistro.MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.SubSet;
                    ItemRegistro.Description = "Reportes Productos de Empresa";
                    ItemRegistro.MinetraParameters = "CTRL_BACKGROUND_IMAGE=Back_Recibos.jpg|SUBSET_TITLE=Reportes Proveedores|PER_ANAL=Si|GUL_STU=Si|CAF_REF=Si|GREY_SCALE=No|EMP_INF=Si";
                    ItemRegistro.OptionTypeId = getOrCreateProductSupplierSubset().Id.ToString();
                    ItemRegistro.Order = Convert.ToInt16(1);
                    ItemRegistro.ProcessType = CLS_ButtonInfo.eType.MinetraElement;
                    strImagen = GetImageButton("Reports_icon");
                    if (!String.IsNullOrEmpty(strImagen) && File.Exists(strImagen))
                    {
                        ItemRegistro.IconPath = strImagen;
                        IntRetorno = aux.Save(ItemRegistro);
                        aux.UploadIconImageFile(IntRetorno, strImagen, gUsuario.Iniciales);
                    }
                }
            }
            return true;
        }
        /// <summary>
        /// Finds the "REPORTE FACTURAS A PROVEEDOR" report by name, or starts a new one. It
        /// rebuilds the SQL and the RC15a date question and saves on every call, with no
        /// ActualizarPorChk check. It returns the report id.
        /// </summary>
        public int getorCreateReportFacturasSupplier()
        {
            CLS_ReportInfo objReporteEntidad;
            CLS_ReportQuestionInfo objReportePregunta;
            int IntRetorno = 0;

            CLS_ReportBAL objReporte = new CLS_ReportBAL();
            String strName = "REPORTE FACTURAS A PROVEEDOR";
            objReporteEntidad = objReporte.GetReport(strName);

            // The name is resolved before the lookup result is checked. Replace then substitutes
            // it for every "{HeaderTableName}" in the resource SQL: if the name comes back as T,
            // "FROM {HeaderTableName}" becomes "FROM T".
            String HeaderTableName = new CLS_MAESTRA().GetHeaderTableName("gRecibosProveedores");
            if (objReporteEntidad == null || objReporteEntidad.Id <= 0)
                objReporteEntidad = new CLS_ReportInfo();

            objReporteEntidad.Name = strName;
            objReporteEntidad.Description = "CODIGO QUE REALIZA UN BUSQUEDA DE REPORTE DE FACTURA";
            objReporteEntidad.ReportType = CLS_ReportInfo.eReportType.COMPROBANTE;
            objReporteEntidad.SQLStatement = Properties.Resources.GetFacturasSupplier.Replace("{HeaderTableName}", HeaderTableName);

            List<CLS_ReportQuestionInfo> objListaPreguntasFiltro = new List<CLS_ReportQuestionInfo>();

            objReportePregunta = new CLS_ReportQuestionInfo();
            objReportePregunta.FilterName = "RC15a";
            objReportePregunta.FilterPrompt = "Fecha Recepción";
            objReportePregunta.FieldType = "Date";
            objReportePregunta.CompareOperator = ">";
            objReportePregunta.Obligatorio = true;
            objListaPreguntasFiltro.Add(objReportePregunta);

            // Each call saves the question list again along with the entity.
            IntRetorno = objReporte.Save(objReporteEntidad, objListaPreguntasFiltro);

            // A positive entity Id is returned first. Save's value is used only while the entity
            // still has no Id.
            if (objReporteEntidad.Id > 0)
                return objReporteEntidad.Id;

            return IntRetorno;
        }
    }
}
