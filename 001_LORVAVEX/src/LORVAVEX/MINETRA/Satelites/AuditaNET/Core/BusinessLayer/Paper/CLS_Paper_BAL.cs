/*
 * Wraps data access for paper records: almost every data method forwards its arguments to one
 * CLS_Paper_DAL instance, whose connection string is read and written through this class. Most of
 * the forwarding methods rethrow any failure as a plain Exception that keeps only the message.
 * Besides the data calls, it moves processed files into dated folders, writes log entries through
 * a CLS_Bitacora_BAL, and builds plain-text email bodies for bulk-load results. The last region
 * describes the MaestraSAP book: a fixed list of 31 template fields, and the book and template
 * records that wrap them. Logging and book building also read the global user login.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Text;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Paper;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using EVRERA = LORVAVEX.PROCNASA;



namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper
{
    /// <summary>
    /// Each instance creates its own data-layer and log helpers, so two instances do not share a
    /// connection string.
    /// </summary>
    public class CLS_Paper_BAL
    {



        /// <summary>
        /// The single data-layer object that every data method in this class uses, so setting
        /// ConnectionString once affects all of those later calls.
        /// </summary>
        CLS_Paper_DAL dalobj = new CLS_Paper_DAL();
        /// <summary>
        /// Used only by GuardarBitacora, and the ConnectionString property does not reach it, so
        /// log writes keep whatever connection this helper has.
        /// </summary>
        CLS_Bitacora_BAL dalbit = new CLS_Bitacora_BAL();
        /// <summary>
        /// GetBookStructure writes this same text as literals for the book name, header table and
        /// template description.
        /// </summary>
        public const string BookName = "MaestraSAP";
        /// <summary>
        /// GetBookStructure writes this same version text as a literal rather than reading this
        /// constant, so the two must be changed together to stay equal.
        /// </summary>
        public const string TemplateVersion = "4.2.1.6";
        /// <summary>
        /// No copy is kept here: the getter and setter go straight to dalobj's own property.
        /// </summary>
        public string ConnectionString
        {
            get
            {
                return dalobj.ConnectionString;
            }
            set
            {
                dalobj.ConnectionString = value;
            }
        }

        #region Metodos

        #region Metodos p[logicarios]

        /// <summary>
        /// Obtiene un CLS_Paper_Info de un DataRow
        /// </summary>
        /// <param name="row">DataRow a la cual se desea obtener el CLS_Paper_Info.</param>
        public CLS_Paper_Info GetEntityObject(DataRow row)
        {
            try
            {
                return dalobj.GetEntityObject(row);
            }
            catch (Exception ex)
            {
                // Rethrowing as a new Exception keeps only the message text. The original
                // exception type, inner exception and stack trace are not carried over, so callers
                // can only catch Exception. The other wrapped methods in this class follow the
                // same pattern.
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// A null row returns 0 without reaching the data layer. There is no try/catch here, so
        /// data-layer exceptions reach the caller with their original type.
        /// </summary>
        public int Insertar(DataRow Dr)
        {
            if (Dr != null)
            {
                return dalobj.Insert(Dr);
            }
            else return 0;

        }
        /// <summary>
        /// Same null rule as Insertar: a null row gives 0, and Id is passed through unchecked.
        /// </summary>
        public int Update(DataRow Dr, int Id)
        {
            if (Dr != null)
            {
                return dalobj.Update(Dr, Id);
            }
            else return 0;

        }

        /// <summary>
        /// Obtiene el objeto de entidad.
        /// </summary>
        /// <param name="id">Identificador.</param>
        public CLS_Paper_Info GetEntityObject(Int32 id)
        {
            try
            {
                return dalobj.GetEntityObject(id);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Metodo que genera reporte por campo de fecha
        /// </summary>
        /// <param name="Campo">campo de fecha por el cuel se generara el reporte</param>
        /// <param name="FechaInicial">fecha inicial</param>
        /// <param name="FechaFinal">fecha final</param>
        /// <returns></returns>
        public DataTable ReporteByFechaPaper(string Campo, string FechaInicial, string FechaFinal, string RFC, string UUID, string Numref, string TipoReporte)
        {
            // All the filters, including the dates, are passed on as strings exactly as received;
            // nothing is parsed or validated here.
            try
            {
                return dalobj.ReportePaper(Campo, FechaInicial, FechaFinal, RFC, UUID, Numref, TipoReporte);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Forwards the nine string filters in the same order to the data layer's method of the
        /// same name.
        /// </summary>
        public DataTable ReportePaper02(string FechaInicial, string FechaFinal, string Status, string Tipo, string CampoFecha, string Incluir, string Excluir, string Inter_Ini, string Inter_Fin)
        {
            try
            {
                return dalobj.ReportePaper02(FechaInicial, FechaFinal, Status, Tipo, CampoFecha, Incluir, Excluir, Inter_Ini, Inter_Fin);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Inserta o actualiza un red/Paper_info dependiendo del identificador.
        /// </summary>
        /// <param name="PaperInfo">Objeto a insertar/actualizar.</param>
        public int Save(CLS_Paper_Info PaperInfo)
        {
            try
            {
                if (PaperInfo != null)
                {

                    // The Id decides the operation: any positive Id updates, and 0 or a negative
                    // Id such as -1 inserts. The data layer's return value is passed back
                    // unchanged.
                    if (PaperInfo.Id > 0)
                        return dalobj.Update(PaperInfo);
                    else
                        return dalobj.Insert(PaperInfo);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }

            // Reached only when PaperInfo is null, because both non-null branches return.
            return 0;
        }
        /// <summary>
        /// Takes no arguments and returns the data layer's integer result directly.
        /// </summary>
        public int VaciarTemp()
        {
            try
            {
                return dalobj.VaciarTemp();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// This overload takes the two UUIDs and the two totals. The compiler picks it or the
        /// three-string overload below from the argument types.
        /// </summary>
        public int VerificarUUID(string DocCode, string CFDIUUID, string PAYMENTUUID, decimal CFDITotal, decimal PaymentTotal)
        {
            try
            {
                return dalobj.VerificarUUID(DocCode, CFDIUUID, PAYMENTUUID, CFDITotal, PaymentTotal);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }

        }
        /// <summary>
        /// The three-string overload, which works from registration numbers and a document code
        /// instead of UUIDs and totals.
        /// </summary>
        public int VerificarUUID(string CfdiNumRegistroSAP, string DocumentCode, string PaymentNumRegistroSAP)
        {
            try
            {
                return dalobj.VerificarUUID(CfdiNumRegistroSAP, DocumentCode, PaymentNumRegistroSAP);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        #endregion

        #region Metodos de ayuda Mover Archivos

        public void MoverArchivos(string OutputDirectory, string fullFileName,string Tipo)
        {
            string _FileName = string.Empty;
            string _Folder = string.Empty;
            string _Destination = string.Empty;
            try
            {
                // A null or empty path in either argument makes the method return without doing
                // anything or raising an error.
                if (!string.IsNullOrEmpty(OutputDirectory) && !string.IsNullOrEmpty(fullFileName))
                {

                    // Only backslashes are treated as separators, so "C:\in\a.xlsx" gives
                    // "a.xlsx", while a path written only with forward slashes is kept whole as
                    // the file name.
                    _FileName = fullFileName.Split('\\').Last();
                    // The folder is OutputDirectory/Tipo/year/month/day, and month and day are
                    // padded to two digits, so day 7 of month 3 gives the segments 03 and 07. A
                    // directory made only of spaces passes the first check but skips this one, so
                    // _Folder stays empty and creating the folder then fails.
                    if (OutputDirectory.Trim() != string.Empty)
                        _Folder = Path.Combine(OutputDirectory, string.Format("{0}/{1}/{2}/{3}", Tipo, DateTime.Today.Year.ToString(), DateTime.Today.Month.ToString().PadLeft(2, '0'), DateTime.Today.Day.ToString().PadLeft(2, '0')));

                    // The dated folder is created even when the source file turns out not to
                    // exist.
                    if (!Directory.Exists(_Folder))
                        Directory.CreateDirectory(_Folder);

                    _Destination = Path.Combine(_Folder, _FileName);

                    // If the source file is missing, nothing is moved and no error is raised.
                    if (File.Exists(fullFileName))
                    {
                        // File.Move fails when the destination already exists, so a same-named
                        // file from an earlier run in today's folder is deleted first and
                        // replaced.
                        if (File.Exists(_Destination))
                            File.Delete(_Destination);

                        File.Move(fullFileName, _Destination);
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure, including a folder or move error, comes back as one Exception whose
                // message starts with a fixed prefix followed by the original message.
                throw new Exception(string.Format("Copia de archivos,{0}", ex.Message));

            }
        }
        #endregion

        #region Metodos de ayuda dle Watcher

        /// <summary>
        /// Builds one log record from the arguments and saves it right away through dalbit.
        /// </summary>
        public void GuardarBitacora(string FileName, string FullName, string Origen, string Evento, string mensaje)
        {
            CLS_BitacoraInfo objBinfo = new CLS_BitacoraInfo();
            // The given name gets a fixed "Archivo " prefix, while FullFileName stores the full
            // path unchanged.
            objBinfo.FileName = string.Format("Archivo {0}", FileName);
            // Date drops the time of day, so both date fields store midnight of the current local
            // day.
            objBinfo.FechaImportacion = DateTime.Now.Date;
            objBinfo.FullFileName = FullName;
            objBinfo.Origen = Origen;
            objBinfo.FechaDeEvento = DateTime.Now.Date;
            // Reads the login from global state, so a user must already be set there before this
            // method is called.
            objBinfo.Usuario = EVRERA.GLOBAL.gUsuario.Login;
            objBinfo.Evento = Evento;
            objBinfo.Message = mensaje;
            // The Id returned by Save is stored on the local record only; the method itself
            // returns nothing.
            objBinfo.Id = dalbit.Save(objBinfo);
        }

        /// <summary>
        /// Success message for a load with no problems. The company name goes into both the
        /// greeting and the closing.
        /// </summary>
        public string GetEmailBodyPapertemplate01(string SucursalCompany)
        {
            StringBuilder Sb = new StringBuilder();
            Sb.AppendFormat("Estimado (a) {0},", SucursalCompany);
            Sb.AppendFormat("{0}", Environment.NewLine);

            Sb.Append("El archivo de carga masiva fue cargado exitosamente.");
            Sb.AppendFormat("{0}", Environment.NewLine);
            // The ###NomA### token is left in the text as it is; this method does not replace it.
            // This line also mixes an HTML break with the plain newlines used elsewhere.
            Sb.AppendFormat("{0}","Nombre del Archivo: ###NomA###. <br />");
            Sb.AppendFormat("{0}", Environment.NewLine);
            Sb.AppendFormat("{0}", Environment.NewLine);

            Sb.AppendFormat("{0}", "El archivo fue cargado sin novedades.");
            Sb.AppendFormat("{0}", Environment.NewLine);

            Sb.AppendFormat("{0}", Environment.NewLine);
            Sb.AppendFormat("{0}", Environment.NewLine);
            Sb.AppendFormat("Cordialmente, {0}", SucursalCompany);
            Sb.AppendFormat("{0}", Environment.NewLine);
            return Sb.ToString();
        }
        /// <summary>
        /// Takes no parameters and returns only the contact lines, separate from the template
        /// bodies.
        /// </summary>
        public string GetEmailBodyPaperContactos()
        {
            StringBuilder Sb = new StringBuilder();
            Sb.AppendFormat("{0}", "Teléfonos:");
            Sb.AppendFormat("{0}", Environment.NewLine);
            Sb.AppendFormat("{0}", "Monterrey: 81 5550 0001 y 81 5550 0002. <br />");
            Sb.AppendFormat("{0}", Environment.NewLine);
            Sb.AppendFormat("{0}", "DF y resto del país: 01 800 555 0000.");
            Sb.AppendFormat("{0}", Environment.NewLine);
            return Sb.ToString();
        }
        /// <summary>
        /// Success message for a load that had problems. The heading announcing them is followed
        /// only by blank lines and the closing; no list of problems is added here.
        /// </summary>
        public string GetEmailBodyPapertemplate02(string SucursalCompany)
        {
            StringBuilder Sb = new StringBuilder();
            Sb.AppendFormat("Estimado (a) {0},", SucursalCompany);
            Sb.AppendFormat("{0}", Environment.NewLine);

            Sb.Append("El archivo de carga masiva fue cargado exitosamente.");
            Sb.AppendFormat("{0}", Environment.NewLine);
            Sb.AppendFormat("{0}", Environment.NewLine);

            // Nothing from the load is inserted after this heading by this method.
            Sb.AppendFormat("{0}", "El archivo fue cargado con las siguientes novedades y errores:");
            Sb.AppendFormat("{0}", Environment.NewLine);

            Sb.AppendFormat("{0}", Environment.NewLine);
            Sb.AppendFormat("{0}", Environment.NewLine);
            Sb.AppendFormat("Cordialmente, {0}", SucursalCompany);
            Sb.AppendFormat("{0}", Environment.NewLine);
            return Sb.ToString();
        }
        /// <summary>
        /// Failure message whose heading announces a single error; the error text itself is not
        /// added here.
        /// </summary>
        public string GetEmailBodyPapertemplate03(string SucursalCompany)
        {
            StringBuilder Sb = new StringBuilder();
            Sb.AppendFormat("Estimado (a) {0},", SucursalCompany);
            Sb.AppendFormat("{0}", Environment.NewLine);

            Sb.Append("El archivo de carga masiva no fue cargado con éxito.");
            Sb.AppendFormat("{0}", Environment.NewLine);
            Sb.AppendFormat("{0}", Environment.NewLine);

            Sb.AppendFormat("{0}", "El archivo cargado tiene el siguiente error:");
            Sb.AppendFormat("{0}", Environment.NewLine);

            Sb.AppendFormat("{0}", Environment.NewLine);
            Sb.AppendFormat("{0}", Environment.NewLine);
            Sb.AppendFormat("Cordialmente, {0}", SucursalCompany);
            Sb.AppendFormat("{0}", Environment.NewLine);
            return Sb.ToString();
        }

        /// <summary>
        /// Failure message for a file name that breaks the single-underscore rule stated in the
        /// text.
        /// </summary>
        public string GetEmailBodyPapertemplate04(string SucursalCompany)
        {
            StringBuilder Sb = new StringBuilder();
            Sb.AppendFormat("Estimado (a) {0},", SucursalCompany);
            Sb.AppendFormat("{0}", Environment.NewLine);

            Sb.Append("El archivo de carga masiva no fue cargado con éxito.");
            Sb.AppendFormat("{0}", Environment.NewLine);
            Sb.AppendFormat("{0}", Environment.NewLine);

            Sb.AppendFormat("{0}", "El nombre del archivo tiene un error,  por favor agregue solo un guión bajo ( _ ) en el nombre del archivo.");
            Sb.AppendFormat("{0}", Environment.NewLine);

            Sb.AppendFormat("{0}", Environment.NewLine);
            Sb.AppendFormat("{0}", Environment.NewLine);
            Sb.AppendFormat("Cordialmente, {0}", SucursalCompany);
            Sb.AppendFormat("{0}", Environment.NewLine);
            return Sb.ToString();
        }

        /// <summary>
        /// Failure message for a file-name error, without the underscore instruction used in
        /// template 04.
        /// </summary>
        public string GetEmailBodyPapertemplate05(string SucursalCompany)
        {
            StringBuilder Sb = new StringBuilder();
            Sb.AppendFormat("Estimado (a) {0},", SucursalCompany);
            Sb.AppendFormat("{0}", Environment.NewLine);

            Sb.Append("El archivo de carga masiva no fue cargado con éxito.");
            Sb.AppendFormat("{0}", Environment.NewLine);
            Sb.AppendFormat("{0}", Environment.NewLine);

            Sb.AppendFormat("{0}", "El nombre del archivo tiene un error.");
            Sb.AppendFormat("{0}", Environment.NewLine);

            Sb.AppendFormat("{0}", Environment.NewLine);
            Sb.AppendFormat("{0}", Environment.NewLine);
            Sb.AppendFormat("Cordialmente, {0}", SucursalCompany);
            Sb.AppendFormat("{0}", Environment.NewLine);
            return Sb.ToString();
        }

        /// <summary>
        /// Failure message for a sender who is not authorized to do the bulk load.
        /// </summary>
        public string GetEmailBodyPapertemplate06(string SucursalCompany)
        {
            StringBuilder Sb = new StringBuilder();
            Sb.AppendFormat("Estimado (a) {0},", SucursalCompany);
            Sb.AppendFormat("{0}", Environment.NewLine);

            Sb.Append("El archivo de carga masiva no fue cargado con éxito.");
            Sb.AppendFormat("{0}", Environment.NewLine);
            Sb.AppendFormat("{0}", Environment.NewLine);

            // The ###EMAIL### token stays in the text as it is; this method does not fill it in.
            Sb.AppendFormat("{0}", "Esta persona no está autorizada para realizar carga masiva de Proveedores: ###EMAIL###. ");
            Sb.AppendFormat("{0}", Environment.NewLine);
            Sb.AppendFormat("{0}","Por favor verifique el nombre de la subcarpeta y/o envíe un mail a cargamasiva@empresa.example para solicitar el permiso de operación.");
            Sb.AppendFormat("{0}", Environment.NewLine);

            Sb.AppendFormat("{0}", Environment.NewLine);
            Sb.AppendFormat("{0}", Environment.NewLine);
            Sb.AppendFormat("Cordialmente, {0}", SucursalCompany);
            Sb.AppendFormat("{0}", Environment.NewLine);
            return Sb.ToString();
        }
        #endregion

        #region Metodo de ayuda para el Excel
        /// <summary>
        /// Forwards the file name and returns the data layer's DataSet, with the usual message-only
        /// rethrow.
        /// </summary>
        public DataSet CargarExcel(string FileName)
        {
            try
            {
                return dalobj.CargarExcel(FileName);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Forwards the path and returns the data layer's table, with the same message-only
        /// rethrow.
        /// </summary>
        public DataTable ConvertToDataTable(string path)
        {
            try
            {
                return dalobj.ConvertToDataTable(path);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        public DataTable GetTempletePaper(string BookNameTempletes)
        {
            try
            {
                return dalobj.GetTempletePaper(BookNameTempletes);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        public DataTable GetSAPbyIntervalosDocumentCode(string FechaInicial, string FechaFinal, string DocumentoCode)
        {
            try
            {
                return dalobj.GetSAPbyIntervalosDocumentCode(FechaInicial, FechaFinal, DocumentoCode);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Forwards the same three filters as GetSAPbyIntervalosDocumentCode and returns the data
        /// layer's integer result.
        /// </summary>
        public int EliminarSAPbyIntervalosDocumentCode(string FechaInicial, string FechaFinal, string DocumentoCode)
        {
            try
            {
                return dalobj.EliminarSAPbyIntervalosDocumentCode(FechaInicial, FechaFinal, DocumentoCode);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// The three methods from here to the end of the region have no try/catch, so data-layer
        /// exceptions keep their original type.
        /// </summary>
        public int CreateMaestraSAPIndex()
        {
            return dalobj.CreateMaestraSAPIndex();
        }
        public int VerificarDoctoPago39(string DoctoPago39)
        {
            return dalobj.VerificarDoctoPago39(DoctoPago39);
        }
        public DataTable SearchNumRegistroSAP(string NumRegistro, string Filtro)
        {
            return dalobj.SearchNumRegistroSAP(NumRegistro, Filtro);
        }
        #endregion

        #region Metodo cambiar a DBO
        /// <summary>
        /// The methods in this region pass straight through to the data layer, with no checks and
        /// no exception wrapping.
        /// </summary>
        public int Alter_UTILfn_Split()
        {
            return dalobj.Alter_UTILfn_Split();
        }
        public DataTable getSchemaDistinct()
        {
            return dalobj.getSchemaDistinct();
        }
        /// <summary>
        /// Both names are forwarded unchanged, with no check for null or empty values.
        /// </summary>
        public int Cambiar_A_dbo(string SchemaOld, string Tabla)
        {
            return dalobj.Cambiar_A_dbo(SchemaOld, Tabla);
        }

        #endregion

        #region plantilla eBook

        /// <summary>
        /// Builds a new collection on every call, so callers can change the result without
        /// affecting later calls.
        /// </summary>
        public CLS_Template_Field_Collection GetFieldCollectionStructure()
        {

            CLS_Template_Field_Collection fieldCollection = new CLS_Template_Field_Collection();
            CLS_Template_Fields field = new CLS_Template_Fields();


            // Every field follows one layout: Coord_X 5, Width 112, section 'E', and Coord_Y equal
            // to 20 times TabIndex. For example, TabIndex 14 gives Coord_Y 280. A new field should
            // keep this pattern, and it is added in TabIndex order.
            field = new CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 20;
            // In every field below, Description repeats FieldName and Documentation is empty.
            field.Description = "SerieSA";
            field.Documentation = string.Empty;
            field.FieldName = "SerieSA";
            field.FieldType = "varchar";
            field.Length = 2;
            field.Width = 112;
            field.SectionType = 'E';
            field.TabIndex = 1;
            fieldCollection.Add(field);


            field = new CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 40;
            field.Description = "FolioSA";
            field.Documentation = string.Empty;
            field.FieldName = "FolioSA";
            field.FieldType = "nvarchar";
            field.Length = 100;
            field.Width = 112;
            field.SectionType = 'E';
            field.TabIndex = 2;
            fieldCollection.Add(field);


            field = new CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 60;
            field.Description = "UUID";
            field.Documentation = string.Empty;
            field.FieldName = "UUID";
            field.FieldType = "varchar";
            // 36 is the length of a UUID string in its standard hyphenated form. PaymentUUID
            // further down uses the same length.
            field.Length = 36;
            field.Width = 112;
            field.SectionType = 'E';
            field.TabIndex = 3;
            fieldCollection.Add(field);


            field = new CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 80;
            field.Description = "FECHA";
            field.Documentation = string.Empty;
            field.FieldName = "FECHA";
            field.FieldType = "varchar";
            field.Length = 4;
            field.Width = 112;
            field.SectionType = 'E';
            field.TabIndex = 4;
            fieldCollection.Add(field);


            field = new CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 100;
            field.Description = "RazonSocial";
            field.Documentation = string.Empty;
            field.FieldName = "RazonSocial";
            field.FieldType = "varchar";
            field.Length = 60;
            field.Width = 112;
            field.SectionType = 'E';
            field.TabIndex = 5;
            fieldCollection.Add(field);


            field = new CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 120;
            field.Description = "RFC";
            field.Documentation = string.Empty;
            field.FieldName = "RFC";
            field.FieldType = "varchar";
            field.Length = 16;
            field.Width = 112;
            field.SectionType = 'E';
            field.TabIndex = 6;
            fieldCollection.Add(field);


            field = new CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 140;
            field.Description = "SF";
            field.Documentation = string.Empty;
            field.FieldName = "SF";
            field.FieldType = "varchar";
            field.Length = 14;
            field.Width = 112;
            field.SectionType = 'E';
            field.TabIndex = 7;
            fieldCollection.Add(field);


            field = new CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 160;
            field.Description = "FormaPago";
            field.Documentation = string.Empty;
            field.FieldName = "FormaPago";
            field.FieldType = "varchar";
            field.Length = 50;
            field.Width = 112;
            field.SectionType = 'E';
            field.TabIndex = 8;
            fieldCollection.Add(field);


            field = new CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 180;
            field.Description = "Condicionespago";
            field.Documentation = string.Empty;
            field.FieldName = "Condicionespago";
            field.FieldType = "varchar";
            field.Length = 16;
            field.Width = 112;
            field.SectionType = 'E';
            field.TabIndex = 9;
            fieldCollection.Add(field);


            field = new CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 200;
            field.Description = "NumProveedor";
            field.Documentation = string.Empty;
            field.FieldName = "NumProveedor";
            field.FieldType = "varchar";
            field.Length = 15;
            field.Width = 112;
            field.SectionType = 'E';
            field.TabIndex = 10;
            fieldCollection.Add(field);


            field = new CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 220;
            field.Description = "Referencia";
            field.Documentation = string.Empty;
            field.FieldName = "Referencia";
            field.FieldType = "varchar";
            field.Length = 50;
            field.Width = 112;
            field.SectionType = 'E';
            field.TabIndex = 11;
            fieldCollection.Add(field);


            field = new CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 240;
            field.Description = "ReferenciaD";
            field.Documentation = string.Empty;
            field.FieldName = "ReferenciaD";
            field.FieldType = "varchar";
            field.Length = 16;
            field.Width = 112;
            field.SectionType = 'E';
            field.TabIndex = 12;
            fieldCollection.Add(field);


            field = new CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 260;
            field.Description = "NumRegistroSAP";
            field.Documentation = string.Empty;
            field.FieldName = "NumRegistroSAP";
            field.FieldType = "varchar";
            field.Length = 16;
            field.Width = 112;
            field.SectionType = 'E';
            field.TabIndex = 13;
            fieldCollection.Add(field);

            field = new CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 280;
            field.Description = "DocumentoSAP";
            field.Documentation = string.Empty;
            field.FieldName = "DocumentoSAP";
            field.FieldType = "varchar";
            field.Length = 50;
            field.Width = 112;
            field.SectionType = 'E';
            field.TabIndex = 14;
            fieldCollection.Add(field);

            field = new CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 300;
            field.Description = "DocDate";
            field.Documentation = string.Empty;
            field.FieldName = "DocDate";
            field.FieldType = "datetime";
            field.Length = 19;
            field.Width = 112;
            field.SectionType = 'E';
            field.TabIndex = 15;
            fieldCollection.Add(field);


            field = new CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 320;
            field.Description = "Total";
            field.Documentation = string.Empty;
            field.FieldName = "Total";
            // Both numeric fields, Total and PaymentTotal, use the Length value 38.
            field.FieldType = "numeric";
            field.Length = 38;
            field.Width = 112;
            field.SectionType = 'E';
            field.TabIndex = 16;
            fieldCollection.Add(field);


            field = new CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 340;
            field.Description = "TotalUSD";
            field.Documentation = string.Empty;
            field.FieldName = "TotalUSD";
            field.FieldType = "datetime";
            field.Length = 9;
            field.Width = 112;
            field.SectionType = 'E';
            field.TabIndex = 17;
            fieldCollection.Add(field);

            field = new CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 360;
            field.Description = "PaymentUUID";
            field.Documentation = string.Empty;
            field.FieldName = "PaymentUUID";
            field.FieldType = "varchar";
            field.Length = 36;
            field.Width = 112;
            field.SectionType = 'E';
            field.TabIndex = 18;
            fieldCollection.Add(field);

            field = new CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 380;
            field.Description = "PaymentFecha";
            field.Documentation = string.Empty;
            field.FieldName = "PaymentFecha";
            field.FieldType = "datetime";
            field.Length = 19;
            field.Width = 112;
            field.SectionType = 'E';
            field.TabIndex = 19;
            fieldCollection.Add(field);


            field = new CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 400;
            field.Description = "PaymentRSocial";
            field.Documentation = string.Empty;
            field.FieldName = "PaymentRSocial";
            field.FieldType = "varchar";
            field.Length = 10;
            field.Width = 112;
            field.SectionType = 'E';
            field.TabIndex = 20;
            fieldCollection.Add(field);


            field = new CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 420;
            field.Description = "PaymentRFC";
            field.Documentation = string.Empty;
            field.FieldName = "PaymentRFC";
            field.FieldType = "nvarchar";
            field.Length = 10;
            field.Width = 112;
            field.SectionType = 'E';
            field.TabIndex = 21;
            fieldCollection.Add(field);

            field = new CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 440;
            field.Description = "PaymentTotal";
            field.Documentation = string.Empty;
            field.FieldName = "PaymentTotal";
            field.FieldType = "numeric";
            field.Length = 38;
            field.Width = 112;
            field.SectionType = 'E';
            field.TabIndex = 22;
            fieldCollection.Add(field);


            field = new CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 460;
            field.Description = "DocEntry";
            field.Documentation = string.Empty;
            field.FieldName = "DocEntry";
            field.FieldType = "varchar";
            field.Length = 50;
            field.Width = 112;
            field.SectionType = 'E';
            field.TabIndex = 23;
            fieldCollection.Add(field);


            field = new CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 480;
            field.Description = "DocNum";
            field.Documentation = string.Empty;
            field.FieldName = "DocNum";
            field.FieldType = "varchar";
            field.Length = 50;
            field.Width = 112;
            field.SectionType = 'E';
            field.TabIndex = 24;
            fieldCollection.Add(field);

            field = new CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 500;
            field.Description = "CreationDate";
            field.Documentation = string.Empty;
            field.FieldName = "CreationDate";
            field.FieldType = "datetime";
            field.Length = 19;
            field.Width = 112;
            field.SectionType = 'E';
            field.TabIndex = 25;
            fieldCollection.Add(field);


            field = new CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 520;
            field.Description = "UpdateDate";
            field.Documentation = string.Empty;
            field.FieldName = "UpdateDate";
            field.FieldType = "datetime";
            field.Length = 9;
            field.Width = 112;
            field.SectionType = 'E';
            field.TabIndex = 26;
            fieldCollection.Add(field);


            field = new CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 540;
            field.Description = "NumRegistroPrimario";
            field.Documentation = string.Empty;
            field.FieldName = "NumRegistroPrimario";
            field.FieldType = "varchar";
            field.Length = 10;
            field.Width = 112;
            field.SectionType = 'E';
            field.TabIndex = 27;
            fieldCollection.Add(field);


            field = new CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 560;
            field.Description = "NumRegistroAnterior";
            field.Documentation = string.Empty;
            field.FieldName = "NumRegistroAnterior";
            field.FieldType = "nvarchar";
            field.Length = 20;
            field.Width = 112;
            field.SectionType = 'E';
            field.TabIndex = 28;
            fieldCollection.Add(field);

            field = new CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 580;
            field.Description = "NumRegistroAnteriorTipo";
            field.Documentation = string.Empty;
            field.FieldName = "NumRegistroAnteriorTipo";
            field.FieldType = "varchar";
            field.Length = 4;
            field.Width = 112;
            field.SectionType = 'E';
            field.TabIndex = 29;
            fieldCollection.Add(field);


            field = new CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 600;
            field.Description = "NumRegistroSecundario";
            field.Documentation = string.Empty;
            field.FieldName = "NumRegistroSecundario";
            field.FieldType = "varchar";
            field.Length = 16;
            field.Width = 112;
            field.SectionType = 'E';
            field.TabIndex = 30;
            fieldCollection.Add(field);


            field = new CLS_Template_Fields();
            field.Coord_X = 5;
            field.Coord_Y = 620;
            field.Description = "NumRegistroSecundarioTipo";
            field.Documentation = string.Empty;
            field.FieldName = "NumRegistroSecundarioTipo";
            field.FieldType = "varchar";
            // The last field, TabIndex 31, with Coord_Y 620. It has by far the largest length in
            // the list.
            field.Length = 5000;
            field.Width = 112;
            field.SectionType = 'E';
            field.TabIndex = 31;
            fieldCollection.Add(field);
            // The returned collection holds 31 fields with TabIndex values 1 to 31 and no gaps.
            return fieldCollection;


        }
        /// <summary>
        /// Pairs a book record with a template record and hands both, plus the caller's assembly
        /// name, to CLS_BookStructure.
        /// </summary>
        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            // This local has the same name and value as the BookName constant and hides it inside
            // this method.
            string BookName = @"MaestraSAP";
            CLS_BookInfo book = new CLS_BookInfo();
            // Both the initial and the current folio start at 1.
            book.ActualFolio = 1;
            book.InitialFolio = 1;
            book.HeaderTableName = @"MaestraSAP";
            // Reads the login from global state, as GuardarBitacora does, so it must be set before
            // this method is called.
            book.LastUser = EVRERA.GLOBAL.gUsuario.Login;
            book.Name = @"MaestraSAP";
            book.Description = @"Formato de Maestra SAP";
            book.Status = CLS_BookInfo.eStatus.Available;
            CLS_Template template = new CLS_Template();
            template.Description = @"MaestraSAP";
            // The same text as TemplateVersion, written as a literal here.
            template.Version = @"4.2.1.6";
            // A new field collection is built for each book structure, so no field objects are
            // shared between results.
            template.Fields = GetFieldCollectionStructure();
            return new CLS_BookStructure(AssemblyName, book, BookName, template);

        }
        #endregion

        #endregion
    }



}
