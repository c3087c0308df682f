/*
 * Reads and writes monthly diesel quota rows (year, month, quota, diesel price) for one eBOOK
 * book. The constructor takes the connection string from CONFIG and resolves the physical table
 * name from the book name. Inserts and updates send a field list to Functions.InsertinBook or
 * UpdateinBook, while the count and single-row read build SQL against the resolved table name and
 * run it through SqlHelper. The insert, update, count, read and mapping methods each catch any
 * failure and rethrow a new Exception whose text is a CLS_CuotasAnualesDiesel_Params format string
 * with the inner message substituted.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using LORVAVEX.PROCNASA.BusinessLayer.Params;
using static LORVAVEX.PROCNASA.GLOBAL;
using LORVAVEX.PROCNASA.DataAccess;

using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using static LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CalculoDiesel;

/// <summary>
/// Mantenimiento para la tabla: CuotasAnualesDiesel 
/// </summary>
internal sealed class AnnualDieselQuotaRepository
{
    #region Coleccion de todos los campos de la tabla: CuotasAnualesDiesel

    // #Id
    // #Anio
    // #Mes
    // #Cuota
    // #PrecioDiesel

    #endregion

    #region Propiedades del Objeto

    /// <summary>
    /// CLS_MAESTRA
    /// </summary>
    public LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA masterData;

    /// <summary>
    /// TableName
    /// </summary>
    private string vfTableName;

    /// <summary>
    /// ConnectionString - Cadena de conexión.
    /// </summary>
    private string _ParentConnectionString;

    #endregion Propiedades del Objeto

    
    #region Constructor

    /// <summary>
    /// constructor
    /// </summary>
    public AnnualDieselQuotaRepository()
    {
        // With no CONFIG connection string, the connection string, masterData and vfTableName all
        // stay null. CountQuotaById then returns 0 and GetQuotaById throws the table-not-returned
        // message, while insert and update still run with a null connection string.
        if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
        {
            SetConnectionString(CONFIG.SystemConnectionString);

            masterData = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
            // Every SQL statement in this class targets the table that the master metadata maps
            // the book name to, so nothing here hard-codes a physical table.
            vfTableName = this.masterData.GetHeaderTableName(CLS_CuotasAnualesDiesel_Params.s_Bookname);
        }
    }

    #endregion

   
    #region Métodos de acceso a datos Básicos ADD+UPDATE+GET
    
    /// <summary>
    /// GetConnectionString
    /// </summary>
    public string GetConnectionString()
    {
        // Every data method reads the connection string through this getter at call time, so a
        // value set after construction takes effect on the next call.
        return _ParentConnectionString;
    }

    /// <summary>
    /// SetConnectionString.
    /// </summary>
    public void SetConnectionString(string strCADENA)
    {
        // Overrides the CONFIG value that the constructor stored; this does not re-resolve
        // vfTableName.
        _ParentConnectionString = strCADENA;
    }

    /// <summary>
    /// Guarda información en CuotasAnualesDiesel
    /// </summary>
    public int InsertQuota(CLS_CuotaAnualDiesel_Info  info)
    {
        
        try
        {
            if (info != null)
            {
                // Id is not among the fields sent, and the int returned by InsertinBook is passed
                // back to the caller unchanged.
                List<CLS_FieldValues> fieldList = new List<CLS_FieldValues>();

                // All four values are converted to text with ToString and tagged NumberField;
                // decimal ToString follows the current culture, so for example 12.5 is written
                // with that culture's decimal separator.
                fieldList.Add(new CLS_FieldValues("Anio", info.Anio.ToString(), FieldType.NumberField));
                fieldList.Add(new CLS_FieldValues("Mes", info.Mes.ToString(), FieldType.NumberField));
                fieldList.Add(new CLS_FieldValues("Cuota", info.Cuota.ToString(), FieldType.NumberField));
                fieldList.Add(new CLS_FieldValues("PrecioDiesel", info.PrecioDiesel.ToString(), FieldType.NumberField));
                
                return Functions.InsertinBook(CLS_CuotasAnualesDiesel_Params.s_Bookname, fieldList, null, GetConnectionString());

            }
            else
                throw new Exception(CLS_CuotasAnualesDiesel_Params.SE_ELEMENTONULO_MESS);
        }
        catch (Exception ex)
        {
            // The null-info exception thrown just above is caught here as well, so callers receive
            // the save-error format with the null message inside, never the bare null message.
            throw new Exception(string.Format(CLS_CuotasAnualesDiesel_Params.SE_EXCEPTION_GUARDAR_MESS, ex.Message));
        }
        
    }

    /// <summary>
    /// Actualiza información en CuotasAnualesDiesel
    /// </summary>
    public int UpdateQuota(CLS_CuotaAnualDiesel_Info info)
    {
        try
        {
            if (info != null)
            {
                List<CLS_FieldValues> fieldList = new List<CLS_FieldValues>();

                fieldList.Add(new CLS_FieldValues("Anio", info.Anio.ToString(), FieldType.NumberField));
                fieldList.Add(new CLS_FieldValues("Mes", info.Mes.ToString(), FieldType.NumberField));
                fieldList.Add(new CLS_FieldValues("Cuota", info.Cuota.ToString(), FieldType.NumberField));
                fieldList.Add(new CLS_FieldValues("PrecioDiesel", info.PrecioDiesel.ToString(), FieldType.NumberField));

                // The row to rewrite is chosen by info.Id, which is passed apart from the field
                // list; the same four fields as InsertQuota are written.
                return Functions.UpdateinBook(CLS_CuotasAnualesDiesel_Params.s_Bookname, fieldList, null, info.Id, GetConnectionString());

            }
            else
                throw new Exception(CLS_CuotasAnualesDiesel_Params.SE_ELEMENTONULO_MESS);
        }
        catch (Exception ex)
        {
            throw new Exception(string.Format(CLS_CuotasAnualesDiesel_Params.SE_EXCEPTION_ACTUALIZAR_MESS, ex.Message));
        }
    }

    /// <summary>
    /// Retorna el total de registros de CuotasAnualesDiesel
    /// Filtrado por id
    /// </summary>
    public int CountQuotaById(int id)
    {
        try
        {
            if (!string.IsNullOrEmpty(vfTableName))
            {
                // The scalar is converted to int, and a result of 0 means no row has that id.
                return Convert.ToInt32(SqlHelper.ExecuteScalar(String.Format("SELECT COUNT(1) FROM {0} WHERE Id={1}", vfTableName, id), GetConnectionString()));
            }
            else
            {
                // An unresolved table name yields 0 here, whereas GetQuotaById throws in the same
                // case.
                return 0;
            }
        }
        catch (Exception ex)
        {
            throw new Exception(string.Format(CLS_CuotasAnualesDiesel_Params.SE_EXCEPTION_TOTALPORID_MESS, ex.Message));
        }
    }

    /// <summary>
    /// Retorna el registro de CuotasAnualesDiesel
    /// Filtrado por id
    /// </summary>
    public CLS_CuotaAnualDiesel_Info GetQuotaById(long id)
    {
        try
        {
            if (!string.IsNullOrEmpty(vfTableName))
            {
                // If several rows match, only the first is mapped; no match returns null, so
                // callers must check for null.
                DataTable dt = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE Id = '{1}' ", vfTableName, id), GetConnectionString());

                if (dt != null && dt.Rows.Count > 0)
                    return MapRowToQuota(dt.Rows[0]);
                else
                    return null;

            }
            else 
                throw new Exception(string.Format(CLS_CuotasAnualesDiesel_Params.SE_TABLA_NO_RETORNADA_MENS, CLS_CuotasAnualesDiesel_Params.s_Bookname));
                
        }
        catch (Exception ex)
        {
            throw new Exception(string.Format( CLS_CuotasAnualesDiesel_Params.SE_EXCEPTION_GETBYID_MESS, ex.Message));
        }
    }

    /// <summary>
    /// Convierte en objeto la fila de la BD
    /// </summary>
    public CLS_CuotaAnualDiesel_Info MapRowToQuota(DataRow row)
    {
        try
        {
            if (row != null)
            {

                CLS_CuotaAnualDiesel_Info localInfo = new CLS_CuotaAnualDiesel_Info();

                // Each column is looked up by the name held in the Params constants and parsed
                // from its string form: Id, Anio and Mes as int, Cuota and PrecioDiesel as
                // decimal, so for example a Cuota of "1500.25" becomes 1500.25m.
                if (row[CLS_CuotasAnualesDiesel_Params.s_Id] != null)
                    localInfo.Id = int.Parse(row[CLS_CuotasAnualesDiesel_Params.s_Id].ToString());

                if (row[CLS_CuotasAnualesDiesel_Params.s_Anio] != null)
                    localInfo.Anio = int.Parse(row[CLS_CuotasAnualesDiesel_Params.s_Anio].ToString());

                if (row[CLS_CuotasAnualesDiesel_Params.s_Mes] != null)
                    localInfo.Mes = int.Parse(row[CLS_CuotasAnualesDiesel_Params.s_Mes].ToString());

                if (row[CLS_CuotasAnualesDiesel_Params.s_Cuota] != null)
                    localInfo.Cuota = decimal.Parse(row[CLS_CuotasAnualesDiesel_Params.s_Cuota].ToString());

                if (row[CLS_CuotasAnualesDiesel_Params.s_PrecioDiesel] != null)
                   localInfo.PrecioDiesel = decimal.Parse(row[CLS_CuotasAnualesDiesel_Params.s_PrecioDiesel].ToString());
                
                return localInfo;
             
            }
            else
                throw new Exception(CLS_CuotasAnualesDiesel_Params.SE_DESCONOCIDO_MENS);
        }
        catch (Exception ex)
        {
            // Mapping errors reuse the get-by-id format, so a parse failure reached through
            // GetQuotaById is wrapped twice with that same message.
            throw new Exception(string.Format(CLS_CuotasAnualesDiesel_Params.SE_EXCEPTION_GETBYID_MESS, ex.Message));
        }
    }
    #endregion
}
