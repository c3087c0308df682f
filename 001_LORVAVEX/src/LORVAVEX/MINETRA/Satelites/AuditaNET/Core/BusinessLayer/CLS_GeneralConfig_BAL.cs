/*
 * Reads, defaults and saves the general configuration through CLS_GeneralConfig_DAL, and describes
 * the same settings as an eBook form template. GetGeneralConfigInfo reads the stored record. When
 * that record has no positive Id, FillDefaultDAtabase creates the working folders, fills in
 * default values and persists them through Save, which inserts when the table is empty and updates
 * otherwise. GetBookStructure wraps BookName, the logged-in user's login and the field list from
 * GetFieldCollectionStructure into a CLS_BookStructure. Every method uses the single DAL instance
 * created in the constructor.
 */
using System;
using LORVAVEX.PROCNASA;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// Business layer over CLS_GeneralConfig_DAL. It decides when defaults must be written and how
    /// DAL errors reach the caller, and it builds the template description used by the eBook layer.
    /// </summary>
    public class CLS_GeneralConfig_BAL
    {
        /// <summary>
        /// Created once in the constructor and used by every data method, so all reads and writes
        /// of one instance go through the same DAL object.
        /// </summary>
        private DataLayer.CLS_GeneralConfig_DAL _objGeneralConfigDAL;
        /// <summary>
        /// Starts as the DAL's static BookName. GetBookStructure reads it at call time, so
        /// assigning BookName after construction changes the book name, the table name and the
        /// template description it produces.
        /// </summary>
        private String _BookName;
        private string _ConnectionString;
        /// <summary>
        /// Stamped on every template GetBookStructure builds, so all templates from this class
        /// carry version "5.0".
        /// </summary>
        private string _Version = "5.0";

        

        /// <summary>
        /// The DAL must be constructed before BookName is copied, and no data is read here. The
        /// first database access happens on the first method call.
        /// </summary>
        public CLS_GeneralConfig_BAL()
        {
            _objGeneralConfigDAL = new DataLayer.CLS_GeneralConfig_DAL();
            // Copies the value as it is at construction time. Later changes to the DAL's static
            // BookName do not reach an instance that already exists.
            BookName = DataLayer.CLS_GeneralConfig_DAL.BookName;
        }

        public string BookName
        {
            get
            {
                return _BookName;
            }
            set
            {
                _BookName = value;
            }
        }

        public string ConnectionString
        {
            get
            {
                return _ConnectionString;
            }
            set
            {
                _ConnectionString = value;
            }
        }

        /// <summary>
        /// Returns the stored configuration, or writes and returns defaults when nothing usable is
        /// stored. A caller can therefore always expect a filled object, or an exception, but never
        /// null.
        /// </summary>
        public EntityObjects.CLS_GeneralConfig_Info GetGeneralConfigInfo()
        {
            try
            {
                EntityObjects.CLS_GeneralConfig_Info infoData = _objGeneralConfigDAL.GetGeneralConfigInfo();
                // A record counts as stored only when its Id is positive. If a row exists but is
                // read back with Id 0, FillDefaultDAtabase runs, and because the table is not
                // empty, Save's Update branch overwrites that row with defaults.
                if (infoData != null && infoData.Id > 0)
                    return infoData;
                else
                    return FillDefaultDAtabase();
            }
            catch (Exception ex)
            {
                // This catch also receives failures from FillDefaultDAtabase, such as
                // folder-creation errors, not only failures from the read itself.
                string msg = ex.Message;
                // Only messages carrying the "SQL :: " marker get the Spanish prefix. For example,
                // "SQL :: timeout" becomes "No se ha podido leer la configuración general: SQL ::
                // timeout", while other messages pass through as they are.
                if (ex.Message.Contains("SQL :: "))
                    msg = "No se ha podido leer la configuración general: " + msg;
                // The caller receives a plain Exception that holds only the message text. The
                // original exception type is not passed on to the caller.
                throw new Exception(msg);
            }
        }

        /// <summary>
        /// Builds a complete default configuration, makes sure its folders exist, and saves it.
        /// Each call creates a new object and writes it through Save, so calling it when a
        /// configuration already exists replaces the stored values.
        /// </summary>
        public EntityObjects.CLS_GeneralConfig_Info FillDefaultDAtabase()
        {
            try
            {
                EntityObjects.CLS_GeneralConfig_Info infoData = new EntityObjects.CLS_GeneralConfig_Info();
                // Path.Combine skips an empty first segment. This yields the relative path
                // "Archivos XML" + separator + "Facturas Emitidas", which resolves against the
                // process's current directory and not against a fixed root.
                infoData.FolderFacturasEmitidas = System.IO.Path.Combine(string.Empty, "Archivos XML", "Facturas Emitidas");
                infoData.FolderFacturasRecibidas = System.IO.Path.Combine(string.Empty, "Archivos XML", "Facturas Recibidas");
                infoData.FolderRetencionesEmitidas = System.IO.Path.Combine(string.Empty, "Archivos XML", "Retenciones Emitidas");
                infoData.FolderRetencionesRecibidas = System.IO.Path.Combine(string.Empty, "Archivos XML", "Retenciones Recibidas");
                // The three import folders sit under "Importación", apart from the "Archivos XML"
                // tree that the invoice, withholding and ZIP folders share.
                infoData.ImportErrorPath = System.IO.Path.Combine(string.Empty, "Importación", "Archivos con error");
                infoData.ImportProcessedPath = System.IO.Path.Combine(string.Empty, "Importación", "Archivos procesados");
                infoData.ImportXMLPath = System.IO.Path.Combine(string.Empty, "Importación", "Archivos XML");
                infoData.DownloadZipPath = System.IO.Path.Combine(string.Empty, "Archivos XML", "Archivos ZIP MINETRA");                
                // Directory.CreateDirectory also creates missing parent folders. The first call
                // therefore creates "Archivos XML" along with its subfolder, and a failure here,
                // such as a permission error, aborts the whole method before anything is saved.
                if (!System.IO.Directory.Exists(infoData.FolderFacturasEmitidas))
                    System.IO.Directory.CreateDirectory(infoData.FolderFacturasEmitidas);
                if (!System.IO.Directory.Exists(infoData.FolderFacturasRecibidas))
                    System.IO.Directory.CreateDirectory(infoData.FolderFacturasRecibidas);
                if (!System.IO.Directory.Exists(infoData.FolderRetencionesEmitidas))
                    System.IO.Directory.CreateDirectory(infoData.FolderRetencionesEmitidas);
                if (!System.IO.Directory.Exists(infoData.FolderRetencionesRecibidas))
                    System.IO.Directory.CreateDirectory(infoData.FolderRetencionesRecibidas);
                if (!System.IO.Directory.Exists(infoData.ImportXMLPath))
                    System.IO.Directory.CreateDirectory(infoData.ImportXMLPath);
                if (!System.IO.Directory.Exists(infoData.ImportProcessedPath))
                    System.IO.Directory.CreateDirectory(infoData.ImportProcessedPath);
                if (!System.IO.Directory.Exists(infoData.ImportErrorPath))
                    System.IO.Directory.CreateDirectory(infoData.ImportErrorPath);
                if (!System.IO.Directory.Exists(infoData.DownloadZipPath))
                    System.IO.Directory.CreateDirectory(infoData.DownloadZipPath);
                // The remaining defaults leave all six auto-import flags off, show only the summed
                // tax view, and set the CSD download mode to ask the user. They also set automatic
                // import and monitoring, no ZIP backup, and the summary and fuel-statement options
                // on.
                infoData.TipoFecha = "DIA_MES";
                infoData.AutoImmportClient = false;
                infoData.AutoImmportProduct = false;
                infoData.AutoImmportSupplier = false;
                infoData.AutoImmportTrabajador = false;
                infoData.AutoImportSupplierProduct = false;
                infoData.AutoImportTrabajadorProduct = false;
                // The SAT password starts empty, so a default configuration holds no credential
                // until the user saves one.
                infoData.ContrasenaSAT = string.Empty;
                infoData.MostrarImpuestos = false;
                infoData.MostrarImpuestosSum = true;
                infoData.MostrarImpuestosDet = false;
                infoData.FormatOutputName = string.Empty;
                infoData.ImportarEspirit = false;
                infoData.IDProyEspirit = string.Empty;
                // IntervalDays, PartDay1, PartDay2 and frecuenciaDescarga are stored as given. No
                // rule for them is applied in this class.
                infoData.IntervalDays = 30;
                infoData.TryMonth = false;
                infoData.PartDay1 = 1;
                infoData.PartDay2 = 1;
                infoData.descargaAutomatica = EntityObjects.CLS_GeneralConfig_Info.TipoDescarga.Preguntar; //Modo de descarga CSD
                infoData.ImportacionAutomatica = EntityObjects.CLS_GeneralConfig_Info.TipoImportacion.Automatica;
                infoData.MonitorAutomatico = EntityObjects.CLS_GeneralConfig_Info.TipoMonitor.Automatico;
                infoData.frecuenciaDescarga = 0;
                infoData.VisualizarInmediatamente = false;
                infoData.TypeBackupZip = EntityObjects.CLS_GeneralConfig_Info.TipoRespaldo.Ninguna;
                infoData.ForceAnalysis = false;
                infoData.OutputPath = string.Empty;               
                infoData.VisualizarResumen = true;
                infoData.EstadoDeCuentaCombustible = true;
                // Save returns the DAL's Insert result on an empty table and its Update result
                // otherwise. That number becomes Id as returned, so the meaning of Id here depends
                // on what the DAL returns.
                infoData.Id = this.Save(infoData);
                return infoData;
            }
            catch (Exception ex)
            {
                // The exception is rethrown as a plain Exception holding only the message.
                // GetGeneralConfigInfo then applies its own "SQL :: " check to that message.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Upserts the configuration: it inserts when the DAL reports the configuration table empty
        /// and updates otherwise. It returns the DAL's result, or 0 when gConfigInfo is null.
        /// </summary>
        public int Save(EntityObjects.CLS_GeneralConfig_Info gConfigInfo)
        {
            try
            {
                if (gConfigInfo != null)
                {
                    // The emptiness check and the write are two separate DAL calls, so the branch
                    // depends on the table's state at the moment of the check.
                    if (_objGeneralConfigDAL.IsGeneralConfigEmpty())
                        return _objGeneralConfigDAL.Insert(gConfigInfo);
                    else
                        return _objGeneralConfigDAL.Update(gConfigInfo);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            // Reached only when gConfigInfo is null. A DAL failure leaves through the catch
            // instead of arriving here.
            return 0;
        }

        /// <summary>
        /// Unlike the other methods, Delete has no try/catch, so DAL exceptions reach the caller
        /// with their original type.
        /// </summary>
        public int Delete(int id)
        {
            return this._objGeneralConfigDAL.Delete(id);
        }

        /// <summary>
        /// Writes just the VisualizarResumen column through a dedicated DAL call, without loading
        /// or saving the rest of the configuration.
        /// </summary>
        public int UpdateFieldVisualizarResumen(bool Enabled)
        {
            try
            {
                return _objGeneralConfigDAL.UpdateFieldVisualizarResumen(Enabled);
            }
            catch
            {
                // Any exception is swallowed and reported as 0. A caller cannot tell a failed
                // update apart from a DAL result of 0.
                return 0;
            }
        }

        /// <summary>
        /// Builds a new field list on every call. Hand-placed entries come first, with fixed
        /// positions, tab indexes, lengths and types, and one entry per public property of
        /// GECAGeneralConfig follows them.
        /// </summary>
        public CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection GetFieldCollectionStructure()
        {
            CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection fields = new CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection();
            CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields field;
            // The first four entries (SMTP_Server, SMTP_Porta, SMTP_Usr, email_Config) are the
            // only ones that set isMandatory and Documentation. They leave Hide, Letter, Read_Only
            // and Width at whatever the field type starts with.
            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            // The left column keeps Coord_X at 5 and steps Coord_Y by 20 (45, 65, 85, 105, ...),
            // while TabIndex rises by 4 (12, 16, 20, 24).
            field.Coord_X = 5;
            field.Coord_Y = 45;
            field.Description = "SMTP Server";
            field.Documentation = "SMTP Server";
            field.FieldName = "SMTP_Server";
            field.FieldType = "Text";
            field.isMandatory = true;
            field.Length = 250;
            field.SectionType = 'E';
            field.TabIndex = 12;
            fields.Add(field);

            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 65;
            field.Description = "SMTP Porta";
            field.Documentation = "SMTP Server";
            field.FieldName = "SMTP_Porta";
            field.FieldType = "Text";
            field.isMandatory = true;
            field.Length = 250;
            field.SectionType = 'E';
            field.TabIndex = 16;
            fields.Add(field);

            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 85;
            field.Description = "SMTP Usuario";
            field.Documentation = "SMTP Server";
            field.FieldName = "SMTP_Usr";
            field.FieldType = "Text";
            field.isMandatory = true;
            field.Length = 250;
            field.SectionType = 'E';
            field.TabIndex = 20;
            fields.Add(field);

            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 105;
            field.Description = "email Configuración";
            field.Documentation = "email Configuración";
            field.FieldName = "email_Config";
            field.FieldType = "Text";
            field.isMandatory = true;
            field.Length = 250;
            field.SectionType = 'E';
            field.TabIndex = 24;
            fields.Add(field);

            // From here on, entries set Hide and Read_Only to false, Letter to empty and Width
            // explicitly, instead of marking the field as mandatory.
            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 105;
            field.Description = "separador email";
            field.FieldName = "separador email";
            field.FieldType = "Text";
            field.Hide = false;
            field.Length = 50;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 25;
            field.Width = 112;
            fields.Add(field);


            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 125;
            field.Description = "dominio";
            field.FieldName = "dominio";
            field.FieldType = "Text";
            field.Hide = false;
            field.Length = 250;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 26;
            field.Width = 112;
            fields.Add(field);


            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 145;
            field.Description = "Subject email";
            field.FieldName = "Subject email";
            field.FieldType = "Text";
            field.Hide = false;
            field.Length = 250;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 27;
            field.Width = 112;
            fields.Add(field);


            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 165;
            field.Description = "Body email";
            field.FieldName = "Body email";
            field.FieldType = "Text";
            field.Hide = false;
            field.Length = 250;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 28;
            field.Width = 112;
            fields.Add(field);

            // The second column starts at Coord_X 305, Coord_Y 5 and TabIndex 32. It steps Coord_Y
            // by 20 and TabIndex by 4 for the List-type entries that follow.
            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 305;
            field.Coord_Y = 5;
            field.Description = "POLIZA_I";
            field.FieldName = "POLIZA_I";
            field.FieldType = "List";
            field.Hide = false;
            field.Length = 250;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 32;
            field.Width = 112;
            fields.Add(field);

            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 305;
            field.Coord_Y = 25;
            field.Description = "POLIZA_E";
            field.FieldName = "POLIZA_E";
            field.FieldType = "List";
            field.Hide = false;
            field.Length = 250;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 36;
            field.Width = 112;
            fields.Add(field);

            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 305;
            field.Coord_Y = 45;
            field.Description = "POLIZA_VENTA";
            field.FieldName = "POLIZA_VENTA";
            field.FieldType = "List";
            field.Hide = false;
            field.Length = 250;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 40;
            field.Width = 112;
            fields.Add(field);

            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 305;
            field.Coord_Y = 65;
            field.Description = "POLIZA_COMPRA";
            field.FieldName = "POLIZA_COMPRA";
            field.FieldType = "List";
            field.Hide = false;
            field.Length = 250;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 44;
            field.Width = 112;
            fields.Add(field);

            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 305;
            field.Coord_Y = 85;
            field.Description = "POLIZA_PAGO_PROV";
            field.FieldName = "POLIZA_PAGO_PROV";
            field.FieldType = "List";
            field.Hide = false;
            field.Length = 250;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 48;
            field.Width = 112;
            fields.Add(field);

            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 305;
            field.Coord_Y = 105;
            field.Description = "POLIZA_D";
            field.FieldName = "POLIZA_D";
            field.FieldType = "List";
            field.Hide = false;
            field.Length = 250;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 52;
            field.Width = 112;
            fields.Add(field);

            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 305;
            field.Coord_Y = 125;
            field.Description = "POLIZA_C_CLIE";
            field.FieldName = "POLIZA_C_CLIE";
            field.FieldType = "List";
            field.Hide = false;
            field.Length = 250;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 56;
            field.Width = 112;
            fields.Add(field);

            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 305;
            field.Coord_Y = 145;
            field.Description = "SUBTIPO_POLIZA";
            field.FieldName = "SUBTIPO_POLIZA";
            field.FieldType = "List";
            field.Hide = false;
            field.Length = 250;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 60;
            field.Width = 112;
            fields.Add(field);

            // Coord_Y jumps from 145 to 185 here, so the column skips the 165 row.
            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 305;
            field.Coord_Y = 185;
            field.Description = "POLIZA_P_PROV";
            field.FieldName = "POLIZA_P_PROV";
            field.FieldType = "List";
            field.Hide = false;
            field.Length = 250;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 64;
            field.Width = 112;
            fields.Add(field);

            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 305;
            field.Coord_Y = 205;
            field.Description = "Subtipo de Póliza";
            field.FieldName = "SUBTIPO_POLIZA_P";
            field.FieldType = "List";
            field.Hide = false;
            field.Length = 250;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 68;
            field.Width = 112;
            fields.Add(field);

            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 305;
            field.Coord_Y = 225;
            field.Description = "SERIE_CFDI";
            field.FieldName = "SERIE_CFDI";
            field.FieldType = "Text";
            field.Hide = false;
            field.Length = 250;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 72;
            field.Width = 112;
            fields.Add(field);

            // This entry reuses the FieldName SERIE_CFDI from the previous entry, but as a List,
            // and takes Coord 305,5 and TabIndex 32, the values POLIZA_I also has.
            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 305;
            field.Coord_Y = 5;
            field.Description = "SERIE_CFDI";
            field.FieldName = "SERIE_CFDI";
            field.FieldType = "List";
            field.Hide = false;
            field.Length = 250;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 32;
            field.Width = 112;
            fields.Add(field);

            // This is the only entry that sets isPassword. It shares Coord 5,165 and TabIndex 28
            // with the Body email entry.
            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 165;
            field.Description = "email_pass";
            field.FieldName = "email_pass";
            field.FieldType = "Text";
            field.isPassword = true;
            field.Hide = false;
            field.Length = 250;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 28;
            field.Width = 112;
            fields.Add(field);

            // The CheckBox entries give their DefaultValue as the lowercase strings "true" or
            // "false", not as bool values.
            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 325;
            field.Coord_Y = 245;
            field.Description = "VISUALIZAR_RESUMEN";
            field.FieldName = "VISUALIZAR_RESUMEN";
            field.FieldType = "CheckBox";
            field.Hide = false;
            field.Length = 250;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 76;
            field.Width = 112;
            field.DefaultValue = "false";
            fields.Add(field);


            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 345;
            field.Coord_Y = 265;
            field.Description = "img_Logo";
            field.FieldName = "img_Logo";
            field.FieldType = "List";
            field.Hide = false;
            field.Length = 250;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 77;
            field.Width = 112;
            fields.Add(field);

            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 345;
            field.Coord_Y = 265;
            field.Description = "chk_Maximize";
            field.FieldName = "chk_Maximize";
            field.FieldType = "CheckBox";
            field.Hide = false;
            field.Length = 250;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 78;
            field.Width = 112;
            field.DefaultValue = "true";
            fields.Add(field);

            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 365;
            field.Coord_Y = 285;
            field.Description = "we_TopMost";
            field.FieldName = "we_TopMost";
            field.FieldType = "CheckBox";
            field.Hide = false;
            field.Length = 250;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 80;
            field.Width = 112;
            field.DefaultValue = "true";
            fields.Add(field);

            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 345;
            field.Coord_Y = 306;
            field.Description = "txt_Alto";
            field.FieldName = "txt_Alto";
            field.FieldType = "CheckBox";
            field.Hide = false;
            field.Length = 25;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 84;
            field.Width = 112;
            field.DefaultValue = "true";
            fields.Add(field);

            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 365;
            field.Coord_Y = 327;
            field.Description = "txt_Ancho";
            field.FieldName = "txt_Ancho";
            field.FieldType = "CheckBox";
            field.Hide = false;
            field.Length = 25;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 88;
            field.Width = 112;
            field.DefaultValue = "false";
            fields.Add(field);

            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 365;
            field.Coord_Y = 348;
            field.Description = "txt_NombreIDE";
            field.FieldName = "txt_NombreIDE";
            field.FieldType = "List";
            field.Hide = false;
            field.Length = 250;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 92;
            field.Width = 112;
            fields.Add(field);

            // otros_impuestos has the largest Length (4000) and Width (250) of the hand-placed
            // entries.
            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 365;
            field.Coord_Y = 370;
            field.Description = "otros_impuestos";
            field.FieldName = "otros_impuestos";
            field.FieldType = "Text";
            field.Hide = false;
            field.Length = 4000;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 96;
            field.Width = 250;
            fields.Add(field);

            // No Length is set here, so this entry keeps the field type's initial Length.
            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 365;
            field.Coord_Y = 391;
            field.Description = "MostrarImpuestos";
            field.FieldName = "MostrarImpuestos";
            field.FieldType = "CheckBox";
            field.Hide = false;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 100;
            field.Width = 112;
            fields.Add(field);

            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 365;
            field.Coord_Y = 411;
            field.Description = "MostrarImpuestosSum";
            field.FieldName = "MostrarImpuestosSum";
            field.FieldType = "List";
            field.Hide = false;
            field.Length = 250;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 104;
            field.Width = 112;
            fields.Add(field);

            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 365;
            field.Coord_Y = 432;
            field.Description = "MostrarImpuestosDet";
            field.FieldName = "MostrarImpuestosDet";
            field.FieldType = "CheckBox";
            field.Hide = false;
            field.Length = 25;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 108;
            field.Width = 112;
            field.DefaultValue = "false";
            fields.Add(field);

            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 365;
            field.Coord_Y = 432;
            field.Description = "FormatOutputName";
            field.FieldName = "FormatOutputName";
            field.FieldType = "List";
            field.Hide = false;
            field.Length = 250;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 104;
            field.Width = 112;
            fields.Add(field);

            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 365;
            field.Coord_Y = 453;
            field.Description = "Cuentas de impuestos";
            field.FieldName = "Cuentas de impuestos";
            field.FieldType = "CheckBox";
            field.Hide = false;
            field.Length = 250;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 104;
            field.Width = 112;
            fields.Add(field);

            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 365;
            field.Coord_Y = 453;
            field.Description = "Autoseleccion";
            field.FieldName = "Autoseleccion";
            field.FieldType = "Text";
            field.Hide = false;
            field.Length = 250;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 104;
            field.Width = 112;
            fields.Add(field);

            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 365;
            field.Coord_Y = 473;
            field.Description = "Impuestos automaticos";
            field.FieldName = "Impuestos automaticos";
            field.FieldType = "CheckBox";
            field.Hide = false;
            field.Length = 25;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 108;
            field.Width = 112;
            field.DefaultValue = "false";
            fields.Add(field);

            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 365;
            field.Coord_Y = 494;
            field.Description = "SecondaryName";
            field.FieldName = "SecondaryName";
            field.FieldType = "List";
            field.Hide = false;
            field.Length = 250;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 92;
            field.Width = 112;
            fields.Add(field);

            field = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            field.Coord_X = 365;
            field.Coord_Y = 514;
            field.Description = "SecondaryValue";
            field.FieldName = "SecondaryValue";
            field.FieldType = "List";
            field.Hide = false;
            field.Length = 250;
            field.Letter = string.Empty;
            field.Read_Only = false;
            field.SectionType = 'E';
            field.TabIndex = 109;
            field.Width = 112;
            fields.Add(field);

            // Las columnas que lee y escribe CLS_GeneralConfig_DAL, con sus tipos (GECAGeneralConfig).
            foreach (System.Reflection.PropertyInfo column in typeof(DataLayer.GECAGeneralConfig).GetProperties())
                fields.Add(new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields { FieldName = column.Name, Description = column.Name, Length = 500, SectionType = 'E',
                    FieldType = column.PropertyType == typeof(bool) ? "CheckBox" : column.PropertyType == typeof(int) ? "int" : "Text" });

            // Each reflected property adds one entry with Length 500 and SectionType 'E', the
            // section every hand-placed entry uses too. The type test is exact, so a bool property
            // becomes "CheckBox" and an int becomes "int", while bool?, int? or long fall to
            // "Text".
            return fields;
        }

        /// <summary>
        /// Assembles a book definition with BookName as the book name, header table, template
        /// description and table name. Both folios start at 1, and the template has a fresh field
        /// list and the _Version stamp.
        /// </summary>
        public CoreFoundation.eBook.BusinessLayer.CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            // BookName is read once here and again below. All four uses see the same value unless
            // another thread changes it during the call.
            string tableName = BookName;
            //Create Book
            CoreFoundation.eBook.EntityObjects.CLS_BookInfo bookInfo = new CoreFoundation.eBook.EntityObjects.CLS_BookInfo();
            // Both ActualFolio and InitialFolio start at 1, so a new book begins numbering at its
            // first folio.
            bookInfo.ActualFolio = 1;
            bookInfo.InitialFolio = 1;
            // Requires the static GLOBAL.gUsuario to be set before this call. If it is null, the
            // access throws a NullReferenceException before any structure is built.
            bookInfo.LastUser = GLOBAL.gUsuario.Login;
            bookInfo.Name = BookName;
            bookInfo.Description = "Reporte para ComerciaLizar™";
            bookInfo.HeaderTableName = BookName;
            bookInfo.Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.normal;
            //Crear Template
            CoreFoundation.eBook.BusinessLayer.CLS_Template template = new CoreFoundation.eBook.BusinessLayer.CLS_Template();
            template.Description = BookName;
            template.Version = _Version;
            // GetFieldCollectionStructure runs again here, so every book structure gets its own
            // field list, including the entries reflected from GECAGeneralConfig.
            template.Fields = GetFieldCollectionStructure();

            //CREAR PLANTILLA
            return new CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, bookInfo, tableName, template);
        }
    }
}
