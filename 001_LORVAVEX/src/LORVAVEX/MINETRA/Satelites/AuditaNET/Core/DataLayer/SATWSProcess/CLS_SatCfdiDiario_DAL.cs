/*
 * Stores and reads daily CFDI count records in the SAT_CFDI_Diario book, and builds a day-by-day
 * comparison between those stored SAT counts and invoice counts queried from a company database.
 * The constructor resolves the book's physical table name through CLS_MAESTRA, and every query
 * method needs that name before it runs any SQL. GetData and GetDataMultiEmp first create one
 * Diario per calendar day. They then fill the SAT side from the stored records and the database
 * side from two summary queries, matching every source row to its day by date. The GetRelacion
 * methods pass that list to one of the GenerarDatos builders, which total each day, choose a
 * status label and return the result as a DataSet.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Data.SqlClient;
using LORVAVEX.PROCNASA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using Source.CORE.AuditaNET.Core.DataAccess.Properties;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWS;
using LORVAVEX.PROCNASA.BackgroundTask;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using static LORVAVEX.PROCNASA.GLOBAL;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATVA;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATVA;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess
{
    /// <summary>
    /// Data access for the daily record book. Each instance keeps its own connection string and
    /// table name. GetEntityObjectByRankMultiEmpresa replaces both the CLS_MAESTRA instance and the
    /// table name for the branch connection it is given, and the other methods keep using them
    /// afterwards.
    /// </summary>
    public class CLS_SatCfdiDiario_DAL
    {
        /// <summary>
        /// Book name given to CLS_MAESTRA and to the InsertinBook and UpdateinBook helpers; every
        /// read and write in this class targets this one book.
        /// </summary>
        public const String BookName = "SAT_CFDI_Diario";

        /// <summary>
        /// Physical table behind the book, found in the constructor. When it is empty, each query
        /// method throws MSJ_NOTINFOMAESTRA instead of running SQL.
        /// </summary>
        private string _TableName;

        /// <summary>
        /// Public and replaced by GetEntityObjectByRankMultiEmpresa, so after that call it points
        /// at the branch connection rather than the instance created in the constructor.
        /// </summary>
        public CLS_MAESTRA MaestraDAL;

        private String _ConnectionString;
        /// <summary>
        /// Used by the writes and by most reads; GetEntityObjectByRankMultiEmpresa and
        /// GetDataMultiEmp query the connection they are given instead.
        /// </summary>
        public String ConnectionString
        {
            get { return this._ConnectionString; }
            set { this._ConnectionString = value; }
        }

        public CLS_SatCfdiDiario_DAL()
        {
            // Set before the lookup below. The CLS_MAESTRA created next is not given this string,
            // so the table name comes from that class's own default connection.
            this.ConnectionString = CONFIG.SystemConnectionString;

            MaestraDAL = new CLS_MAESTRA();
            // Resolved once per instance; changing ConnectionString later does not refresh it.
            _TableName = MaestraDAL.GetHeaderTableName(BookName);
        }
        /// <summary>
        /// Insert a Record en BD
        /// </summary>
        /// <returns>The Number of Rows Afected</returns>
        public int Insert(CLS_SatCfdiDiarioInfo CFDIDiarioInfo)
        {
            try
            {
                // A null entity ends up in the same wrapped exception as any other failure, with
                // KEY_ENTITYDATA as the inner text.
                if (CFDIDiarioInfo == null)
                    throw new Exception(CLS_INFO.KEY_ENTITYDATA);

                // Each value is passed as text tagged with a FieldType. Enums are written as their
                // integer value, so GetEntityObject can read them back with Enum.Parse.
                List<CLS_FieldValues> _FieldValues = new List<CLS_FieldValues>();

                // Fecha goes through the default DateTime.ToString of the current culture, while
                // the queries below format dates with FORMAT_DATE.
                _FieldValues.Add(new CLS_FieldValues(CLS_SatCfdiDiarioInfo.FieldNames.Fecha, CFDIDiarioInfo.Fecha.ToString(), ModEnums.FieldType.DateTime));
                _FieldValues.Add(new CLS_FieldValues(CLS_SatCfdiDiarioInfo.FieldNames.TipoComprobante, ((Int32)CFDIDiarioInfo.TipoComprobante).ToString(), ModEnums.FieldType.Int));
                _FieldValues.Add(new CLS_FieldValues(CLS_SatCfdiDiarioInfo.FieldNames.Cantidad, CFDIDiarioInfo.Cantidad.ToString(), ModEnums.FieldType.Int));
                // The bool is stored as 1 or 0 in an Int field.
                _FieldValues.Add(new CLS_FieldValues(CLS_SatCfdiDiarioInfo.FieldNames.MasQuinientos, (CFDIDiarioInfo.MasQuinientos ? 1 : 0).ToString(), ModEnums.FieldType.Int));
                _FieldValues.Add(new CLS_FieldValues(CLS_SatCfdiDiarioInfo.FieldNames.Estatus, ((Int32)CFDIDiarioInfo.Estatus).ToString(), ModEnums.FieldType.Int));
                _FieldValues.Add(new CLS_FieldValues(CLS_SatCfdiDiarioInfo.FieldNames.IdSolicitud, CFDIDiarioInfo.IdSolicitud.ToString(), ModEnums.FieldType.Int));

                // Returns the count reported by InsertinBook; no Id is written back to the entity.
                return Functions.InsertinBook(BookName, _FieldValues, null, this.ConnectionString);
            }
            catch (Exception ex)
            {
                // Only the inner message survives this wrap, because the caught exception is not
                // passed as an inner exception.
                throw new Exception(string.Format(CLS_INFO.MSJ_INSERTIN_DATA, ex.Message));
            }
        }

        ///<summary>
        ///Actualiza un Registro en la BD
        ///</summary>
        ///<returns>Número de Renglones afectados</returns>
        public int Update(CLS_SatCfdiDiarioInfo CFDIDiarioInfo)
        {
            try
            {
                if (CFDIDiarioInfo == null)
                    throw new Exception(CLS_INFO.KEY_ENTITYDATA);

                // Writes the same four fields as Insert but leaves Estatus and IdSolicitud as they
                // are; UpdateBySolicitud writes only those two.
                List<CLS_FieldValues> _FieldValues = new List<CLS_FieldValues>();

                _FieldValues.Add(new CLS_FieldValues(CLS_SatCfdiDiarioInfo.FieldNames.Fecha, CFDIDiarioInfo.Fecha.ToString(), ModEnums.FieldType.DateTime));
                _FieldValues.Add(new CLS_FieldValues(CLS_SatCfdiDiarioInfo.FieldNames.TipoComprobante, ((Int32)CFDIDiarioInfo.TipoComprobante).ToString(), ModEnums.FieldType.Int));
                _FieldValues.Add(new CLS_FieldValues(CLS_SatCfdiDiarioInfo.FieldNames.Cantidad, CFDIDiarioInfo.Cantidad.ToString(), ModEnums.FieldType.Int));
                _FieldValues.Add(new CLS_FieldValues(CLS_SatCfdiDiarioInfo.FieldNames.MasQuinientos, (CFDIDiarioInfo.MasQuinientos ? 1 : 0).ToString(), ModEnums.FieldType.Int));

                // The target row is chosen by the entity's Id converted to Int64, so the caller
                // must already hold that Id, for example from GetIdCFDIDiario.
                return Functions.UpdateinBook(BookName, _FieldValues, null, Convert.ToInt64(CFDIDiarioInfo.Id), this.ConnectionString);

            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(CLS_INFO.MSJ_UPDATEIN_DATA, ex.Message));
            }
        }

        /// <summary>
        /// Updates only Estatus and IdSolicitud of the row with the entity's Id, leaving the date,
        /// the type and the counts untouched.
        /// </summary>
        public int UpdateBySolicitud(CLS_SatCfdiDiarioInfo CFDIDiarioInfo)
        {
            try
            {
                if (CFDIDiarioInfo == null)
                    throw new Exception(CLS_INFO.KEY_ENTITYDATA);

                List<CLS_FieldValues> _FieldValues = new List<CLS_FieldValues>();

                _FieldValues.Add(new CLS_FieldValues(CLS_SatCfdiDiarioInfo.FieldNames.Estatus, ((Int32)CFDIDiarioInfo.Estatus).ToString(), ModEnums.FieldType.Int));
                _FieldValues.Add(new CLS_FieldValues(CLS_SatCfdiDiarioInfo.FieldNames.IdSolicitud, CFDIDiarioInfo.IdSolicitud.ToString(), ModEnums.FieldType.Int));              

                return Functions.UpdateinBook(BookName, _FieldValues, null, Convert.ToInt64(CFDIDiarioInfo.Id), this.ConnectionString);

            }
            catch (Exception ex)
            {
                // Uses its own error text, so a failure here can be told apart from a failure in
                // Update.
                throw new Exception(string.Format(CLS_INFO.MSJ_UPDATEINSOLICITUD_DATA, ex.Message));
            }
        }

        ///<summary>
        ///Insert a Record en BD
        ///</summary>
        ///<returns>The Number of Rows Afected</returns>
        public int InsertBySolicitud(CLS_SatCfdiDiarioInfo CFDIDiarioInfo)
        {
            try
            {
                if (CFDIDiarioInfo == null)
                    throw new Exception(CLS_INFO.KEY_ENTITYDATA);

                List<CLS_FieldValues> _FieldValues = new List<CLS_FieldValues>();

                _FieldValues.Add(new CLS_FieldValues(CLS_SatCfdiDiarioInfo.FieldNames.Fecha, CFDIDiarioInfo.Fecha.ToString(), ModEnums.FieldType.DateTime));
                _FieldValues.Add(new CLS_FieldValues(CLS_SatCfdiDiarioInfo.FieldNames.TipoComprobante, ((Int32)CFDIDiarioInfo.TipoComprobante).ToString(), ModEnums.FieldType.Int));                
                _FieldValues.Add(new CLS_FieldValues(CLS_SatCfdiDiarioInfo.FieldNames.Estatus, ((Int32)CFDIDiarioInfo.Estatus).ToString(), ModEnums.FieldType.Int));
                _FieldValues.Add(new CLS_FieldValues(CLS_SatCfdiDiarioInfo.FieldNames.IdSolicitud, CFDIDiarioInfo.IdSolicitud.ToString(), ModEnums.FieldType.Int));

                return Functions.InsertinBook(BookName, _FieldValues, null, this.ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(CLS_INFO.MSJ_INSERTINSOLICITUD_DATA, ex.Message));
            }
        }

        /// <summary>
        /// Finds the Id of the row for one day and one receipt type. It returns 0 when no row
        /// matches, and it throws only when the table name is missing or the query fails.
        /// </summary>
        public int GetIdCFDIDiario(CLS_SatCfdiDiarioInfo DiarioInfo)
        {
            try
            {
                if (!string.IsNullOrEmpty(_TableName))
                {
                    // The date is formatted with FORMAT_DATE and the type is passed as its
                    // integer, matching how Insert stores TipoComprobante.
                    string qryExpression = string.Format(CLS_INFO.SQLQUERY_GETIDSATCFDIDIARIO
                                    , _TableName
                                    , CLS_FieldSatCfdiDiarioDefinition.Column.Fecha, DiarioInfo.Fecha.ToString(CLS_INFO.FORMAT_DATE)
                                    , CLS_FieldSatCfdiDiarioDefinition.Column.TipoComprobante, (int)DiarioInfo.TipoComprobante);

                    DataTable ResultTable = SqlHelper.ExecuteDatatable(qryExpression, this.ConnectionString);

                    // Only the first cell of the first row is read. If several rows share the date
                    // and type, the first row the query returns decides the result.
                    if (ResultTable != null && ResultTable.Rows.Count > 0)
                        return Int32.Parse(ResultTable.Rows[0][0].ToString());
                    else
                        return 0;
                }
                else
                    throw new Exception(string.Format(CLS_INFO.MSJ_NOTINFOMAESTRA, CLS_FieldSatCfdiDiarioDefinition.Tipo.BookName));
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(CLS_INFO.MSJ_BYIDCFDIDIARIODAL, ex.Message));
            }
        }

        /// <summary>
        /// Loads one row by Id. Unlike GetIdCFDIDiario, a missing row is an error here: it is
        /// raised as MSJ_IDCFDIDIARIO and then wrapped with MSJ_ENTITYOBJECTSATCFDIDIARIODAL.
        /// </summary>
        public CLS_SatCfdiDiarioInfo GetEntityObject(Int64 Id)
        {
            try
            {
                if (!string.IsNullOrEmpty(_TableName))
                {
                    string qryExpression = string.Format(CLS_INFO.SQLQUERY_TABLE_GET_ROW_BYID, _TableName, Id);

                    DataTable ResultTable = SqlHelper.ExecuteDatatable(qryExpression, this.ConnectionString);

                    // Mapping is done by GetEntityObject(DataRow). That method's failures arrive
                    // here already wrapped once, so the final message is nested twice.
                    if (ResultTable != null && ResultTable.Rows.Count > 0)
                        return this.GetEntityObject(ResultTable.Rows[0]);
                    else
                        throw new Exception(CLS_INFO.MSJ_IDCFDIDIARIO);
                }
                else
                    throw new Exception(string.Format(CLS_INFO.MSJ_NOTINFOMAESTRA, CLS_FieldSatCfdiDiarioDefinition.Tipo.BookName));
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(CLS_INFO.MSJ_ENTITYOBJECTSATCFDIDIARIODAL, ex.Message));
            }
        }

        /// <summary>
        /// Reads the records of a date range from another database. It overwrites MaestraDAL and
        /// _TableName on this instance. Later calls to the other query methods therefore reuse the
        /// table name found on that connection while still querying ConnectionString.
        /// </summary>
        public List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRankMultiEmpresa(DateTime InitialDate, DateTime FinalDate,string ConeccionSucursales)
        {
            try
            {
                this.MaestraDAL = new CLS_MAESTRA();
                this.MaestraDAL.ConnectionString = ConeccionSucursales;
                // The table name is looked up again on the branch connection, so the query names
                // the table as that database knows it.
                _TableName = MaestraDAL.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(_TableName))
                {
                    // Both bounds are formatted with FORMAT_DATE. Whether they are inclusive, and
                    // how Cantidad is used, is set by the query text held in CLS_INFO.
                    string qryExpression = string.Format(CLS_INFO.SQLQURY_GET_CONSULTA_RANGO_FECHASCANTIDAD
                        , new Object[] { _TableName
                            , CLS_FieldSatCfdiDiarioDefinition.Column.Fecha
                            , InitialDate.ToString(CLS_INFO.FORMAT_DATE)
                            , FinalDate.ToString(CLS_INFO.FORMAT_DATE)
                            , CLS_FieldSatCfdiDiarioDefinition.Column.Cantidad});

                    DataTable ResulTable = SqlHelper.ExecuteDatatable(qryExpression, ConeccionSucursales);
                    List<CLS_SatCfdiDiarioInfo> lista = new List<CLS_SatCfdiDiarioInfo>();

                    // An empty result gives an empty list rather than an error.
                    if (ResulTable != null && ResulTable.Rows.Count > 0)
                    {
                        foreach (DataRow row in ResulTable.Rows)
                        {
                            lista.Add(this.GetEntityObject(row));
                        }
                    }
                    return lista;
                }
                else
                    throw new Exception(string.Format(CLS_INFO.MSJ_NOTINFOMAESTRA, CLS_FieldSatCfdiDiarioDefinition.Tipo.BookName));
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(CLS_INFO.BYNAME_BY_RANK_MULTISATCFDIDIARIODAL, ex.Message));
            }
        }

        /// <summary>
        /// Returns all records between two dates on this instance's connection. GetData reaches it
        /// through the business-layer method of the same name, either for one month or for a whole
        /// year.
        /// </summary>
        public List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRank(DateTime InitialDate, DateTime FinalDate)
        {
            try
            {
                if (!string.IsNullOrEmpty(_TableName))
                {
                    string qryExpression = string.Format(CLS_INFO.SQLQURY_GET_CONSULTA_RANGO_FECHASCANTIDAD
                        , new Object[] { _TableName
                            , CLS_FieldSatCfdiDiarioDefinition.Column.Fecha
                            , InitialDate.ToString(CLS_INFO.FORMAT_DATE)
                            , FinalDate.ToString(CLS_INFO.FORMAT_DATE)
                            , CLS_FieldSatCfdiDiarioDefinition.Column.Cantidad});

                    DataTable ResulTable = SqlHelper.ExecuteDatatable(qryExpression, this.ConnectionString);
                    List<CLS_SatCfdiDiarioInfo> lista = new List<CLS_SatCfdiDiarioInfo>();

                    if (ResulTable != null && ResulTable.Rows.Count > 0)
                    {
                        foreach (DataRow row in ResulTable.Rows)
                        { 
                            lista.Add(this.GetEntityObject(row));
                        }
                    }
                    return lista;
                }
                else
                    throw new Exception(string.Format(CLS_INFO.MSJ_NOTINFOMAESTRA, CLS_FieldSatCfdiDiarioDefinition.Tipo.BookName));
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(CLS_INFO.BYNAME_BY_RANK_SATCFDIDIARIODAL, ex.Message));
            }
        }

        /// <summary>
        /// Like GetEntityObjectByRank, but it also passes the Estatus column and filters by a
        /// receipt type given as the integer value of that type.
        /// </summary>
        public List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRankStatus(DateTime InitialDate, DateTime FinalDate, int Tipo)
        {
            try
            {
                if (!string.IsNullOrEmpty(_TableName))
                {
                    string qryExpression = string.Format(CLS_INFO.SQLQURY_GET_CONSULTA_RANGO_FECHASCANTIDADTIPOESTATUS
                        , new Object[] { _TableName
                            , CLS_FieldSatCfdiDiarioDefinition.Column.Fecha
                            , InitialDate.ToString(CLS_INFO.FORMAT_DATE)
                            , FinalDate.ToString(CLS_INFO.FORMAT_DATE)
                            , CLS_FieldSatCfdiDiarioDefinition.Column.Estatus
                            , CLS_FieldSatCfdiDiarioDefinition.Column.TipoComprobante
                            , Tipo});

                    DataTable ResulTable = SqlHelper.ExecuteDatatable(qryExpression, this.ConnectionString);
                    List<CLS_SatCfdiDiarioInfo> lista = new List<CLS_SatCfdiDiarioInfo>();

                    if (ResulTable != null && ResulTable.Rows.Count > 0)
                    {
                        foreach (DataRow row in ResulTable.Rows)
                        {
                            lista.Add(this.GetEntityObject(row));
                        }
                    }
                    return lista;
                }
                else
                    throw new Exception(string.Format(CLS_INFO.MSJ_NOTINFOMAESTRA, CLS_FieldSatCfdiDiarioDefinition.Tipo.BookName));
            }
            catch (Exception ex)
            {
                // Shares its error text with GetEntityObjectByRank, so the message alone does not
                // tell which of the two failed.
                throw new Exception(string.Format(CLS_INFO.BYNAME_BY_RANK_SATCFDIDIARIODAL, ex.Message));
            }
        }

        /// <summary>
        /// Range query filtered by receipt type, given as its integer value; Cantidad is also
        /// passed to the query template.
        /// </summary>
        public List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRankType(DateTime InitialDate, DateTime FinalDate, int Tipo)
        {
            try
            {
                if (!string.IsNullOrEmpty(_TableName))
                {
                    string qryExpression = string.Format(CLS_INFO.SQLQURY_GET_CONSULTA_RANGO_FECHASCANTIDADTIPO
                        , new Object[] { _TableName
                            , CLS_FieldSatCfdiDiarioDefinition.Column.Fecha
                            , InitialDate.ToString(CLS_INFO.FORMAT_DATE)
                            , FinalDate.ToString(CLS_INFO.FORMAT_DATE)
                            , CLS_FieldSatCfdiDiarioDefinition.Column.TipoComprobante
                            , Tipo
                            , CLS_FieldSatCfdiDiarioDefinition.Column.Cantidad});

                    DataTable ResulTable = SqlHelper.ExecuteDatatable(qryExpression, this.ConnectionString);
                    List<CLS_SatCfdiDiarioInfo> lista = new List<CLS_SatCfdiDiarioInfo>();

                    if (ResulTable != null && ResulTable.Rows.Count > 0)
                    {
                        foreach (DataRow row in ResulTable.Rows)
                        {
                            lista.Add(this.GetEntityObject(row));
                        }
                    }
                    return lista;
                }
                else
                    throw new Exception(string.Format(CLS_INFO.MSJ_NOTINFOMAESTRA, CLS_FieldSatCfdiDiarioDefinition.Tipo.BookName));
            }
            catch (Exception ex)
            {
                // Also shares the BYNAME_BY_RANK_SATCFDIDIARIODAL error text.
                throw new Exception(string.Format(CLS_INFO.BYNAME_BY_RANK_SATCFDIDIARIODAL, ex.Message));
            }
        }        

        /// <summary>
        /// Transform a datarow object a CLS_SatCfdiDiarioInfo Object
        /// </summary>
        /// <returns>CLS_SatCfdiDiarioInfo Object</returns>
        public CLS_SatCfdiDiarioInfo GetEntityObject(DataRow Row)
        {
            try
            {
                // A null row is reported with MSJ_VALUESNOTRECEIVED, inside the same wrapper used
                // for parse failures.
                if (Row != null)
                {
                    CLS_SatCfdiDiarioInfo _SatCfdiDiarioInfo = new CLS_SatCfdiDiarioInfo();

                    // Id, Fecha and TipoComprobante are parsed whenever their column exists; the
                    // DataRow indexer throws if a column is missing from the result.
                    if (Row[CLS_FieldSatCfdiDiarioDefinition.Column.Id] != null)
                        _SatCfdiDiarioInfo.Id = Int32.Parse(Row[CLS_FieldSatCfdiDiarioDefinition.Column.Id].ToString());

                    if (Row[CLS_FieldSatCfdiDiarioDefinition.Column.Fecha] != null)
                        _SatCfdiDiarioInfo.Fecha = DateTime.Parse(Row[CLS_FieldSatCfdiDiarioDefinition.Column.Fecha].ToString());

                    // Enum.Parse accepts the stored integer text as well as a member name, so the
                    // number written by Insert maps back to the same member.
                    if (Row[CLS_FieldSatCfdiDiarioDefinition.Column.TipoComprobante] != null)
                        _SatCfdiDiarioInfo.TipoComprobante = (CLS_SatCfdiDiarioInfo.Tipo)Enum.Parse(typeof(CLS_SatCfdiDiarioInfo.Tipo), Row[CLS_FieldSatCfdiDiarioDefinition.Column.TipoComprobante].ToString());

                    // Empty cells in a DataRow hold DBNull, whose ToString is an empty string.
                    // This test, and the ones after it, leave the entity's default value in that
                    // case.
                    if (!String.IsNullOrEmpty(Row[CLS_FieldSatCfdiDiarioDefinition.Column.Cantidad].ToString()))
                        _SatCfdiDiarioInfo.Cantidad = Int32.Parse(Row[CLS_FieldSatCfdiDiarioDefinition.Column.Cantidad].ToString());

                    // Convert.ToBoolean on text accepts only True or False, which is what a bit or
                    // boolean column yields through ToString.
                    if (!String.IsNullOrEmpty(Row[CLS_FieldSatCfdiDiarioDefinition.Column.MasQuinientos].ToString()))
                        _SatCfdiDiarioInfo.MasQuinientos = Convert.ToBoolean(Row[CLS_FieldSatCfdiDiarioDefinition.Column.MasQuinientos].ToString());

                    // Estatus and IdSolicitud may be empty for rows created by Insert or
                    // InsertBySolicitud paths that never set them, and are then left at their
                    // defaults.
                    if (Row[CLS_FieldSatCfdiDiarioDefinition.Column.Estatus] != null && !String.IsNullOrEmpty(Row[CLS_FieldSatCfdiDiarioDefinition.Column.Estatus].ToString()))
                        _SatCfdiDiarioInfo.Estatus = (CLS_SatCfdiDiarioInfo.TEstatus)Enum.Parse(typeof(CLS_SatCfdiDiarioInfo.TEstatus), Row[CLS_FieldSatCfdiDiarioDefinition.Column.Estatus].ToString());

                    if (Row[CLS_FieldSatCfdiDiarioDefinition.Column.IdSolicitud] != null && !String.IsNullOrEmpty(Row[CLS_FieldSatCfdiDiarioDefinition.Column.IdSolicitud].ToString()))
                        _SatCfdiDiarioInfo.IdSolicitud = int.Parse(Row[CLS_FieldSatCfdiDiarioDefinition.Column.IdSolicitud].ToString());

                    // Actualizado is true for any non-blank value in that column, whatever it
                    // holds. It is false for DBNull or whitespace.
                    if (Row[CLS_FieldSatCfdiDiarioDefinition.Column.Actualizado] != null && !string.IsNullOrEmpty(Row[CLS_FieldSatCfdiDiarioDefinition.Column.Actualizado].ToString().Trim()))
                        _SatCfdiDiarioInfo.Actualizado = true;
                    else
                        _SatCfdiDiarioInfo.Actualizado = false;

                    return _SatCfdiDiarioInfo;
                }
                else
                    throw new Exception(CLS_INFO.MSJ_VALUESNOTRECEIVED);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(CLS_INFO.MSJ_ENTITYOBJECTSATCFDIDIARIODAL, ex.Message));
            }
        }

        /// <summary>
        /// Builds the comparison for the current company. mes selects one month, or 0 for the whole
        /// year. The result holds a summary table and a per-day detail table related by date.
        /// </summary>
        public DataSet GetRelacionCFDI(int mes, int anio, CLS_BackgroundCallBack CallBack)
        {
            try
            {   
                // GetData fires progress events through CallBack and reads from both the stored
                // book and the system database before any table is built.
                var List = GetData(mes, anio, CallBack);

                return GenerarDatos(List);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(CLS_INFO.MSJRELACIONCFDICONSULTA, ex.Message));
            }
        }

        /// <summary>
        /// Builds the comparison for another company reached through ConeccionSucursales, with
        /// NameProject copied into every row. The day list starts on January 1 of anioinicio, or
        /// October 1 of the previous year when aux is true.
        /// </summary>
        public DataSet GetRelacionCFDIMultiEmp(int mesinicial, int mesfinal, int anioinicio, int aniofin, CLS_BackgroundCallBack CallBack,string rfc, string ConeccionSucursales, string NameProject,bool aux=false)
        {
            try
            {
                var List = GetDataMultiEmp(mesinicial, mesfinal, anioinicio, aniofin, CallBack,rfc, ConeccionSucursales, aux);

                return GenerarDatos(List, NameProject);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(CLS_INFO.MSJRELACIONCFDIMULTIEMPRESA, ex.Message));
            }
        }
        /// <summary>
        /// Uses the same data as GetRelacionCFDI, but the days are classified by GenerarDatos2,
        /// whose status rules differ.
        /// </summary>
        public DataSet GetRelacionCFDIWS(int mes, int anio, CLS_BackgroundCallBack CallBack)
        {
            try
            {
                var List = GetData(mes, anio, CallBack);

                return GenerarDatos2(List);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(CLS_INFO.MSJRELACIONCFDICONSULTA, ex.Message));
            }
        }
        /// <summary>
        /// Builds one Diario per day of the period and fills it in three passes: first the stored
        /// SAT records, then the emitted totals and the received totals queried from the system
        /// database. Every date from those sources must fall inside the period. Each one is matched
        /// with List.Find, and a missing day gives null, so the assignment throws and the catch
        /// wraps the error.
        /// </summary>
        public List<Diario> GetData(int mes, int anio, CLS_BackgroundCallBack CallBack)
        {
            try
            {
                DateTime FechaBusqueda;
                int NumeroDias;
                List<Diario> Valoracion = new List<Diario>();
                // Example: mes 2 in a leap year starts on day 1 with NumeroDias 29. mes 0 adds up
                // all twelve months, giving 365 or 366 days starting on January 1.
                if (mes != 0)
                {
                    FechaBusqueda = new DateTime(anio, mes, 1);
                    NumeroDias = DateTime.DaysInMonth(anio, mes);
                }
                else
                {
                    NumeroDias = 0;
                    FechaBusqueda = new DateTime(anio, 1, 1);
                    for (int i = 1; i <= 12; i++)
                    {
                        NumeroDias += DateTime.DaysInMonth(anio, i);
                    }
                }
                // FechaBusqueda moves forward one day per entry, so Valoracion is ordered by date
                // with no gaps. After this loop the variable is reused to hold row dates.
                for (int i = 0; i < NumeroDias; i++)
                {
                    Valoracion.Add(new Diario(FechaBusqueda));

                    FechaBusqueda = FechaBusqueda.AddDays(1);
                }

                // CallBack is used without a null check, so callers must pass one. This event
                // marks the start of the SAT-side read.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = CLS_INFO.KEY_LBLSTA, MssgGral = CLS_INFO.MSJWS, MssgDet = CLS_INFO.TICKTKCONSULTAINIWS });

                CLS_SatCfdiDiario_BAL satCfdiDiario_BAL = new CLS_SatCfdiDiario_BAL();
                
                List<CLS_SatCfdiDiarioInfo> CfdiDiarioInfo;
                
                // The range uses the same first and last day as the list built above.
                if (mes != 0)
                    CfdiDiarioInfo = satCfdiDiario_BAL.GetEntityObjectByRank(new DateTime(anio, mes, 1), new DateTime(anio, mes, DateTime.DaysInMonth(anio, mes)));
                else
                    CfdiDiarioInfo = satCfdiDiario_BAL.GetEntityObjectByRank(new DateTime(anio, 1, 1), new DateTime(anio, 12, 31));


                // For each stored record, Cantidad goes to the SAT count for that record's type.
                // The flags record which sides were seen: an Emitidos record turns a flag that is
                // Recibidos into Ambos and otherwise sets it to Emitidos, and received records do
                // the mirror. Example: an emitted record and then a received record for one day
                // move AnalisisExecutado from Ninguno to Emitidos to Ambos.
                foreach (CLS_SatCfdiDiarioInfo CfdiDiario in CfdiDiarioInfo)
                {
                    if (CfdiDiario.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Emitidos)
                    {
                        Valoracion.Find(Diay => Diay.Fecha.Date == CfdiDiario.Fecha.Date).CantidadEmitidosSAT = CfdiDiario.Cantidad;
                        // MasQuinientos and Actualizado change only when the record carries that
                        // property. AnalisisExecutado changes for every record, so it stays
                        // Ninguno only on days with no stored record.
                        if (CfdiDiario.MasQuinientos)
                            Valoracion.Find(Diay => Diay.Fecha.Date == CfdiDiario.Fecha.Date).MasQuinientos = Valoracion.Find(Diay => Diay.Fecha.Date == CfdiDiario.Fecha.Date).MasQuinientos == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos;

                        if (CfdiDiario.Actualizado)
                            Valoracion.Find(Diay => Diay.Fecha.Date == CfdiDiario.Fecha.Date).Actualizado = Valoracion.Find(Diay => Diay.Fecha.Date == CfdiDiario.Fecha.Date).Actualizado == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos;

                        Valoracion.Find(Diay => Diay.Fecha.Date == CfdiDiario.Fecha.Date).AnalisisExecutado = Valoracion.Find(Diay => Diay.Fecha.Date == CfdiDiario.Fecha.Date).AnalisisExecutado == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos;
                    }

                    else
                    {
                        // Every type other than Emitidos lands in this branch and counts as
                        // received.
                        Valoracion.Find(Diay => Diay.Fecha.Date == CfdiDiario.Fecha.Date).CantidadRecibidoSAT = CfdiDiario.Cantidad;
                        if (CfdiDiario.MasQuinientos)
                            Valoracion.Find(Diay => Diay.Fecha.Date == CfdiDiario.Fecha.Date).MasQuinientos = Valoracion.Find(Diay => Diay.Fecha.Date == CfdiDiario.Fecha.Date).MasQuinientos == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos;

                        if (CfdiDiario.Actualizado)
                            Valoracion.Find(Diay => Diay.Fecha.Date == CfdiDiario.Fecha.Date).Actualizado = Valoracion.Find(Diay => Diay.Fecha.Date == CfdiDiario.Fecha.Date).Actualizado == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos;

                        Valoracion.Find(Diay => Diay.Fecha.Date == CfdiDiario.Fecha.Date).AnalisisExecutado = Valoracion.Find(Diay => Diay.Fecha.Date == CfdiDiario.Fecha.Date).AnalisisExecutado == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos;
                    }
                }

                // The company's RFC filters both database queries. Without company information the
                // whole call fails with MSJ_RESPRFCLICENC.
                CLS_CompaniaBAL companiaBAL = new CLS_CompaniaBAL();
                CLS_CompaniaInfo companiaInfo = companiaBAL.GetCompaniaInfo();
                if (companiaInfo == null)
                {
                    throw new Exception(CLS_INFO.MSJ_RESPRFCLICENC);
                }
                // Marks the start of the database-side read.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = CLS_INFO.KEY_LBLSTA, MssgGral = CLS_INFO.MSJDB, MssgDet = CLS_INFO.TICKTKCONSULTAINIBD });

                string QueryEmitidos;
                string QueryRecibidos;
                if (mes != 0)
                {
                    // The monthly templates receive the year, the month, the month's length and
                    // the RFC with single quotes doubled, so the RFC can sit inside quoted SQL
                    // text. The received template depends on the license: a serial containing
                    // KEY_DEMOPYME selects the ANIOMES template, and any other serial selects the
                    // WS template.
                    QueryEmitidos = string.Format(CLS_INFO.BY_CONSULTA_RESUMEN_CFDI_FACTURA_ANIOMES, new string[] { anio.ToString(), mes.ToString(), DateTime.DaysInMonth(anio, mes).ToString(), companiaInfo.Rfc.Trim().Replace("'", "''") });
                    QueryRecibidos = CONFIG.LicenseSerial.Contains(CLS_INFO.KEY_DEMOPYME) ? string.Format(CLS_INFO.BY_CONSULTA_RESUMEN_CFDI_FACTURA_RECIBIDAS_ENTRADAS_ANIOMES, new string[] { anio.ToString(), mes.ToString(), DateTime.DaysInMonth(anio, mes).ToString(), companiaInfo.Rfc.Replace("'", "''") }) : QueryRecibidos = string.Format(CLS_INFO.BY_CONSULTA_RESUMEN_CFDI_FACTURA_RECIBIDAS_ENTRADAS_WS, new string[] { anio.ToString(), mes.ToString(), DateTime.DaysInMonth(anio, mes).ToString(), companiaInfo.Rfc.Replace("'", "''") });
                }
                else
                {
                    // The yearly templates take only the year and the RFC. The same license test
                    // chooses between the two received templates.
                    QueryEmitidos = string.Format(CLS_INFO.BY_CONSULTA_RESUMEN_CFDI_FACTURA_ANIO, new string[] { anio.ToString(), companiaInfo.Rfc.Replace("'", "''") });
                    QueryRecibidos = CONFIG.LicenseSerial.Contains(CLS_INFO.KEY_DEMOPYME) ? string.Format(CLS_INFO.BY_CONSULTA_RESUMEN_CFDI_FACTURA_RECIBIDAS_ENTRADAS_ANIO, new string[] { anio.ToString(), companiaInfo.Rfc.Trim().Replace("'", "''") })
                    : QueryRecibidos = string.Format(CLS_INFO.BY_CONSULTA_RESUMEN_CFDI_FACTURA_RECIBIDAS_ENTRADAS_ANIO_WS, new string[] { anio.ToString(), companiaInfo.Rfc.Trim().Replace("'", "''") });
                }

                // Each row gives a date and a count. NumeroDias is reused to hold that count, not
                // a number of days. A later row with the same date overwrites the earlier count.
                foreach (DataRow row in SqlHelper.ExecuteDatatable(QueryEmitidos, CONFIG.SystemConnectionString).Rows)
                {
                    FechaBusqueda = Convert.ToDateTime(row[CLS_FieldCFDIFacturaDefinition.Column.Fecha]);
                    NumeroDias = Convert.ToInt32(row[CLS_FieldCFDIFacturaDefinition.Column.Numero]);

                    Valoracion.Find(Diay => Diay.Fecha.Date == FechaBusqueda.Date).CantidadEmitidosBD = NumeroDias;
                }

                // Received totals are matched to days the same way, and they also run on the
                // system connection.
                foreach (DataRow row in SqlHelper.ExecuteDatatable(QueryRecibidos, CONFIG.SystemConnectionString).Rows)
                {
                    FechaBusqueda = Convert.ToDateTime(row[CLS_FieldCFDIFacturaDefinition.Column.Fecha]);
                    NumeroDias = Convert.ToInt32(row[CLS_FieldCFDIFacturaDefinition.Column.Numero]);

                    Valoracion.Find(Diay => Diay.Fecha.Date == FechaBusqueda.Date).CantidadRecibidosBD = NumeroDias;
                }

                return Valoracion;
            }
            catch (Exception ex)
            {
                // This wrap inserts the stack trace of the caught exception, not its message.
                throw new Exception(string.Format(CLS_INFO.MSJ_OBTERGETDATA, ex.StackTrace));
            }
        }

        /// <summary>
        /// Runs the same three-pass build as GetData, over a span of years on the branch
        /// connection, with progress messages carrying the RFC. The day list always starts on
        /// January 1 of anioinicio, or October 1 of the previous year when aux is true, whatever
        /// mesinicial is. The SAT read and the database queries are limited to mesinicial through
        /// mesfinal.
        /// </summary>
        public List<Diario> GetDataMultiEmp(int mesinicial, int mesfinal, int anioinicio, int aniofin, CLS_BackgroundCallBack CallBack, string rfc, string ConeccionSucursales,bool aux = false)
        {
            try
            {
                DateTime FechaBusqueda;
                int NumeroDias = 0;
                List<Diario> Valoracion = new List<Diario>();
                // aux adds October through December of the prior year in front, counted as the gap
                // between the two dates: 31 + 30 + 31 = 92 days.
                if (aux)
                {
                    FechaBusqueda = new DateTime(anioinicio - 1, 10, 1);
                    NumeroDias = (new DateTime(anioinicio, 1, 1) - FechaBusqueda).Days;
                }
                else
                {
                    FechaBusqueda = new DateTime(anioinicio, 1, 1);
                }
                // The final year adds months 1 to mesfinal and every other year adds all twelve.
                // The i == aniofin test comes first, so a single-year span counts only up to
                // mesfinal. Example: a non-leap start year and a leap final year with mesfinal 3
                // give 365 + 31 + 29 + 31 = 456 days, or 548 with aux. If aniofin is before
                // anioinicio, no year is added.
                for (int i = anioinicio; i <= aniofin; i++)
                {
                    if (i == aniofin)
                    {
                        for (int j = 1; j <= mesfinal; j++)
                        {
                            NumeroDias += DateTime.DaysInMonth(i, j);
                        }
                    }
                    else if (i == anioinicio)
                    {
                        for (int j = 1; j <=12; j++)
                        {
                            NumeroDias += DateTime.DaysInMonth(i, j);
                        }
                    }
                    else
                    {
                        for (int j = 1; j <= 12; j++)
                        {
                            NumeroDias += DateTime.DaysInMonth(i, j);
                        }
                    }
                }
                for (int i = 0; i < NumeroDias; i++)
                {
                    Valoracion.Add(new Diario(FechaBusqueda));

                    FechaBusqueda = FechaBusqueda.AddDays(1);
                }

                // CallBack must be non-null here too; the RFC is appended to the general message.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = CLS_INFO.KEY_LBLSTA, MssgGral = CLS_INFO.MSJWS + rfc, MssgDet = CLS_INFO.TICKTKCONSULTAINIWS });
                CLS_SatCfdiDiario_BAL satCfdiDiario_BAL = new CLS_SatCfdiDiario_BAL();
                string ConecionCompany = ConeccionSucursales;
                
                // SAT records are read from the first day of mesinicial in anioinicio to the last
                // day of mesfinal in aniofin, on the branch connection, through the business
                // layer.
                List<CLS_SatCfdiDiarioInfo> CfdiDiarioInfo = satCfdiDiario_BAL.GetEntityObjectByRankMultiEmpresa(new DateTime(anioinicio, mesinicial, 1),new DateTime(aniofin,mesfinal,DateTime.DaysInMonth(aniofin,mesfinal)), ConecionCompany);
                
                // Flags are combined exactly as in GetData: each side's record sets its own value,
                // or Ambos when the other side was already seen.
                foreach (CLS_SatCfdiDiarioInfo CfdiDiario in CfdiDiarioInfo)
                {
                    if (CfdiDiario.TipoComprobante == CLS_SatCfdiDiarioInfo.Tipo.Emitidos)
                    {
                        Valoracion.Find(Diay => Diay.Fecha.Date == CfdiDiario.Fecha.Date).CantidadEmitidosSAT = CfdiDiario.Cantidad;
                        if (CfdiDiario.MasQuinientos)
                            Valoracion.Find(Diay => Diay.Fecha.Date == CfdiDiario.Fecha.Date).MasQuinientos = Valoracion.Find(Diay => Diay.Fecha.Date == CfdiDiario.Fecha.Date).MasQuinientos == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos;

                        if (CfdiDiario.Actualizado)
                            Valoracion.Find(Diay => Diay.Fecha.Date == CfdiDiario.Fecha.Date).Actualizado = Valoracion.Find(Diay => Diay.Fecha.Date == CfdiDiario.Fecha.Date).Actualizado == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos;

                        Valoracion.Find(Diay => Diay.Fecha.Date == CfdiDiario.Fecha.Date).AnalisisExecutado = Valoracion.Find(Diay => Diay.Fecha.Date == CfdiDiario.Fecha.Date).AnalisisExecutado == Diario.TiposComprobante.Recibidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Emitidos;
                    }

                    else
                    {
                        Valoracion.Find(Diay => Diay.Fecha.Date == CfdiDiario.Fecha.Date).CantidadRecibidoSAT = CfdiDiario.Cantidad;
                        if (CfdiDiario.MasQuinientos)
                            Valoracion.Find(Diay => Diay.Fecha.Date == CfdiDiario.Fecha.Date).MasQuinientos = Valoracion.Find(Diay => Diay.Fecha.Date == CfdiDiario.Fecha.Date).MasQuinientos == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos;

                        if (CfdiDiario.Actualizado)
                            Valoracion.Find(Diay => Diay.Fecha.Date == CfdiDiario.Fecha.Date).Actualizado = Valoracion.Find(Diay => Diay.Fecha.Date == CfdiDiario.Fecha.Date).Actualizado == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos;

                        Valoracion.Find(Diay => Diay.Fecha.Date == CfdiDiario.Fecha.Date).AnalisisExecutado = Valoracion.Find(Diay => Diay.Fecha.Date == CfdiDiario.Fecha.Date).AnalisisExecutado == Diario.TiposComprobante.Emitidos ? Diario.TiposComprobante.Ambos : Diario.TiposComprobante.Recibidos;
                    }
                }

                // Company information must still exist, even though the queries below filter by
                // the rfc argument rather than by the company's RFC.
                CLS_CompaniaBAL companiaBAL = new CLS_CompaniaBAL();
                CLS_CompaniaInfo companiaInfo = companiaBAL.GetCompaniaInfo();
                if (companiaInfo == null)
                {
                    throw new Exception(CLS_INFO.MSJ_RESPRFCLICENC);
                }
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = CLS_INFO.KEY_LBLSTA, MssgGral = CLS_INFO.MSJDB + rfc, MssgDet = CLS_INFO.TICKTKCONSULTAINIBD });

                string QueryEmitidos;
                string QueryRecibidos;
                // A null rfc becomes an empty string, and single quotes are doubled as in GetData.
                string rfcConsulta = (rfc ?? string.Empty).Replace("'", "''");
               
                     // Both templates receive the start year and month, the end year and month,
                     // the end month's length and the RFC.
                     QueryEmitidos = string.Format(CLS_INFO.CONSULTA_RESUMEN_STATICMULTIEMPRESA, new string[] { anioinicio.ToString(), mesinicial.ToString(), aniofin.ToString(),mesfinal.ToString(), DateTime.DaysInMonth(aniofin,mesfinal).ToString(), rfcConsulta});
                     QueryRecibidos = string.Format(CLS_INFO.CONSULTA_RESUMEN_STATICMULTIEMPRESARECIBIDAS, new string[] { anioinicio.ToString(), mesinicial.ToString(), aniofin.ToString(), mesfinal.ToString(), DateTime.DaysInMonth(aniofin, mesfinal).ToString(), rfcConsulta });
                    

                // Both summary queries run against ConeccionSucursales rather than the system
                // connection. Each returned date must fall within the days built above.
                foreach (DataRow row in SqlHelper.ExecuteDatatable(QueryEmitidos, ConeccionSucursales).Rows)
                {
                    FechaBusqueda = Convert.ToDateTime(row[CLS_FieldCFDIFacturaDefinition.Column.Fecha]);
                    NumeroDias = Convert.ToInt32(row[CLS_FieldCFDIFacturaDefinition.Column.Numero]);

                    Valoracion.Find(Diay => Diay.Fecha.Date == FechaBusqueda.Date).CantidadEmitidosBD = NumeroDias;
                }

                foreach (DataRow row in SqlHelper.ExecuteDatatable(QueryRecibidos, ConeccionSucursales).Rows)
                {
                    FechaBusqueda = Convert.ToDateTime(row[CLS_FieldCFDIFacturaDefinition.Column.Fecha]);
                    NumeroDias = Convert.ToInt32(row[CLS_FieldCFDIFacturaDefinition.Column.Numero]);

                    Valoracion.Find(Diay => Diay.Fecha.Date == FechaBusqueda.Date).CantidadRecibidosBD = NumeroDias;
                }

                return Valoracion;
            }
            catch (Exception ex)
            {
                // Like GetData, this wrap carries the stack trace rather than the message.
                throw new Exception(string.Format(CLS_INFO.MSJ_OBTERGETDATAMULTIEMPRESA, ex.StackTrace));
            }
        }

        #region DataTable

        /// <summary>
        /// Builds a single-table DataSet for the multi-company view: one row per day with the SAT
        /// and database totals, a search flag, the formatted date, the project name and a status
        /// label chosen by the cascade below.
        /// </summary>
        private DataSet GenerarDatos(List<Diario> List, string NameProject)
        {
            try
            {
                DataRow Rows;
                DataTable RowPrincipal = new DataTable();

                RowPrincipal.Columns.Add(CLS_FieldCFDIFacturaDefinition.Column.Fecha, typeof(DateTime));
                RowPrincipal.Columns.Add(CLS_INFO.TOTALSAT, typeof(Int32));
                RowPrincipal.Columns.Add(CLS_INFO.TOTALBD, typeof(Int32));
                RowPrincipal.Columns.Add(CLS_INFO.SEARCH, typeof(int));
                RowPrincipal.Columns.Add(CLS_INFO.FECHAD);
                // This column holds NameProject on every row rather than a value per day.
                RowPrincipal.Columns.Add(CLS_INFO.SEARCHMAS500);
                RowPrincipal.Columns.Add(CLS_INFO.ESTATUS);

                foreach (Diario registro in List)
                {
                    Rows = RowPrincipal.NewRow();

                    // Totals add the emitted and received counts. The status tests compare the
                    // totals first and the individual sides second.
                    int CantidadSat = registro.CantidadEmitidosSAT + registro.CantidadRecibidoSAT;
                    int CantidadBD = registro.CantidadEmitidosBD + registro.CantidadRecibidosBD;

                    Rows[CLS_FieldCFDIFacturaDefinition.Column.Fecha] = registro.Fecha;
                    Rows[CLS_INFO.TOTALSAT] = CantidadSat;
                    Rows[CLS_INFO.TOTALBD] = CantidadBD;
                    Rows[CLS_INFO.FECHAD] = registro.Fecha.ToString(CLS_INFO.FORMAT_DATE);

                    Rows[CLS_INFO.SEARCHMAS500] = NameProject;

                    // Status cascade, first match wins. Equal totals with both sides analysed
                    // means complete. Next come days not fully analysed, or with more database
                    // than SAT invoices and no over-threshold flag. Then more database invoices
                    // with the flag set, and otherwise SAT has more. A || B && C groups as A || (B
                    // && C). Example: SAT 10 + 5, database 10 + 5 and AnalisisExecutado Ambos give
                    // NOSENCUENTRACOMPLETO.
                    if (CantidadSat == CantidadBD && registro.AnalisisExecutado == Diario.TiposComprobante.Ambos)
                    {
                        Rows[CLS_INFO.ESTATUS] = CLS_INFO.NOSENCUENTRACOMPLETO;
                    }
                    else if (registro.AnalisisExecutado != Diario.TiposComprobante.Ambos || CantidadBD > CantidadSat && registro.MasQuinientos == Diario.TiposComprobante.Ninguno)
                    {
                        // A day with no stored record, or with both sides lower in SAT than in the
                        // database, is labelled LBLCOMPLETOSCAPTURADOS.
                        if (registro.AnalisisExecutado == Diario.TiposComprobante.Ninguno || registro.CantidadEmitidosSAT < registro.CantidadEmitidosBD && registro.CantidadRecibidoSAT < registro.CantidadRecibidosBD)
                        {
                            Rows[CLS_INFO.ESTATUS] = CLS_INFO.LBLCOMPLETOSCAPTURADOS;
                        }
                        else if (registro.AnalisisExecutado == Diario.TiposComprobante.Emitidos || registro.AnalisisExecutado == Diario.TiposComprobante.Ambos)
                        {
                            // AnalisisExecutado is Emitidos or Ambos here, so the inner test
                            // always holds. The label is NROAMABS when the emitted side was
                            // updated or SAT is not below the database on that side; otherwise it
                            // is COMPINCOMPLETASAMBS.
                            if (registro.Actualizado == Diario.TiposComprobante.Emitidos || registro.Actualizado == Diario.TiposComprobante.Ambos || registro.CantidadEmitidosSAT >= registro.CantidadEmitidosBD)
                            {
                                if (registro.AnalisisExecutado != Diario.TiposComprobante.Recibidos || registro.CantidadRecibidoSAT < registro.CantidadRecibidosBD)
                                {
                                    Rows[CLS_INFO.ESTATUS] = CLS_INFO.NROAMABS;
                                }
                            }
                            else
                            {
                                Rows[CLS_INFO.ESTATUS] = CLS_INFO.COMPINCOMPLETASAMBS;
                            }
                        }
                        else
                        {
                            // Reached when only received records were analysed.
                            Rows[CLS_INFO.ESTATUS] = CLS_INFO.COMPINCOMPLETASAMBS;
                        }
                    }

                    else if (CantidadBD > CantidadSat && registro.MasQuinientos != Diario.TiposComprobante.Ninguno)
                    {
                        // Reached only with CantidadBD above CantidadSat and MasQuinientos set. An
                        // emitted mismatch gives the emitted label unless the flag is Recibidos
                        // only. Otherwise a received mismatch gives the received label unless the
                        // flag is Emitidos only. If neither applies, the status stays empty.
                        if ((registro.CantidadEmitidosSAT != registro.CantidadEmitidosBD && registro.MasQuinientos != Diario.TiposComprobante.Recibidos))
                            Rows[CLS_INFO.ESTATUS] = CLS_INFO.COMPINCOMPLETASAMBS500;

                        else if ((registro.MasQuinientos != Diario.TiposComprobante.Emitidos && registro.CantidadRecibidoSAT != registro.CantidadRecibidosBD))
                            Rows[CLS_INFO.ESTATUS] = CLS_INFO.COMPINCOMPLETARBS500;
                    }
                    else
                    {
                        // Here AnalisisExecutado is Ambos and CantidadSat exceeds CantidadBD. If
                        // both sides are short and the SAT sum is under 2000, the label is
                        // NROREPETIDA. Otherwise the short side picks its label, split at more
                        // than 2000 SAT invoices on that side.
                        if (CantidadSat > CantidadBD)
                        {
                            if (registro.CantidadEmitidosSAT > registro.CantidadEmitidosBD && registro.CantidadRecibidoSAT > registro.CantidadRecibidosBD && registro.CantidadEmitidosSAT + registro.CantidadRecibidoSAT < 2000)
                                Rows[CLS_INFO.ESTATUS] = CLS_INFO.NROREPETIDA;
                            else if (registro.CantidadEmitidosSAT > registro.CantidadEmitidosBD)
                                Rows[CLS_INFO.ESTATUS] = registro.CantidadEmitidosSAT > 2000 ? CLS_INFO.NROAMABS500 : CLS_INFO.NROAMBS500;
                            else if (registro.CantidadRecibidoSAT > registro.CantidadRecibidosBD)
                                Rows[CLS_INFO.ESTATUS] = registro.CantidadRecibidoSAT > 2000 ? CLS_INFO.NROARBS500 : CLS_INFO.NROARBS520;
                        }
                        // This test runs after the one above and overrides it when both totals are
                        // non-zero and SAT leads by less than 2000. Example: SAT 15, database 12
                        // and Actualizado Ninguno give a gap of 3, which divides by 3, so
                        // LBLCOMPLETOSCAPTURADOS. A gap of 4 gives NROREPETIDA2.
                        if (CantidadSat != 0 && CantidadBD != 0 && CantidadSat - CantidadBD < 2000)
                        {
                            if (((CantidadSat - CantidadBD) % 3 == 0) && registro.Actualizado == Diario.TiposComprobante.Ninguno)
                                Rows[CLS_INFO.ESTATUS] = CLS_INFO.LBLCOMPLETOSCAPTURADOS;
                            else
                                Rows[CLS_INFO.ESTATUS] = CLS_INFO.NROREPETIDA2;
                        }
                    }

                    // SEARCH is 1 only for the complete label. A row that the cascade left without
                    // a status has an empty status text and SEARCH 0.
                    Rows[CLS_INFO.SEARCH] = Rows[CLS_INFO.ESTATUS].ToString() == CLS_INFO.NOSENCUENTRACOMPLETO ? 1 : 0;

                    RowPrincipal.Rows.Add(Rows);
                }

                // Returned as a single table with no relation.
                DataSet DatosTabla = new DataSet
                {
                    Tables = { RowPrincipal }
                };

                return DatosTabla;
            }
            catch (Exception ex)
            {
                // Rethrows with the caught message as text only.
                throw new Exception(string.Format(ex.Message));
            }
        }

        /// <summary>
        /// Builds the two-table DataSet for GetRelacionCFDI. The summary table has one row per day,
        /// labelled much like the multi-company builder. The detail table has one row per day
        /// holding the four side counts and the over-threshold flag, both as text and as a number.
        /// </summary>
        private DataSet GenerarDatos(List<Diario> List)
        {
            try
            {
                DataRow Rows;
                DataTable RowPrincipal = new DataTable();

                RowPrincipal.Columns.Add(CLS_FieldCFDIFacturaDefinition.Column.Fecha, typeof(DateTime));
                RowPrincipal.Columns.Add(CLS_INFO.TOTALSAT, typeof(Int32));
                RowPrincipal.Columns.Add(CLS_INFO.TOTALBD, typeof(Int32));
                RowPrincipal.Columns.Add(CLS_INFO.SEARCH, typeof(int));
                RowPrincipal.Columns.Add(CLS_INFO.FECHAD);
                RowPrincipal.Columns.Add(CLS_INFO.ESTATUS);

                DataRow OtherRows;
                // Detail rows share the summary's Fecha column so the relation added at the end
                // can join them.
                DataTable OthersRowsInThePrincipalRow = new DataTable();

                OthersRowsInThePrincipalRow.Columns.Add(CLS_FieldCFDIFacturaDefinition.Column.Fecha, typeof(DateTime));
                OthersRowsInThePrincipalRow.Columns.Add(CLS_INFO.SATEMITIDAS, typeof(Int32));
                OthersRowsInThePrincipalRow.Columns.Add(CLS_INFO.SATRECIBIDA, typeof(Int32));
                OthersRowsInThePrincipalRow.Columns.Add(CLS_INFO.BDEMITIDAS, typeof(Int32));
                OthersRowsInThePrincipalRow.Columns.Add(CLS_INFO.BDRECIBIDAS, typeof(Int32));
                OthersRowsInThePrincipalRow.Columns.Add(CLS_INFO.MSJMASQUINI);
                OthersRowsInThePrincipalRow.Columns.Add(CLS_INFO.MASQUINIENTOS, typeof(short));

                foreach (Diario registro in List)
                {
                    Rows = RowPrincipal.NewRow();
                    OtherRows = OthersRowsInThePrincipalRow.NewRow();

                    OtherRows[CLS_FieldCFDIFacturaDefinition.Column.Fecha] = registro.Fecha;
                    OtherRows[CLS_INFO.SATEMITIDAS] = registro.CantidadEmitidosSAT;
                    OtherRows[CLS_INFO.SATRECIBIDA] = registro.CantidadRecibidoSAT;
                    OtherRows[CLS_INFO.BDEMITIDAS] = registro.CantidadEmitidosBD;
                    OtherRows[CLS_INFO.BDRECIBIDAS] = registro.CantidadRecibidosBD;
                    // Ninguno maps to an empty label, and Emitidos, Recibidos and Ambos map to
                    // their texts. The numeric column stores the same flag as 0 to 3.
                    OtherRows[CLS_INFO.MSJMASQUINI] = registro.MasQuinientos == Diario.TiposComprobante.Ninguno ? string.Empty : registro.MasQuinientos == Diario.TiposComprobante.Emitidos ? CLS_INFO.EMITIDAS : registro.MasQuinientos == Diario.TiposComprobante.Recibidos ? CLS_INFO.RECIBIDAS : CLS_INFO.BOTH;
                    OtherRows[CLS_INFO.MASQUINIENTOS] = (int)registro.MasQuinientos;

                    OthersRowsInThePrincipalRow.Rows.Add(OtherRows);

                    int CantidadSat = registro.CantidadEmitidosSAT + registro.CantidadRecibidoSAT;
                    int CantidadBD = registro.CantidadEmitidosBD + registro.CantidadRecibidosBD;

                    Rows[CLS_FieldCFDIFacturaDefinition.Column.Fecha] = registro.Fecha;
                    Rows[CLS_INFO.TOTALSAT] = CantidadSat;
                    Rows[CLS_INFO.TOTALBD] = CantidadBD;
                    Rows[CLS_INFO.FECHAD] = registro.Fecha.ToString(CLS_INFO.FORMAT_DATE);

                    // Uses the same cascade as the multi-company builder up to the final override.
                    if (CantidadSat == CantidadBD && registro.AnalisisExecutado == Diario.TiposComprobante.Ambos)
                    {
                        Rows[CLS_INFO.ESTATUS] = CLS_INFO.NOSENCUENTRACOMPLETO;
                    }
                    else if (registro.AnalisisExecutado != Diario.TiposComprobante.Ambos || CantidadBD > CantidadSat && registro.MasQuinientos == Diario.TiposComprobante.Ninguno)
                    {
                        if (registro.AnalisisExecutado == Diario.TiposComprobante.Ninguno || registro.CantidadEmitidosSAT < registro.CantidadEmitidosBD && registro.CantidadRecibidoSAT < registro.CantidadRecibidosBD)
                        {
                            Rows[CLS_INFO.ESTATUS] = CLS_INFO.LBLCOMPLETOSCAPTURADOS;
                        }
                        else if (registro.AnalisisExecutado == Diario.TiposComprobante.Emitidos || registro.AnalisisExecutado == Diario.TiposComprobante.Ambos)
                        {
                            if (registro.Actualizado == Diario.TiposComprobante.Emitidos || registro.Actualizado == Diario.TiposComprobante.Ambos || registro.CantidadEmitidosSAT >= registro.CantidadEmitidosBD)
                            {
                                if (registro.AnalisisExecutado != Diario.TiposComprobante.Recibidos || registro.CantidadRecibidoSAT < registro.CantidadRecibidosBD)
                                {
                                    Rows[CLS_INFO.ESTATUS] = CLS_INFO.NROAMABS;
                                }
                            }
                            else
                            {
                                Rows[CLS_INFO.ESTATUS] = CLS_INFO.COMPINCOMPLETASAMBS;
                            }
                        }
                        else
                        {
                            Rows[CLS_INFO.ESTATUS] = CLS_INFO.COMPINCOMPLETASAMBS;
                        }
                    }

                    else if (CantidadBD > CantidadSat && registro.MasQuinientos != Diario.TiposComprobante.Ninguno)
                    {
                        if ((registro.CantidadEmitidosSAT != registro.CantidadEmitidosBD && registro.MasQuinientos != Diario.TiposComprobante.Recibidos))
                            Rows[CLS_INFO.ESTATUS] = CLS_INFO.COMPINCOMPLETASAMBS500;

                        else if ((registro.MasQuinientos != Diario.TiposComprobante.Emitidos && registro.CantidadRecibidoSAT != registro.CantidadRecibidosBD))
                            Rows[CLS_INFO.ESTATUS] = CLS_INFO.COMPINCOMPLETARBS500;
                    }
                    else
                    {
                        if (CantidadSat > CantidadBD)
                        {
                            if (registro.CantidadEmitidosSAT > registro.CantidadEmitidosBD && registro.CantidadRecibidoSAT > registro.CantidadRecibidosBD && registro.CantidadEmitidosSAT + registro.CantidadRecibidoSAT < 2000)
                                Rows[CLS_INFO.ESTATUS] = CLS_INFO.NROREPETIDA;
                            else if (registro.CantidadEmitidosSAT > registro.CantidadEmitidosBD)
                                Rows[CLS_INFO.ESTATUS] = registro.CantidadEmitidosSAT > 2000 ? CLS_INFO.NROAMABS500 : CLS_INFO.NROAMBS500;
                            else if (registro.CantidadRecibidoSAT > registro.CantidadRecibidosBD)
                                Rows[CLS_INFO.ESTATUS] = registro.CantidadRecibidoSAT > 2000 ? CLS_INFO.NROARBS500 : CLS_INFO.NROARBS520;
                        }
                        // There is no divisibility test here. In this branch CantidadSat already
                        // exceeds CantidadBD, so when both totals are non-zero and the gap is
                        // under 2000 the label is NROREPETIDA2.
                        if (CantidadSat != 0 && CantidadBD != 0 && CantidadSat - CantidadBD < 2000)
                        {
                            if (CantidadBD > CantidadSat)
                                Rows[CLS_INFO.ESTATUS] = CLS_INFO.LBLCOMPLETOSCAPTURADOS;
                            else
                                Rows[CLS_INFO.ESTATUS] = CLS_INFO.NROREPETIDA2;
                        }
                    }

                    // SEARCH marks only the complete label, as in the other builders.
                    Rows[CLS_INFO.SEARCH] = Rows[CLS_INFO.ESTATUS].ToString() == CLS_INFO.NOSENCUENTRACOMPLETO ? 1 : 0;

                    RowPrincipal.Rows.Add(Rows);
                }

                DataSet DatosTabla = new DataSet
                {
                    Tables = { RowPrincipal, OthersRowsInThePrincipalRow }
                };

                // Joins each summary row to its detail row by date without creating constraints,
                // so no unique key is added to either table. Both tables get exactly one row per
                // Diario, so each parent has one child.
                DataRelation Relacion = new DataRelation(CLS_INFO.KEY_RELATION, RowPrincipal.Columns[CLS_FieldCFDIFacturaDefinition.Column.Fecha], OthersRowsInThePrincipalRow.Columns[CLS_FieldCFDIFacturaDefinition.Column.Fecha], false);
                DatosTabla.Relations.Add(Relacion);

                return DatosTabla;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(ex.Message));
            }
        }

        /// <summary>
        /// Builds the two-table DataSet for GetRelacionCFDIWS with its own status rules. The detail
        /// table here never fills the over-threshold label or number, which leaves those cells
        /// empty.
        /// </summary>
        private DataSet GenerarDatos2(List<Diario> List)
        {
            try
            {
                DataRow Rows;
                DataTable RowPrincipal = new DataTable();

                RowPrincipal.Columns.Add(CLS_FieldCFDIFacturaDefinition.Column.Fecha, typeof(DateTime));
                RowPrincipal.Columns.Add(CLS_INFO.TOTALSAT, typeof(Int32));
                RowPrincipal.Columns.Add(CLS_INFO.TOTALBD, typeof(Int32));
                RowPrincipal.Columns.Add(CLS_INFO.SEARCH, typeof(int));
                RowPrincipal.Columns.Add(CLS_INFO.FECHAD);
                RowPrincipal.Columns.Add(CLS_INFO.ESTATUS);

                DataRow OtherRows;
                DataTable OthersRowsInThePrincipalRow = new DataTable();

                OthersRowsInThePrincipalRow.Columns.Add(CLS_FieldCFDIFacturaDefinition.Column.Fecha, typeof(DateTime));
                OthersRowsInThePrincipalRow.Columns.Add(CLS_INFO.SATEMITIDAS, typeof(Int32));
                OthersRowsInThePrincipalRow.Columns.Add(CLS_INFO.SATRECIBIDA, typeof(Int32));
                OthersRowsInThePrincipalRow.Columns.Add(CLS_INFO.BDEMITIDAS, typeof(Int32));
                OthersRowsInThePrincipalRow.Columns.Add(CLS_INFO.BDRECIBIDAS, typeof(Int32));
                OthersRowsInThePrincipalRow.Columns.Add(CLS_INFO.MSJMASQUINI);
                OthersRowsInThePrincipalRow.Columns.Add(CLS_INFO.MASQUINIENTOS, typeof(short));

                foreach (Diario registro in List)
                {
                    Rows = RowPrincipal.NewRow();

                    OtherRows = OthersRowsInThePrincipalRow.NewRow();
                    OtherRows[CLS_FieldCFDIFacturaDefinition.Column.Fecha] = registro.Fecha;
                    OtherRows[CLS_INFO.SATEMITIDAS] = registro.CantidadEmitidosSAT;
                    OtherRows[CLS_INFO.SATRECIBIDA] = registro.CantidadRecibidoSAT;
                    OtherRows[CLS_INFO.BDEMITIDAS] = registro.CantidadEmitidosBD;
                    OtherRows[CLS_INFO.BDRECIBIDAS] = registro.CantidadRecibidosBD;
                    OthersRowsInThePrincipalRow.Rows.Add(OtherRows);

                    int CantidadSat = registro.CantidadEmitidosSAT + registro.CantidadRecibidoSAT;
                    int CantidadBD = registro.CantidadEmitidosBD + registro.CantidadRecibidosBD;

                    Rows[CLS_FieldCFDIFacturaDefinition.Column.Fecha] = registro.Fecha;
                    Rows[CLS_INFO.TOTALSAT] = CantidadSat;
                    Rows[CLS_INFO.TOTALBD] = CantidadBD;
                    Rows[CLS_INFO.FECHAD] = registro.Fecha.ToString(CLS_INFO.FORMAT_DATE);

                    if (CantidadSat == CantidadBD && registro.AnalisisExecutado == Diario.TiposComprobante.Ambos)
                    {
                        Rows[CLS_INFO.ESTATUS] = CLS_INFO.NOSENCUENTRACOMPLETO;
                    }
                    else if (registro.AnalisisExecutado != Diario.TiposComprobante.Ambos || CantidadBD > CantidadSat || CantidadBD == 0 && CantidadSat == 0)
                    {
                        // Inside, the first matching rule wins. Example: analysed Emitidos only,
                        // flag Emitidos and zero emitted SAT invoices give COMPINCOMPLETARBS500.
                        // Analysed Emitidos with other values reaches the later Emitidos rule and
                        // gets the same label.
                        if (registro.AnalisisExecutado == Diario.TiposComprobante.Ninguno && registro.MasQuinientos == Diario.TiposComprobante.Ninguno)
                        {
                            Rows[CLS_INFO.ESTATUS] = CLS_INFO.COMPINCOMPLETASAMBS500;
                        }
                        else if (registro.AnalisisExecutado == Diario.TiposComprobante.Emitidos && registro.MasQuinientos == Diario.TiposComprobante.Emitidos && registro.CantidadEmitidosSAT == 0)
                        {
                            Rows[CLS_INFO.ESTATUS] = CLS_INFO.COMPINCOMPLETARBS500;
                        }
                        else if (registro.AnalisisExecutado == Diario.TiposComprobante.Recibidos && registro.MasQuinientos == Diario.TiposComprobante.Recibidos && registro.CantidadRecibidoSAT == 0)
                        {
                            Rows[CLS_INFO.ESTATUS] = CLS_INFO.COMPINCOMPLETASAMBS500;
                        }
                        else if (registro.AnalisisExecutado == Diario.TiposComprobante.Emitidos && registro.AnalisisExecutado != Diario.TiposComprobante.Ambos)
                        {
                            Rows[CLS_INFO.ESTATUS] = CLS_INFO.COMPINCOMPLETARBS500;
                        }
                        else if (registro.AnalisisExecutado == Diario.TiposComprobante.Recibidos && registro.AnalisisExecutado != Diario.TiposComprobante.Ambos)
                        {
                            Rows[CLS_INFO.ESTATUS] = CLS_INFO.COMPINCOMPLETASAMBS500;
                        }
                        else if (registro.CantidadRecibidoSAT < registro.CantidadRecibidosBD)
                        {
                            // In lists built by GetData, MasQuinientos is only set alongside
                            // AnalisisExecutado. So these count rules are reached only when both
                            // sides were analysed, and a day that matches none of them keeps an
                            // empty status.
                            Rows[CLS_INFO.ESTATUS] = CLS_INFO.COMPINCOMPLETARBS500;
                        }
                        else if (registro.CantidadEmitidosSAT < registro.CantidadEmitidosBD)
                        {
                            Rows[CLS_INFO.ESTATUS] = CLS_INFO.COMPINCOMPLETASAMBS500;
                        }
                    }
                    else if (CantidadBD < CantidadSat)
                    {
                        // SAT is ahead. The side labels are the same as in the other builders, and
                        // then an override for non-zero totals names the first side, emitted
                        // before received, whose gap is under 2000. Example: SAT 100 + 50 and
                        // database 90 + 50 give an emitted gap of 10, so NROAMBS2.
                        if (registro.CantidadEmitidosSAT > registro.CantidadEmitidosBD && registro.CantidadRecibidoSAT > registro.CantidadRecibidosBD && registro.CantidadRecibidoSAT + registro.CantidadEmitidosSAT < 2000)
                            Rows[CLS_INFO.ESTATUS] = CLS_INFO.NROREPETIDA;
                        else if (registro.CantidadEmitidosSAT > registro.CantidadEmitidosBD)
                            Rows[CLS_INFO.ESTATUS] = registro.CantidadEmitidosSAT > 2000 ? CLS_INFO.NROAMABS500 : CLS_INFO.NROAMBS500;
                        else if (registro.CantidadRecibidoSAT > registro.CantidadRecibidosBD)
                            Rows[CLS_INFO.ESTATUS] = registro.CantidadRecibidoSAT > 2000 ? CLS_INFO.NROARBS500 : CLS_INFO.NROARBS520;

                        if (CantidadSat != 0 && CantidadBD != 0)
                        {
                            if (registro.CantidadEmitidosSAT > registro.CantidadEmitidosBD && registro.CantidadEmitidosSAT - registro.CantidadEmitidosBD < 2000)
                                Rows[CLS_INFO.ESTATUS] = CLS_INFO.NROAMBS2;
                            else if (registro.CantidadRecibidoSAT > registro.CantidadRecibidosBD && registro.CantidadRecibidoSAT - registro.CantidadRecibidosBD < 2000)
                                Rows[CLS_INFO.ESTATUS] = CLS_INFO.NROARBS2;
                        }
                    }
                    else
                    {
                        Rows[CLS_INFO.ESTATUS] = CLS_INFO.NOSENCUENTRACOMPLETO;
                    }

                    // A day left without a status gets SAT 0 here, as in the other builders.
                    Rows[CLS_INFO.SEARCH] = Rows[CLS_INFO.ESTATUS].ToString() == CLS_INFO.NOSENCUENTRACOMPLETO ? 1 : 0;

                    RowPrincipal.Rows.Add(Rows);
                }

                DataSet DatosTabla = new DataSet
                {
                    Tables = { RowPrincipal, OthersRowsInThePrincipalRow }
                };

                // Same date relation as in GenerarDatos, again without constraints.
                DataRelation Relacion = new DataRelation(CLS_INFO.KEY_RELATION, RowPrincipal.Columns[CLS_FieldCFDIFacturaDefinition.Column.Fecha], OthersRowsInThePrincipalRow.Columns[CLS_FieldCFDIFacturaDefinition.Column.Fecha], false);
                DatosTabla.Relations.Add(Relacion);

                return DatosTabla;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(ex.Message));
            }
        }
        #endregion
        #region Class
        /// <summary>
        /// Per-day accumulator filled by GetData and GetDataMultiEmp. It holds four counts (SAT and
        /// database, emitted and received) and three flags telling which receipt types had a stored
        /// record, were updated, or carried the over-threshold mark.
        /// </summary>
        public class Diario
        {
            private DateTime _Fecha;
            public DateTime Fecha
            {
                get { return this._Fecha; }
                set { this._Fecha = value; }
            }

            /// <summary>
            /// Filled from the Cantidad of the day's stored Emitidos record; a later record of the
            /// same day and type replaces it.
            /// </summary>
            private Int32 _CantidadEmitidosSAT;
            public Int32 CantidadEmitidosSAT
            {
                get { return this._CantidadEmitidosSAT; }
                set { this._CantidadEmitidosSAT = value; }
            }

            private Int32 _CantidadRecibidoSAT;
            public Int32 CantidadRecibidoSAT
            {
                get { return this._CantidadRecibidoSAT; }
                set { this._CantidadRecibidoSAT = value; }
            }

            /// <summary>
            /// Filled from the emitted summary query's Numero column.
            /// </summary>
            private Int32 _CantidadEmitidosBD;
            public Int32 CantidadEmitidosBD
            {
                get { return this._CantidadEmitidosBD; }
                set { this._CantidadEmitidosBD = value; }
            }

            private Int32 _CantidadRecibidosBD;
            public Int32 CantidadRecibidosBD
            {
                get { return this._CantidadRecibidosBD; }
                set { this._CantidadRecibidosBD = value; }
            }

            /// <summary>
            /// Set for every stored record of the day, so Ninguno means no SAT record exists for
            /// that date.
            /// </summary>
            private TiposComprobante _AnalisisExecutado;
            public TiposComprobante AnalisisExecutado
            {
                get { return this._AnalisisExecutado; }
                set { this._AnalisisExecutado = value; }
            }

            /// <summary>
            /// Changed only by records whose Actualizado is true.
            /// </summary>
            private TiposComprobante _Actualizado;
            public TiposComprobante Actualizado
            {
                get { return this._Actualizado; }
                set { this._Actualizado = value; }
            }

            /// <summary>
            /// Changed only by records flagged MasQuinientos. The builders use it to choose the
            /// over-threshold labels.
            /// </summary>
            private TiposComprobante _MasQuinientos;
            public TiposComprobante MasQuinientos
            {
                get { return this._MasQuinientos; }
                set { this._MasQuinientos = value; }
            }

            /// <summary>
            /// Every day starts with zero counts and every flag at Ninguno, which the builders read
            /// as nothing recorded.
            /// </summary>
            public Diario(DateTime Fecha)
            {
                this.Fecha = Fecha;
                this.CantidadEmitidosSAT = 0;
                this.CantidadRecibidoSAT = 0;
                this.CantidadEmitidosBD = 0;
                this.CantidadRecibidosBD = 0;
                this.AnalisisExecutado = TiposComprobante.Ninguno;
                this.Actualizado = TiposComprobante.Ninguno;
                this.MasQuinientos = TiposComprobante.Ninguno;
            }

            /// <summary>
            /// Values run from 0 to 3, and Ambos equals Emitidos plus Recibidos numerically. The
            /// code combines flags by comparison, not arithmetic, and writes the number into the
            /// detail table's MASQUINIENTOS column.
            /// </summary>
            public enum TiposComprobante
            {
                Ninguno = 0,
                Emitidos = 1,
                Recibidos = 2,
                Ambos = 3
            }
        } 
        #endregion
    }
}
