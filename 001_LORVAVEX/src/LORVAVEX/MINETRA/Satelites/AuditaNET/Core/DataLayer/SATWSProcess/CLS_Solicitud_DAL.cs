/*
 * Stores and reads download requests kept in the book "SATWSSolicitud". Inserts and updates hand a
 * list of column/value pairs to Functions.InsertinBook and Functions.UpdateinBook. Reads resolve
 * the book's header table through CLS_MAESTRA, run SQL over it with SqlHelper, and map each
 * DataRow into CLS_SolicitudInfo or into the display-oriented CLS_SolicitudInfo02. Queue positions
 * in PrioridadEnCola are assigned and released by transactional T-SQL batches. The header table
 * name is cached in a field: the Get methods refresh it on every call, while the priority,
 * existence and result queries reuse whatever value is cached. Every method except the constructor
 * rethrows failures as a new Exception that keeps only the inner message behind a label prefix.
 */
using System;
using System.Collections.Generic;
using System.Data;

using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;

using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;

using LORVAVEX.PROCNASA.DataAccess;
using static LORVAVEX.PROCNASA.GLOBAL;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess
{
    internal class CLS_Solicitud_DAL
    {
        /// <summary>
        /// Book key used twice: to look up the physical header table and as the book passed to
        /// InsertinBook/UpdateinBook, so changing it redirects reads and writes together.
        /// </summary>
        public const string BookName = "SATWSSolicitud";

        /// <summary>
        /// Resolves book names to header table names, here and for the gBitacoraSAT lookup in
        /// GetResultBySolicitud. It stays null when the constructor finds no system connection
        /// string, and any method that calls it then fails with a wrapped exception.
        /// </summary>
        public CLS_MAESTRA MaestraDAL;

        /// <summary>
        /// Cached header table name. The constructor sets it, and each Get method overwrites it.
        /// SetPriority, RemovePriority, SolicitudExist and GetResultBySolicitud use it without
        /// refreshing, so they see the constructor's value or the value from the most recent Get
        /// call.
        /// </summary>
        private string HeaderTableName;

        /// <summary>
        /// Connection used by every query in this class except GetEntityObject(int, string), which
        /// takes its own. It can be reassigned after construction to point the same instance at
        /// another database.
        /// </summary>
        public string ConnectionString { get; set; }

        public CLS_Solicitud_DAL()
        {
            // Without a system connection string the constructor leaves all three members unset,
            // so CONFIG.SystemConnectionString must be filled before this class is created.
            if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
            {
                ConnectionString = CONFIG.SystemConnectionString;

                MaestraDAL = new CLS_MAESTRA();
                this.HeaderTableName = MaestraDAL.GetHeaderTableName(BookName);
            }
        } 

        #region "Cruds"
        /// <summary>
        /// Maps the request to 22 header columns and inserts one book record, returning whatever
        /// InsertinBook returns. Id (NUM_DOC) and PrioridadEnCola are not sent. Within this class,
        /// the priority changes only through SetPriority and RemovePriority.
        /// </summary>
        public int Insert(CLS_SolicitudInfo SolicitudInfo)
        {
            try
            {
                if (SolicitudInfo != null)
                {
                    List<CLS_FieldValues> HeaderFieldValues = new List<CLS_FieldValues>();

                    // Dates go out through DateTime.ToString() in the current culture and come
                    // back through DateTime.Parse in GetEntityObject. Both sides therefore depend
                    // on the same culture settings.
                    HeaderFieldValues.Add(new CLS_FieldValues("FechaSolicitud", SolicitudInfo.FechaSolicitud.ToString(), ModEnums.FieldType.DateTime));
                    HeaderFieldValues.Add(new CLS_FieldValues("FechaInicial", SolicitudInfo.FechaInicial.ToString(), ModEnums.FieldType.DateTime));
                    HeaderFieldValues.Add(new CLS_FieldValues("FechaFinal", SolicitudInfo.FechaFinal.ToString(), ModEnums.FieldType.DateTime));
                    HeaderFieldValues.Add(new CLS_FieldValues("RFCSolicitante", SolicitudInfo.RFCSolicitante, ModEnums.FieldType.String));
                    HeaderFieldValues.Add(new CLS_FieldValues("RFCEmisor", SolicitudInfo.RFCEmisor, ModEnums.FieldType.String));
                    HeaderFieldValues.Add(new CLS_FieldValues("RFCReceptor", SolicitudInfo.RFCReceptor, ModEnums.FieldType.String));
                    HeaderFieldValues.Add(new CLS_FieldValues("TipoSolicitud", SolicitudInfo.TipoSolicitud, ModEnums.FieldType.String));
                    HeaderFieldValues.Add(new CLS_FieldValues("IdSolicitud", SolicitudInfo.IdSolicitud, ModEnums.FieldType.String));
                    HeaderFieldValues.Add(new CLS_FieldValues("CodEstatus", SolicitudInfo.CodEstatus, ModEnums.FieldType.String));
                    HeaderFieldValues.Add(new CLS_FieldValues("Mensaje", SolicitudInfo.Mensaje, ModEnums.FieldType.String));
                    HeaderFieldValues.Add(new CLS_FieldValues("NumVerificaciones", SolicitudInfo.NumVerificaciones.ToString(), ModEnums.FieldType.Integer));
                    // The status enum is stored as its underlying integer. GetEntityObject reads
                    // the digits back with Enum.Parse, so renumbering enum members changes the
                    // meaning of stored rows.
                    HeaderFieldValues.Add(new CLS_FieldValues("EstatusAuditaNET", ((int)SolicitudInfo.EstatusAuditaNET).ToString(), ModEnums.FieldType.Integer));

                    // Booleans are stored as the integers 1 or 0. On read, Convert.ToBoolean turns
                    // any nonzero number back into true.
                    HeaderFieldValues.Add(new CLS_FieldValues("ImportClients", (SolicitudInfo.ImportClients ? 1 : 0).ToString(), ModEnums.FieldType.Integer));
                    HeaderFieldValues.Add(new CLS_FieldValues("ImportEmployes", (SolicitudInfo.ImportEmployes ? 1 : 0).ToString(), ModEnums.FieldType.Integer));
                    HeaderFieldValues.Add(new CLS_FieldValues("ImportProducts", (SolicitudInfo.ImportProducts ? 1 : 0).ToString(), ModEnums.FieldType.Integer));
                    HeaderFieldValues.Add(new CLS_FieldValues("ImportSuppliers", (SolicitudInfo.ImportSuppliers ? 1 : 0).ToString(), ModEnums.FieldType.Integer));
                    HeaderFieldValues.Add(new CLS_FieldValues("ImportEmployesProduct", (SolicitudInfo.ImportEmployesProduct ? 1 : 0).ToString(), ModEnums.FieldType.Integer));
                    HeaderFieldValues.Add(new CLS_FieldValues("ImportSuplierProduct", (SolicitudInfo.ImportSuplierProduct ? 1 : 0).ToString(), ModEnums.FieldType.Integer));
                    HeaderFieldValues.Add(new CLS_FieldValues("Overwrite", (SolicitudInfo.Overwrite ? 1 : 0).ToString(), ModEnums.FieldType.Integer));
                    HeaderFieldValues.Add(new CLS_FieldValues("KeepFiles", (SolicitudInfo.KeepFiles ? 1 : 0).ToString(), ModEnums.FieldType.Integer));
                    HeaderFieldValues.Add(new CLS_FieldValues("NumeroCFDIs", SolicitudInfo.NumeroCFDIs.ToString(), ModEnums.FieldType.Integer));
                    HeaderFieldValues.Add(new CLS_FieldValues("VerReporte", (SolicitudInfo.VerReporte ? 1 : 0).ToString(), ModEnums.FieldType.Integer));

                    // The null argument means only header fields are written and no detail rows.
                    // The connection is passed by name so it reaches the optional parameter.
                    return Functions.InsertinBook(BookName, HeaderFieldValues, null, _ConnectionString: ConnectionString);
                }
                else
                    throw new Exception("No se recibio parametro para agregar.");
            }
            catch (Exception ex)
            {
                // Only the message survives the wrap, so the original exception type and stack
                // trace are not available to callers. The null-argument case reads "Insert: No se
                // recibio parametro para agregar."
                throw new Exception(string.Format("Insert: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Writes the same 22 columns as Insert onto the record whose NUM_DOC equals
        /// SolicitudInfo.Id. Any column added here must also be added to Insert and to both row
        /// mappers to round-trip.
        /// </summary>
        public int Update(CLS_SolicitudInfo SolicitudInfo)
        {
            try
            {
                if (SolicitudInfo != null)
                {
                    List<CLS_FieldValues> HeaderFieldValues = new List<CLS_FieldValues>();

                    HeaderFieldValues.Add(new CLS_FieldValues("FechaSolicitud", SolicitudInfo.FechaSolicitud.ToString(), ModEnums.FieldType.DateTime));
                    HeaderFieldValues.Add(new CLS_FieldValues("FechaInicial", SolicitudInfo.FechaInicial.ToString(), ModEnums.FieldType.DateTime));
                    HeaderFieldValues.Add(new CLS_FieldValues("FechaFinal", SolicitudInfo.FechaFinal.ToString(), ModEnums.FieldType.DateTime));
                    HeaderFieldValues.Add(new CLS_FieldValues("RFCSolicitante", SolicitudInfo.RFCSolicitante, ModEnums.FieldType.String));
                    HeaderFieldValues.Add(new CLS_FieldValues("RFCEmisor", SolicitudInfo.RFCEmisor, ModEnums.FieldType.String));
                    HeaderFieldValues.Add(new CLS_FieldValues("RFCReceptor", SolicitudInfo.RFCReceptor, ModEnums.FieldType.String));
                    HeaderFieldValues.Add(new CLS_FieldValues("TipoSolicitud", SolicitudInfo.TipoSolicitud, ModEnums.FieldType.String));
                    HeaderFieldValues.Add(new CLS_FieldValues("IdSolicitud", SolicitudInfo.IdSolicitud, ModEnums.FieldType.String));
                    HeaderFieldValues.Add(new CLS_FieldValues("CodEstatus", SolicitudInfo.CodEstatus, ModEnums.FieldType.String));
                    HeaderFieldValues.Add(new CLS_FieldValues("Mensaje", SolicitudInfo.Mensaje, ModEnums.FieldType.String));
                    HeaderFieldValues.Add(new CLS_FieldValues("NumVerificaciones", SolicitudInfo.NumVerificaciones.ToString(), ModEnums.FieldType.Integer));
                    HeaderFieldValues.Add(new CLS_FieldValues("EstatusAuditaNET", ((int)SolicitudInfo.EstatusAuditaNET).ToString(), ModEnums.FieldType.Integer));

                    HeaderFieldValues.Add(new CLS_FieldValues("ImportClients", (SolicitudInfo.ImportClients ? 1 : 0).ToString(), ModEnums.FieldType.Integer));
                    HeaderFieldValues.Add(new CLS_FieldValues("ImportEmployes", (SolicitudInfo.ImportEmployes ? 1 : 0).ToString(), ModEnums.FieldType.Integer));
                    HeaderFieldValues.Add(new CLS_FieldValues("ImportProducts", (SolicitudInfo.ImportProducts ? 1 : 0).ToString(), ModEnums.FieldType.Integer));
                    HeaderFieldValues.Add(new CLS_FieldValues("ImportSuppliers", (SolicitudInfo.ImportSuppliers ? 1 : 0).ToString(), ModEnums.FieldType.Integer));
                    HeaderFieldValues.Add(new CLS_FieldValues("ImportEmployesProduct", (SolicitudInfo.ImportEmployesProduct ? 1 : 0).ToString(), ModEnums.FieldType.Integer));
                    HeaderFieldValues.Add(new CLS_FieldValues("ImportSuplierProduct", (SolicitudInfo.ImportSuplierProduct ? 1 : 0).ToString(), ModEnums.FieldType.Integer));
                    HeaderFieldValues.Add(new CLS_FieldValues("Overwrite", (SolicitudInfo.Overwrite ? 1 : 0).ToString(), ModEnums.FieldType.Integer));
                    HeaderFieldValues.Add(new CLS_FieldValues("KeepFiles", (SolicitudInfo.KeepFiles ? 1 : 0).ToString(), ModEnums.FieldType.Integer));
                    HeaderFieldValues.Add(new CLS_FieldValues("NumeroCFDIs", SolicitudInfo.NumeroCFDIs.ToString(), ModEnums.FieldType.Integer));
                    HeaderFieldValues.Add(new CLS_FieldValues("VerReporte", (SolicitudInfo.VerReporte ? 1 : 0).ToString(), ModEnums.FieldType.Integer));

                    // Every listed column is overwritten. A caller passing a partly filled object
                    // resets the missing values to their defaults, for example false flags, zero
                    // counts or DateTime.MinValue. The object should therefore come from
                    // GetEntityObject first.
                    return Functions.UpdateinBook(BookName, HeaderFieldValues, null, SolicitudInfo.Id, _ConnectionString: ConnectionString);
                }
                else
                    throw new Exception("No se recibio parametro para actualizar.");
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Insert: {0}", ex.Message));
            }
        }
        #endregion

        #region "Gets"
        /// <summary>
        /// Loads one request by NUM_DOC using the instance connection. If no row matches it throws
        /// ("Datatable vacio", wrapped), whereas the int overload returns null.
        /// </summary>
        public CLS_SolicitudInfo GetEntityObject(long Id)
        {
            try
            {
                // The table name is re-resolved on every call. As a side effect, later
                // SetPriority, RemovePriority or SolicitudExist calls use this fresh value.
                HeaderTableName = this.MaestraDAL.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // The numeric Id is formatted straight into the SQL text, so no quoting is
                    // needed.
                    string _QueryStr = string.Format("SELECT * FROM {0} WHERE NUM_DOC={1}", HeaderTableName, Id);

                    DataTable _DataTable = SqlHelper.ExecuteDatatable(_QueryStr, ConnectionString);

                    if ((_DataTable != null) && (_DataTable.Rows.Count > 0))
                    {
                        // Only the first returned row is mapped.
                        return GetEntityObject(_DataTable.Rows[0]);
                    }
                    else
                        throw new Exception("Datatable vacio");
                }
                else
                    throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjects: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Same lookup as the long overload, but the query runs against the supplied connection
        /// string and a missing row yields null instead of an exception. The table name still comes
        /// from MaestraDAL.
        /// </summary>
        public CLS_SolicitudInfo GetEntityObject(int num_doc, string _ConnectionStr)
        {
            try
            {
                HeaderTableName = this.MaestraDAL.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    string _Query = string.Format("SELECT * FROM {0} WHERE NUM_DOC = {1} ;", HeaderTableName, num_doc);

                    DataTable _DataTable = SqlHelper.ExecuteDatatable(_Query, _ConnectionStr);

                    if ((_DataTable != null) && (_DataTable.Rows.Count > 0))
                    {
                        return GetEntityObject(_DataTable.Rows[0]);
                    }
                    // Callers must check for null before using the result.
                    return null;
                }
                else
                    throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjects: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Copies one header row into CLS_SolicitudInfo. Each column is assigned only when it is
        /// not DBNull, so null columns keep the entity's defaults. The row must contain every
        /// column read here, including PrioridadEnCola. A missing column makes the indexer throw,
        /// and that error and any parse error are rethrown with the "GetEntityObjects:" prefix.
        /// </summary>
        public CLS_SolicitudInfo GetEntityObject(DataRow Row)
        {
            try
            {
                if (Row != null)
                {
                    CLS_SolicitudInfo SolicitudInfo = new CLS_SolicitudInfo();

                    // The value goes through its string form before int.Parse, so NUM_DOC values
                    // beyond the int range throw an OverflowException, which is then wrapped.
                    if (Row["NUM_DOC"] != DBNull.Value) SolicitudInfo.Id = int.Parse(Row["NUM_DOC"].ToString());
                    if (Row["FechaSolicitud"] != DBNull.Value) SolicitudInfo.FechaSolicitud = DateTime.Parse(Row["FechaSolicitud"].ToString());
                    if (Row["FechaInicial"] != DBNull.Value) SolicitudInfo.FechaInicial = DateTime.Parse(Row["FechaInicial"].ToString());
                    if (Row["FechaFinal"] != DBNull.Value) SolicitudInfo.FechaFinal = DateTime.Parse(Row["FechaFinal"].ToString());
                    if (Row["RFCSolicitante"] != DBNull.Value) SolicitudInfo.RFCSolicitante = Row["RFCSolicitante"].ToString();
                    if (Row["RFCEmisor"] != DBNull.Value) SolicitudInfo.RFCEmisor = Row["RFCEmisor"].ToString();
                    if (Row["RFCReceptor"] != DBNull.Value) SolicitudInfo.RFCReceptor = Row["RFCReceptor"].ToString();
                    if (Row["TipoSolicitud"] != DBNull.Value) SolicitudInfo.TipoSolicitud = Row["TipoSolicitud"].ToString();
                    if (Row["IdSolicitud"] != DBNull.Value) SolicitudInfo.IdSolicitud = Row["IdSolicitud"].ToString();
                    if (Row["CodEstatus"] != DBNull.Value) SolicitudInfo.CodEstatus = Row["CodEstatus"].ToString();
                    if (Row["Mensaje"] != DBNull.Value) SolicitudInfo.Mensaje = Row["Mensaje"].ToString();
                    if (Row["NumVerificaciones"] != DBNull.Value) SolicitudInfo.NumVerificaciones = int.Parse(Row["NumVerificaciones"].ToString());

                    if (Row["EstatusAuditaNET"] != DBNull.Value)
                    {
                        // Enum.Parse accepts numeric text even when no member has that value. For
                        // such a number, Enum.GetName returns null and the description ends up
                        // null.
                        SolicitudInfo.EstatusAuditaNET = (CLS_SolicitudInfo.Estatus)Enum.Parse(typeof(CLS_SolicitudInfo.Estatus), Row["EstatusAuditaNET"].ToString());
                        SolicitudInfo.DescEstatusAuditaNET = Enum.GetName(typeof(CLS_SolicitudInfo.Estatus), SolicitudInfo.EstatusAuditaNET);
                        // Only for EsperaDescarga is the queue position appended to the text. For
                        // example, a PrioridadEnCola of 3 gives "EsperaDescarga[3]".
                        if (SolicitudInfo.EstatusAuditaNET == CLS_SolicitudInfo.Estatus.EsperaDescarga)
                        {
                            if (Row["PrioridadEnCola"] != DBNull.Value)
                                SolicitudInfo.DescEstatusAuditaNET += string.Format("[{0}]", Row["PrioridadEnCola"].ToString());
                        }
                    }
                    // The numeric priority is read regardless of status, so it is filled even when
                    // the description carries no bracketed position.
                    if (Row["PrioridadEnCola"] != DBNull.Value)
                        SolicitudInfo.PrioridadEnCola = int.Parse(Row["PrioridadEnCola"].ToString());

                    // Convert.ToBoolean on a boxed number gives false for 0 and true otherwise. A
                    // string value would have to read "True" or "False".
                    if (Row["ImportClients"] != DBNull.Value) SolicitudInfo.ImportClients = Convert.ToBoolean(Row["ImportClients"]);
                    if (Row["ImportEmployes"] != DBNull.Value) SolicitudInfo.ImportEmployes = Convert.ToBoolean(Row["ImportEmployes"]);
                    if (Row["ImportProducts"] != DBNull.Value) SolicitudInfo.ImportProducts = Convert.ToBoolean(Row["ImportProducts"]);
                    if (Row["ImportSuppliers"] != DBNull.Value) SolicitudInfo.ImportSuppliers = Convert.ToBoolean(Row["ImportSuppliers"]);
                    if (Row["ImportEmployesProduct"] != DBNull.Value) SolicitudInfo.ImportEmployesProduct = Convert.ToBoolean(Row["ImportEmployesProduct"]);
                    if (Row["ImportSuplierProduct"] != DBNull.Value) SolicitudInfo.ImportSuplierProduct = Convert.ToBoolean(Row["ImportSuplierProduct"]);
                    if (Row["Overwrite"] != DBNull.Value) SolicitudInfo.Overwrite = Convert.ToBoolean(Row["Overwrite"]);
                    if (Row["KeepFiles"] != DBNull.Value) SolicitudInfo.KeepFiles = Convert.ToBoolean(Row["KeepFiles"]);

                    if (Row["NumeroCFDIs"] != DBNull.Value) SolicitudInfo.NumeroCFDIs = int.Parse(Row["NumeroCFDIs"].ToString());
                    if (Row["VerReporte"] != DBNull.Value) SolicitudInfo.VerReporte = Convert.ToBoolean(Row["VerReporte"]);

                    return SolicitudInfo;
                }
                else
                    throw new Exception("No se recibio renglon para iniciar objecto");
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjects: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Same row mapping as GetEntityObject, but into CLS_SolicitudInfo02, with three extra
        /// display fields derived from the row: TipoComprobanteSolicitud, EstatusGeneral and
        /// ColorStatus.
        /// </summary>
        public CLS_SolicitudInfo02 GetEntityObject02(DataRow Row)
        {
            try
            {
                if (Row != null)
                {
                    CLS_SolicitudInfo02 SolicitudInfo = new CLS_SolicitudInfo02();

                    if (Row["NUM_DOC"] != DBNull.Value) SolicitudInfo.Id = int.Parse(Row["NUM_DOC"].ToString());
                    if (Row["FechaSolicitud"] != DBNull.Value) SolicitudInfo.FechaSolicitud = DateTime.Parse(Row["FechaSolicitud"].ToString());
                    if (Row["FechaInicial"] != DBNull.Value) SolicitudInfo.FechaInicial = DateTime.Parse(Row["FechaInicial"].ToString());
                    if (Row["FechaFinal"] != DBNull.Value) SolicitudInfo.FechaFinal = DateTime.Parse(Row["FechaFinal"].ToString());
                    if (Row["RFCSolicitante"] != DBNull.Value) SolicitudInfo.RFCSolicitante = Row["RFCSolicitante"].ToString();
                   
                    // A non-null RFCEmisor marks the request "Emitidos". The receptor check below
                    // runs afterwards, so a row with both RFCs ends as "Recibidos", and a row with
                    // neither keeps the default.
                    if (Row["RFCEmisor"] != DBNull.Value) { SolicitudInfo.RFCEmisor = Row["RFCEmisor"].ToString(); SolicitudInfo.TipoComprobanteSolicitud = "Emitidos"; }
                    if (Row["RFCReceptor"] != DBNull.Value) { SolicitudInfo.RFCReceptor = Row["RFCReceptor"].ToString(); SolicitudInfo.TipoComprobanteSolicitud = "Recibidos"; }

                    if (Row["TipoSolicitud"] != DBNull.Value) SolicitudInfo.TipoSolicitud = Row["TipoSolicitud"].ToString();
                    if (Row["IdSolicitud"] != DBNull.Value) SolicitudInfo.IdSolicitud = Row["IdSolicitud"].ToString();
                    if (Row["CodEstatus"] != DBNull.Value) SolicitudInfo.CodEstatus = Row["CodEstatus"].ToString();
                    if (Row["Mensaje"] != DBNull.Value) SolicitudInfo.Mensaje = Row["Mensaje"].ToString();
                    if (Row["NumVerificaciones"] != DBNull.Value) SolicitudInfo.NumVerificaciones = int.Parse(Row["NumVerificaciones"].ToString());

                    // The raw status number picks a display group before the enum is parsed. The
                    // cases cover every value from 0 through 21.
                    if (Row["EstatusAuditaNET"] != DBNull.Value)
                    {
                        // Groups by number: 0–2 give "A) Solicitudes Enviadas"/WHITE; 3, 7–10,
                        // 15–17 and 20 give "B) En Proceso"/YELLOW; 11 and 19 give "C)
                        // Finalizado"/GREEN; 4–6, 12–14, 18 and 21 give "D) Con Errores"/RED. For
                        // example, 15 gives B/YELLOW. Numbers outside 0–21 leave both fields
                        // unchanged. Non-numeric text throws in Convert.ToInt32.
                        switch (Convert.ToInt32(Row["EstatusAuditaNET"].ToString()))
                        {
                            case 0:
                                SolicitudInfo.EstatusGeneral = "A) Solicitudes Enviadas";
                                SolicitudInfo.ColorStatus = "WHITE";
                                break;
                            case 1:
                                SolicitudInfo.EstatusGeneral = "A) Solicitudes Enviadas";
                                SolicitudInfo.ColorStatus = "WHITE";
                                break;
                            case 2:
                                SolicitudInfo.EstatusGeneral = "A) Solicitudes Enviadas";
                                SolicitudInfo.ColorStatus = "WHITE";
                                break;
                            case 3:
                                SolicitudInfo.EstatusGeneral = "B) En Proceso";
                                SolicitudInfo.ColorStatus = "YELLOW";
                                break;
                            case 20:
                                SolicitudInfo.EstatusGeneral = "B) En Proceso";
                                SolicitudInfo.ColorStatus = "YELLOW";
                                break;
                            case 10:
                                SolicitudInfo.EstatusGeneral = "B) En Proceso";
                                SolicitudInfo.ColorStatus = "YELLOW";
                                break;
                            case 7:
                                SolicitudInfo.EstatusGeneral = "B) En Proceso";
                                SolicitudInfo.ColorStatus = "YELLOW";
                                break;
                            case 8:
                                SolicitudInfo.EstatusGeneral = "B) En Proceso";
                                SolicitudInfo.ColorStatus = "YELLOW";
                                break;
                            case 9:
                                SolicitudInfo.EstatusGeneral = "B) En Proceso";
                                SolicitudInfo.ColorStatus = "YELLOW";
                                break;
                            case 15:
                                SolicitudInfo.EstatusGeneral = "B) En Proceso";
                                SolicitudInfo.ColorStatus = "YELLOW";
                                break;
                            case 17:
                                SolicitudInfo.EstatusGeneral = "B) En Proceso";
                                SolicitudInfo.ColorStatus = "YELLOW";
                                break;
                            case 16:
                                SolicitudInfo.EstatusGeneral = "B) En Proceso";
                                SolicitudInfo.ColorStatus = "YELLOW";
                                break;
                            case 11:
                                SolicitudInfo.EstatusGeneral = "C) Finalizado";
                                SolicitudInfo.ColorStatus = "GREEN";
                                break;
                            case 19:
                                SolicitudInfo.EstatusGeneral = "C) Finalizado";
                                SolicitudInfo.ColorStatus = "GREEN";
                                break;
                            case 4:
                                SolicitudInfo.EstatusGeneral = "D) Con Errores";
                                SolicitudInfo.ColorStatus = "RED";
                                break;
                            case 5:
                                SolicitudInfo.EstatusGeneral = "D) Con Errores";
                                SolicitudInfo.ColorStatus = "RED";
                                break;
                            case 6:
                                SolicitudInfo.EstatusGeneral = "D) Con Errores";
                                SolicitudInfo.ColorStatus = "RED";
                                break;
                            case 12:
                                SolicitudInfo.EstatusGeneral = "D) Con Errores";
                                SolicitudInfo.ColorStatus = "RED";
                                break;
                            case 13:
                                SolicitudInfo.EstatusGeneral = "D) Con Errores";
                                SolicitudInfo.ColorStatus = "RED";
                                break;
                            case 14:
                                SolicitudInfo.EstatusGeneral = "D) Con Errores";
                                SolicitudInfo.ColorStatus = "RED";
                                break;
                            case 18:
                                SolicitudInfo.EstatusGeneral = "D) Con Errores";
                                SolicitudInfo.ColorStatus = "RED";
                                break;
                            case 21:
                                SolicitudInfo.EstatusGeneral = "D) Con Errores";
                                SolicitudInfo.ColorStatus = "RED";
                                break;
                        }

                        // The grouping above uses bare numbers, so a new Estatus member gets no
                        // group or color until a case is added for its value.
                        SolicitudInfo.EstatusAuditaNET = (CLS_SolicitudInfo02.Estatus)Enum.Parse(typeof(CLS_SolicitudInfo02.Estatus), Row["EstatusAuditaNET"].ToString());                 
						
                        SolicitudInfo.DescEstatusAuditaNET = Enum.GetName(typeof(CLS_SolicitudInfo02.Estatus), SolicitudInfo.EstatusAuditaNET);
                        if (SolicitudInfo.EstatusAuditaNET == CLS_SolicitudInfo02.Estatus.EsperaDescarga)
                        {
                            if (Row["PrioridadEnCola"] != DBNull.Value)
                                SolicitudInfo.DescEstatusAuditaNET += string.Format("[{0}]", Row["PrioridadEnCola"].ToString());
                        }
                    }
					
                    // As in GetEntityObject, the numeric priority is set independently of the
                    // status.
                    if (Row["PrioridadEnCola"] != DBNull.Value)
                        SolicitudInfo.PrioridadEnCola = int.Parse(Row["PrioridadEnCola"].ToString());

                    if (Row["ImportClients"] != DBNull.Value) SolicitudInfo.ImportClients = Convert.ToBoolean(Row["ImportClients"]);
                    if (Row["ImportEmployes"] != DBNull.Value) SolicitudInfo.ImportEmployes = Convert.ToBoolean(Row["ImportEmployes"]);
                    if (Row["ImportProducts"] != DBNull.Value) SolicitudInfo.ImportProducts = Convert.ToBoolean(Row["ImportProducts"]);
                    if (Row["ImportSuppliers"] != DBNull.Value) SolicitudInfo.ImportSuppliers = Convert.ToBoolean(Row["ImportSuppliers"]);
                    if (Row["ImportEmployesProduct"] != DBNull.Value) SolicitudInfo.ImportEmployesProduct = Convert.ToBoolean(Row["ImportEmployesProduct"]);
                    if (Row["ImportSuplierProduct"] != DBNull.Value) SolicitudInfo.ImportSuplierProduct = Convert.ToBoolean(Row["ImportSuplierProduct"]);
                    if (Row["Overwrite"] != DBNull.Value) SolicitudInfo.Overwrite = Convert.ToBoolean(Row["Overwrite"]);
                    if (Row["KeepFiles"] != DBNull.Value) SolicitudInfo.KeepFiles = Convert.ToBoolean(Row["KeepFiles"]);

                    if (Row["NumeroCFDIs"] != DBNull.Value) SolicitudInfo.NumeroCFDIs = int.Parse(Row["NumeroCFDIs"].ToString());
                    if (Row["VerReporte"] != DBNull.Value) SolicitudInfo.VerReporte = Convert.ToBoolean(Row["VerReporte"]);

                    return SolicitudInfo;
                }
                else
                    throw new Exception("No se recibio renglon para iniciar objecto");
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjects: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Returns every request whose status is in the given list, mapped through GetEntityObject.
        /// An empty array applies no status filter and returns all rows with NUM_DOC greater than
        /// 0. A null array fails in the loop and is rethrown wrapped.
        /// </summary>
        public List<CLS_SolicitudInfo> GetEntityObjectByEstatus(int[] Estatus)
        {
            try
            {
                HeaderTableName = this.MaestraDAL.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    List<CLS_SolicitudInfo> _SolicitudList = new List<CLS_SolicitudInfo>();

                    string _QueryStr = string.Format("SELECT * FROM {0} WHERE NUM_DOC>0 ", HeaderTableName);

                    string _Query = string.Empty;
                    // The first term gets an empty connector and later terms get "OR". For
                    // example, {1, 3} yields " <status>=1  OR <status>=3 ", where <status> is the
                    // EstatusAuditaNETStr column.
                    foreach (int _Estatus in Estatus)
                        _Query += string.Format(" {2} {0}={1} ", CLS_SolicitudInfo.EstatusAuditaNETStr, _Estatus, (string.IsNullOrEmpty(_Query) ? string.Empty : "OR"));

                    // The OR terms are added in parentheses so they do not bind with the NUM_DOC>0
                    // condition.
                    if (!string.IsNullOrEmpty(_Query))
                        _QueryStr += string.Format("AND ({0})", _Query);

                    DataTable _DataTable = SqlHelper.ExecuteDatatable(_QueryStr, ConnectionString);

                    // A null result produces an empty list instead of an error.
                    if (_DataTable != null)
                    {
                        foreach (DataRow _Row in _DataTable.Rows)
                            _SolicitudList.Add(GetEntityObject(_Row));
                    }

                    return _SolicitudList;
                }
                else
                    throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjectByEstatus: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Same status filter as GetEntityObjectByEstatus, but each row goes through
        /// GetEntityObject02, so the results carry the display group and color.
        /// </summary>
        public List<CLS_SolicitudInfo02> GetEntityObjectByEstatus02(int[] Estatus)
        {
            try
            {
                HeaderTableName = this.MaestraDAL.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    List<CLS_SolicitudInfo02> _SolicitudList = new List<CLS_SolicitudInfo02>();

                    string _QueryStr = string.Format("SELECT * FROM {0} WHERE NUM_DOC>0 ", HeaderTableName);

                    string _Query = string.Empty;
                    foreach (int _Estatus in Estatus)
                        _Query += string.Format(" {2} {0}={1} ", CLS_SolicitudInfo.EstatusAuditaNETStr, _Estatus, (string.IsNullOrEmpty(_Query) ? string.Empty : "OR"));

                    if (!string.IsNullOrEmpty(_Query))
                        _QueryStr += string.Format("AND ({0})", _Query);

                    DataTable _DataTable = SqlHelper.ExecuteDatatable(_QueryStr, ConnectionString);

                    if (_DataTable != null)
                    {
                        foreach (DataRow _Row in _DataTable.Rows)
                            _SolicitudList.Add(GetEntityObject02(_Row));
                    }

                    return _SolicitudList;
                }
                else
                    throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjectByEstatus: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Returns the requests whose FechaSolicitudStr column lies between the two instants, with
        /// both ends included. The "s" format drops fractional seconds, and an _end at 00:00:00
        /// excludes anything later that same day.
        /// </summary>
        public List<CLS_SolicitudInfo> GetEntityObjectByRank(DateTime _start, DateTime _end)
        {
            try
            {
                HeaderTableName = this.MaestraDAL.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    List<CLS_SolicitudInfo> _SolicitudList = new List<CLS_SolicitudInfo>();
                    string _QueryStr = string.Format("SELECT * FROM {0} WHERE NUM_DOC>0 AND {1}>='{2}' AND {1}<='{3}'", HeaderTableName, CLS_SolicitudInfo.FechaSolicitudStr, _start.ToString("s"), _end.ToString("s"));

                    DataTable _DataTable = SqlHelper.ExecuteDatatable(_QueryStr, ConnectionString);

                    if (_DataTable != null)
                    {
                        foreach (DataRow _Row in _DataTable.Rows)
                            _SolicitudList.Add(GetEntityObject(_Row));
                    }

                    return _SolicitudList;
                }
                else
                    throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjectByEstatus: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Puts a request at the back of the queue in one transactional batch. It sets the
        /// request's priority to the table's largest PrioridadEnCola plus one, stores its current
        /// EstatusAuditaNET, then selects the new priority and returns it. For example, with a
        /// maximum of 4 the request gets 5 and 5 is returned. The method uses the cached
        /// HeaderTableName.
        /// </summary>
        public int SetPriority(CLS_SolicitudInfo _SolicitudInfo)
        {
            try
            {
                string _QueryStr = string.Empty;
                _QueryStr += string.Format("BEGIN TRY {0}", "\n");
                _QueryStr += string.Format("  BEGIN TRANSACTION {0}", "\n");
                // MAX runs over the whole table, not filtered by status, and includes the row
                // being updated. If every priority is NULL, NULL+1 stays NULL and the method
                // returns 0.
                _QueryStr += string.Format("      UPDATE {0} SET {1}=(SELECT MAX({1})+1 FROM {0}), {2}={3} WHERE NUM_DOC={4} {5}", HeaderTableName, CLS_SolicitudInfo.PrioridadEnColaStr, CLS_SolicitudInfo.EstatusAuditaNETStr, (int)_SolicitudInfo.EstatusAuditaNET, _SolicitudInfo.Id, "\n");
                _QueryStr += string.Format("      SELECT {1} FROM {0} WHERE NUM_DOC={2} {3}", HeaderTableName, CLS_SolicitudInfo.PrioridadEnColaStr, _SolicitudInfo.Id, "\n");
                _QueryStr += string.Format("  COMMIT TRANSACTION {0}", "\n");
                _QueryStr += string.Format("END TRY {0}", "\n");
                _QueryStr += string.Format("BEGIN CATCH {0}", "\n");
                // The CATCH block rolls back without re-raising, so a failed batch produces no
                // result set and no client-side error. The method then returns 0 instead of
                // throwing.
                _QueryStr += string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n");
                _QueryStr += string.Format("END CATCH {0}", "\n");

                DataTable _DataTable = SqlHelper.ExecuteDatatable(_QueryStr, ConnectionString);

                if (_DataTable == null) return 0;

                if (_DataTable.Rows.Count == 0) return 0;

                // The value is read from the first column of the first row. Zero means no priority
                // was obtained.
                return _DataTable.Rows[0][0] == DBNull.Value ? 0 : Convert.ToInt32(_DataTable.Rows[0][0]);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("UpdateAllPriority: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Takes a request out of the queue by setting its priority to 0. It then moves every row
        /// whose status is EsperaDescarga or Descargando down by one, not only the rows behind the
        /// removed position. For example, queued priorities 2, 3 and 5 become 1, 2 and 4.
        /// </summary>
        public void RemovePriority(int Num_Doc)
        {
            try
            {
                string _QueryStr = string.Empty;
                _QueryStr += string.Format("BEGIN TRY {0}", "\n");
                _QueryStr += string.Format("  BEGIN TRANSACTION {0}", "\n");
                _QueryStr += string.Format("      UPDATE {0} SET {1}=0 WHERE NUM_DOC={2} {3}", HeaderTableName, CLS_SolicitudInfo.PrioridadEnColaStr, Num_Doc, "\n");
                _QueryStr += string.Format("      UPDATE {0} SET {1}={1}-1 WHERE {2} = {3} OR {2} = {4} {5}", HeaderTableName, CLS_SolicitudInfo.PrioridadEnColaStr, CLS_SolicitudInfo.EstatusAuditaNETStr, (int)CLS_SolicitudInfo.Estatus.EsperaDescarga, (int)CLS_SolicitudInfo.Estatus.Descargando, "\n");
                _QueryStr += string.Format("  COMMIT TRANSACTION {0}", "\n");
                _QueryStr += string.Format("END TRY {0}", "\n");
                _QueryStr += string.Format("BEGIN CATCH {0}", "\n");
                _QueryStr += string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n");
                _QueryStr += string.Format("END CATCH {0}", "\n");

                // No result is read back, and errors inside the batch are absorbed by its CATCH
                // block.
                SqlHelper.ExecuteNonQuery(_QueryStr, ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("RemovePriority: {0}", ex.Message));
            }
        }
        #endregion

        /// <summary>
        /// Builds the per-file result table for one request. The request header is joined with its
        /// log rows in gBitacoraSAT, and the log rows are outer-joined with gMaestraSAT, so the
        /// M-side columns can be null for files without a maestra match. The raw DataTable is
        /// returned, with column aliases taken from CLS_DAL_Constants.
        /// </summary>
        public DataTable GetResultBySolicitud(CLS_SolicitudInfo WSSolicitudInfo)
        {
            try
            {
                // The book name resolves to "gBitacoraSAT". If that book has no header table, the
                // method stops before building any SQL.
                string _bitacoraCFDHistory = this.MaestraDAL.GetHeaderTableName(string.Format("{0}SAT", "gBitacora"));
                if (string.IsNullOrEmpty(_bitacoraCFDHistory)) throw new Exception("No existe el book  gBitacoraSAT");

                string _QueryStr = string.Empty;

                // The UUID falls back to the first 36 characters of the log's file name when no
                // maestra row matched. The downloaded column ({22}) is the literal 1 for every
                // row. The imported column is 1 only when the log message equals 'OK'. The raw
                // message is also returned under the result alias.
                _QueryStr += string.Format("SELECT ISNULL(M.{0},SUBSTRING(B.{28},1,36)) as [{1}],M.{2} as [{3}],M.{4} as [{5}],M.{6} as [{7}],M.{8} as [{9}],M.{10} as [{11}],M.{12} as [{13}],M.{14} as [{15}],M.{16} as [{17}],M.{18} as [{19}],M.{20} as [{21}],{22} as [{23}],{24} as [{25}],B.{26} as [{27}] ", CLS_DAL_Constants.UUIDSATStr, CLS_DAL_Constants.UUIDStr, CLS_DAL_Constants.RFCEmisorSATStr, CLS_DAL_Constants.RFCEmisorStr, CLS_DAL_Constants.RazonSocialEmisorSATStr, CLS_DAL_Constants.RazonSocialEmisorStr, CLS_DAL_Constants.RFCReceptorSATStr, CLS_DAL_Constants.RFCReceptorStr, CLS_DAL_Constants.RazonSocialReceptorSATStr, CLS_DAL_Constants.RazonSocialReceptorStr, CLS_DAL_Constants.FechaFacturacionSATStr, CLS_DAL_Constants.FechaEmisionStr, CLS_DAL_Constants.FechaTimbradoSATStr, CLS_DAL_Constants.FechaTimbradoStr, CLS_DAL_Constants.TotalSATStr, CLS_DAL_Constants.TotalStr, CLS_DAL_Constants.OrigenSATStr, CLS_DAL_Constants.OrigenStr, CLS_DAL_Constants.TipoComprobanteSATStr, CLS_DAL_Constants.TipoComprobanteStr, CLS_DAL_Constants.CanceladoSATStr, CLS_DAL_Constants.EstadoStr, 1, CLS_DAL_Constants.DescargadoStr, string.Format("case when B.{0} = 'OK' then 1 else 0 end ", CLS_DAL_Constants.MessageSATStr), CLS_DAL_Constants.ImportadoStr, CLS_DAL_Constants.MessageSATStr, CLS_DAL_Constants.ResultadoStr, CLS_DAL_Constants.FileNameSATStr);
                // gMaestraSAT is used as a literal table name, unlike the other two tables, which
                // come from book lookups. Log rows attach to the request through their request-id
                // column matching S.NUM_DOC.
                _QueryStr += string.Format("FROM {0} S INNER JOIN {1} B ON S.{3} = {4} LEFT OUTER JOIN {2} M ON B.{5} = M.{6} ", HeaderTableName, _bitacoraCFDHistory, "gMaestraSAT", CLS_DAL_Constants.NUM_DOC, CLS_DAL_Constants.SolicitudIdSATStr, CLS_DAL_Constants.IdgMaestraSATStr, CLS_DAL_Constants.Num_doc);
                // Limits the output to log rows of the given request's NUM_DOC.
                _QueryStr += string.Format("WHERE S.NUM_DOC={0}", WSSolicitudInfo.Id);

                return SqlHelper.ExecuteDatatable(_QueryStr, ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetResultBySolicitud: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Looks for a request equal to the given one that is Descargando, Descargada, Nueva or
        /// Terminada. It returns that request's NUM_DOC, or 0 when none exists. Empty RFC, type and
        /// requester values are left out of the filter and so match anything.
        /// </summary>
        public int SolicitudExist(CLS_SolicitudInfo SolicitudInfo)
        {
            try
            {
                string _QueryStr = string.Format("SELECT NUM_DOC FROM {0} WHERE NUM_DOC>0", HeaderTableName);

                string _Query = string.Empty;
                // The four status tests share one parenthesized OR group, opened here and closed
                // after Terminada, so the later ANDs apply to the whole group.
                _Query += string.Format(" AND ({0}={1}", CLS_SolicitudInfo.EstatusAuditaNETStr, (int)CLS_SolicitudInfo.Estatus.Descargando);
                _Query += string.Format(" OR {0}={1}", CLS_SolicitudInfo.EstatusAuditaNETStr, (int)CLS_SolicitudInfo.Estatus.Descargada);
                _Query += string.Format(" OR {0}={1}", CLS_SolicitudInfo.EstatusAuditaNETStr, (int)CLS_SolicitudInfo.Estatus.Nueva);
                _Query += string.Format(" OR {0}={1})", CLS_SolicitudInfo.EstatusAuditaNETStr, (int)CLS_SolicitudInfo.Estatus.Terminada);

                // Single quotes are doubled so that values containing an apostrophe still form a
                // valid string literal.
                if (!string.IsNullOrEmpty(SolicitudInfo.RFCEmisor)) _Query += string.Format(" AND {0}='{1}' ", CLS_SolicitudInfo.RFCEmisorStr, SolicitudInfo.RFCEmisor.Replace("'", "''"));
                if (!string.IsNullOrEmpty(SolicitudInfo.RFCReceptor)) _Query += string.Format(" AND {0}='{1}' ", CLS_SolicitudInfo.RFCReceptorStr, SolicitudInfo.RFCReceptor.Replace("'", "''"));

                // The dates must match to the second, because the "s" format drops fractional
                // seconds.
                _Query += string.Format(" AND {0}='{1}'", CLS_SolicitudInfo.FechaInicialStr, SolicitudInfo.FechaInicial.ToString("s"));
                _Query += string.Format(" AND {0}='{1}'", CLS_SolicitudInfo.FechaFinalStr, SolicitudInfo.FechaFinal.ToString("s"));

                if ((!string.IsNullOrEmpty(SolicitudInfo.TipoSolicitud))) _Query += string.Format(" AND {0}='{1}'", CLS_SolicitudInfo.TipoSolicitudStr, SolicitudInfo.TipoSolicitud.Replace("'", "''"));
                if ((!string.IsNullOrEmpty(SolicitudInfo.RFCSolicitante))) _Query += string.Format(" AND {0}='{1}'", CLS_SolicitudInfo.RFCSolicitanteStr, SolicitudInfo.RFCSolicitante.Replace("'", "''"));

                // The status clause is always built, so this condition always holds.
                if (!string.IsNullOrEmpty(_Query)) _QueryStr += _Query;

                DataTable _DataTable = SqlHelper.ExecuteDatatable(_QueryStr, ConnectionString);

                // The query has no ORDER BY, so when several requests match, which NUM_DOC comes
                // first depends on the database.
                if (_DataTable != null && _DataTable.Rows.Count > 0)
                    return Convert.ToInt32(_DataTable.Rows[0]["NUM_DOC"].ToString());
                else
                    return 0;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("SolicitudExist: {0}", ex.Message));
            }
        }
    }
}
