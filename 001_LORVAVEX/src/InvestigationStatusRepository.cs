/*
 * Reads and writes rows of the HistorialEstatusInvestigacionArticulo69_s book, each holding an RFC
 * with a status, type, origin, comments and modification date. Most methods create a fresh
 * CLS_MAESTRA on this instance's connection string, resolve the header table name again and skip
 * the database work if it comes back empty. Writes go through the eBOOK Functions with a field
 * list, reads go through SqlHelper with built SQL, and rows become info objects through
 * MapRowToStatus. SeedDefaultStatuses fills an empty history from two Articulo69 data-access lists
 * by calling InsertStatus once per source row. The database and mapping methods each catch any
 * exception and rethrow a new Exception carrying only its message.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP;
using System.Data;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Articulo69;


using LORVAVEX.PROCNASA;
using LORVAVEX.PROCNASA.DataAccess;
using LORVAVEX.PROCNASA.BusinessLayer;
using static LORVAVEX.PROCNASA.GLOBAL;

using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using static LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums;


/// <summary>
/// Holds the connection string plus the header and detail table names resolved at construction;
/// several methods re-resolve the header name on each call and overwrite that field.
/// </summary>
sealed internal class InvestigationStatusRepository
{

    /// <summary>
    /// CLS_MAESTRA
    /// </summary>
    public LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA masterData;

    /// <summary>
    /// HistorialEstatusInvestigacionArticulo69_TableName
    /// </summary>
    private string vfHistorialEstatusInvestigacionArticulo69_TableName;

    private string _ParentConnectionString;

    private String vfHistorialEstatusInvestigacionArticulo69_DetailTableName;

    public InvestigationStatusRepository()
    {

        // Without CONFIG.SystemConnectionString nothing here is initialised, but most methods
        // re-resolve the table name on their own later.
        if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
        {
            SetConnectionString(CONFIG.SystemConnectionString);

            masterData = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
            // This constructor lookup runs on masterData without assigning a connection string,
            // unlike the per-call lookups below, which set eBOOK.ConnectionString first.
            vfHistorialEstatusInvestigacionArticulo69_TableName = this.masterData.GetHeaderTableName("HistorialEstatusInvestigacionArticulo69_s");
            vfHistorialEstatusInvestigacionArticulo69_DetailTableName = this.masterData.GetDetailTableName("HistorialEstatusInvestigacionArticulo69_s");
        }
    }

    public string GetConnectionString()
    {

        return _ParentConnectionString;

    }

    public void SetConnectionString(string strCADENA)
    {

        _ParentConnectionString = strCADENA;

    }

    public List<CLS_HistorialEstatusInvestigacionArticulo69Info> GetAllStatuses()
    {
        try
        {

            CLS_HistorialEstatusInvestigacionArticulo69Info info = new CLS_HistorialEstatusInvestigacionArticulo69Info();

            LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA eBOOK = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
            // The lookup is given the connection string current at call time, so a value set
            // through SetConnectionString after construction is used.
            eBOOK.ConnectionString = GetConnectionString();
            String TableName = eBOOK.GetHeaderTableName("HistorialEstatusInvestigacionArticulo69_s");

            List<CLS_HistorialEstatusInvestigacionArticulo69Info> localList = new List<CLS_HistorialEstatusInvestigacionArticulo69Info>();

            // An unresolved table name yields an empty list, not null, which is what
            // SeedDefaultStatuses tests with Count.
            if (!string.IsNullOrEmpty(TableName))
            {


                DataTable dt = new DataTable();
                // Reads every row with no filter and maps each one in the order returned.
                dt = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format("Select * from {0} ", TableName), GetConnectionString());
                foreach (DataRow dr in dt.Rows)
                {
                    //// ----------------------------> Rellena datos en objeto de salida <----------------------------
                    localList.Add(MapRowToStatus(dr));
                }
            }

            return localList;
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message);
        }
    }

    public CLS_HistorialEstatusInvestigacionArticulo69Info MapRowToStatus(DataRow row)
    {
        try
        {

            CLS_HistorialEstatusInvestigacionArticulo69Info localInfo = new CLS_HistorialEstatusInvestigacionArticulo69Info();
            // Each column is copied only when it is not DBNull, so NULL columns keep the object's
            // default values; Comentarios is never read here.
            if (row["Id"] != DBNull.Value)
            {
                localInfo.Id = Convert.ToInt32(row["Id"]);
            }
            if (row["RFC"] != DBNull.Value)
            {
                localInfo.RFC = Convert.ToString(row["RFC"]);
            }

            if (row["Estatus"] != DBNull.Value)
            {
                localInfo.Estatus = Convert.ToString(row["Estatus"]);
            }

            if (row["Tipo"] != DBNull.Value)
            {
                localInfo.Tipo = Convert.ToString(row["Tipo"]);
            }

            // A non-null date whose text is empty becomes DateTime.MinValue; otherwise
            // Convert.ToDateTime converts it, and an unparsable value throws.
            if (row["FechaModificacionEstatus"] != DBNull.Value)
            {
                if (!string.IsNullOrEmpty(row["FechaModificacionEstatus"].ToString()))
                {
                    localInfo.FechaModificacionEstatus = Convert.ToDateTime(row["FechaModificacionEstatus"]);

                }else
                    localInfo.FechaModificacionEstatus = DateTime.MinValue;
            }


            if (row["Origen"] != DBNull.Value)
            {
                localInfo.Origen = Convert.ToString(row["Origen"]);
            }



            return localInfo;

        }catch (Exception ex)
        {
            throw new Exception(ex.Message);
        }


    }

    public int InsertStatus(CLS_HistorialEstatusInvestigacionArticulo69Info info)
    {
        try
        {
            if (info != null)
            {
                List<CLS_FieldValues> fieldList = new List<CLS_FieldValues>();

                // ToString is called on every string property, so a null RFC, Estatus,
                // Comentarios, Tipo or Origen throws NullReferenceException, which is rethrown as
                // a plain Exception.
                fieldList.Add(new CLS_FieldValues("RFC", info.RFC.ToString(), FieldType.TextField));
                fieldList.Add(new CLS_FieldValues("Estatus", info.Estatus.ToString(), FieldType.TextField));
                fieldList.Add(new CLS_FieldValues("Comentarios", info.Comentarios.ToString(), FieldType.TextField));
                fieldList.Add(new CLS_FieldValues("Tipo", info.Tipo.ToString(), FieldType.TextField));
                // The date is sent as its ToString text, which follows the current culture's date
                // format.
                fieldList.Add(new CLS_FieldValues("FechaModificacionEstatus", info.FechaModificacionEstatus.ToString(), FieldType.DateField));
                fieldList.Add(new CLS_FieldValues("Origen", info.Origen.ToString(), FieldType.TextField));
             
                
                LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA eBOOK = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
                eBOOK.ConnectionString = GetConnectionString();
                // Re-resolving overwrites the instance field, so after any call it holds the name
                // from the most recent lookup.
                vfHistorialEstatusInvestigacionArticulo69_TableName = eBOOK.GetHeaderTableName("HistorialEstatusInvestigacionArticulo69_s");

                if (!string.IsNullOrEmpty(vfHistorialEstatusInvestigacionArticulo69_TableName))
                {
                    // The insert is addressed by book name; the resolved table name only decides
                    // whether the insert happens.
                    return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook("HistorialEstatusInvestigacionArticulo69_s", fieldList, null, GetConnectionString());
                }

            }
            // Null info or an unresolved table name returns 0. UpdateStatus and CountRecordsById
            // return int.MinValue in the same situations, so each caller must check for that
            // method's own sentinel.
            return 0;
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message);
        }

    }

    public int UpdateStatus(CLS_HistorialEstatusInvestigacionArticulo69Info info)
    {
        try
        {
            if (info != null)
            {
                List<CLS_FieldValues> fieldList = new List<CLS_FieldValues>();

                fieldList.Add(new CLS_FieldValues("RFC", info.RFC.ToString(), FieldType.TextField));
                fieldList.Add(new CLS_FieldValues("Estatus", info.Estatus.ToString(), FieldType.TextField));
                fieldList.Add(new CLS_FieldValues("Comentarios", info.Comentarios.ToString(), FieldType.TextField));
                fieldList.Add(new CLS_FieldValues("Tipo", info.Tipo.ToString(), FieldType.TextField));
                fieldList.Add(new CLS_FieldValues("FechaModificacionEstatus", info.FechaModificacionEstatus.ToString(), FieldType.DateField));
                fieldList.Add(new CLS_FieldValues("Origen", info.Origen.ToString(), FieldType.TextField));
                
                LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA eBOOK = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
                eBOOK.ConnectionString = GetConnectionString();
                vfHistorialEstatusInvestigacionArticulo69_TableName = eBOOK.GetHeaderTableName("HistorialEstatusInvestigacionArticulo69_s");

                if (!string.IsNullOrEmpty(vfHistorialEstatusInvestigacionArticulo69_TableName))
                {
                    // The row to change is selected by info.Id, and all six fields are rewritten.
                    return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook("HistorialEstatusInvestigacionArticulo69_s", fieldList, null, info.Id, GetConnectionString());
                }

            }
            return int.MinValue;
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message);
        }

    }

    public int CountRecordsById(int id)
    {
        try
        {
            LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA eBOOK = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
            eBOOK.ConnectionString = GetConnectionString();
            vfHistorialEstatusInvestigacionArticulo69_TableName = eBOOK.GetHeaderTableName("HistorialEstatusInvestigacionArticulo69_s");

            if (!string.IsNullOrEmpty(vfHistorialEstatusInvestigacionArticulo69_TableName))
            {
                // The filter column is NUM_DOC, not Id, and the int id is formatted straight into
                // the SQL text.
                return Convert.ToInt32(LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteScalar(String.Format("SELECT Count(*) FROM {0} WHERE NUM_DOC = {1}", vfHistorialEstatusInvestigacionArticulo69_TableName, id), GetConnectionString()));
            }

            return int.MinValue;
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message);
        }
    }


    public DataTable QueryStatusTable(string str_Rfc)
    {
        DataTable localDataTable = new DataTable();
        StringBuilder localSQLCommand;
        localSQLCommand = new StringBuilder();

        try
        {

            LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA eBOOK = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
            eBOOK.ConnectionString = GetConnectionString();
            vfHistorialEstatusInvestigacionArticulo69_TableName = eBOOK.GetHeaderTableName("HistorialEstatusInvestigacionArticulo69_s");

            if (!string.IsNullOrEmpty(vfHistorialEstatusInvestigacionArticulo69_TableName))
            {
                localSQLCommand.AppendLine(" SELECT ");
                localSQLCommand.AppendLine(String.Format(" * FROM {0}  ", vfHistorialEstatusInvestigacionArticulo69_TableName));
                // A null RFC is treated as an empty string, and single quotes are doubled so the
                // value stays inside the SQL literal; for example AB'C becomes AB''C.
                localSQLCommand.AppendLine(String.Format("  WHERE  RFC = '{0}' ", (str_Rfc ?? string.Empty).Replace("'", "''")));
                return localDataTable = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(localSQLCommand.ToString(), GetConnectionString());
            }
            // With no table name, an empty DataTable without columns is returned instead of null.
            return localDataTable;
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message);
        }

    }

    /// <summary>
    /// Seeds only when GetAllStatuses returns an empty list. It returns true after seeding, even if
    /// both sources were empty, and false when the history already has rows.
    /// </summary>
    public bool SeedDefaultStatuses()
    {
        try
        {
            CLS_HistorialEstatusInvestigacionArticulo69Info info;

            // If the table name is unresolved, this list is empty, so seeding still runs and each
            // InsertStatus call then returns 0 without writing.
            List<CLS_HistorialEstatusInvestigacionArticulo69Info> currentList = GetAllStatuses();

            if (currentList != null && currentList.Count <= 0)
            {
                // One info object is reused, and its fields are reassigned from the current source
                // row before each InsertStatus call.
                info = new CLS_HistorialEstatusInvestigacionArticulo69Info();

                CLS_Articulo69DAL localCLS_Articulo69DAL = new CLS_Articulo69DAL();
                DataTable dt = localCLS_Articulo69DAL.GetLista_RFCHistorialEstatus();

                if (dt != null)
                {
                    if (dt.Rows.Count > 0)
                    {
                        foreach (DataRow dr in dt.Rows)
                        {
                            info.RFC = dr["RFC"].ToString();
                            info.Estatus = dr["Estado"].ToString();
                            info.Tipo = dr["Tipo"].ToString();
                            // Every seeded row gets the same fixed comment text.
                            info.Comentarios = "CREADO DESDE LA APP DE Artículo 69";
                            // Fecha is converted through its string form; an empty or unparsable
                            // value throws, which stops the rest of the seeding while keeping the
                            // rows already inserted.
                            info.FechaModificacionEstatus = Convert.ToDateTime(dr["Fecha"].ToString());
                            info.Origen = dr["Origen"].ToString();
                            InsertStatus(info);
                        }

                    }
                }

                // The second source is read and inserted after the first, whether or not the first
                // produced any rows.
                CLS_Articulo69BDAL localCLS_Articulo69BDAL = new CLS_Articulo69BDAL();
                DataTable dtHistorial = localCLS_Articulo69BDAL.GetListaRFCHistorial();

                if (dtHistorial != null)
                {
                    if (dtHistorial.Rows.Count > 0)
                    {
                        foreach (DataRow dr in dtHistorial.Rows)
                        {
                            info.RFC = dr["RFC"].ToString();
                            info.Estatus = dr["Estado"].ToString();
                            info.Tipo = dr["Tipo"].ToString();
                            info.Comentarios = "CREADO DESDE LA APP DE Artículo 69";
                            info.FechaModificacionEstatus = Convert.ToDateTime(dr["Fecha"].ToString());
                            info.Origen = dr["Origen"].ToString();
                            InsertStatus(info);
                        }

                    }
                }
                return true;
            }

            return false;
        }

        catch (Exception ex)
        {
            // Errors from either source or from any insert reach the caller only as a new
            // Exception with the original message.
            throw new Exception(ex.Message);
        }
    }
}
