/*
 * Loads the rows of one series catalog table into CLS_SerieInfo objects. GetSeriesTable resolves
 * the physical table name with a fresh CLS_MAESTRA that is given this repository's connection
 * string, then reads every row ordered by Serie. GetSeries converts each row, substituting a
 * default for each database NULL. No table name is cached, so the name is resolved again on every
 * call.
 */
using System;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.PROCNASA.DataAccess;

internal sealed class SeriesRepository
{
    private string _connectionString;

    public SeriesRepository()
    {
        // When the setting is empty, the connection string stays null and is passed on to
        // CLS_MAESTRA and SqlHelper as null.
        if (!string.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
        {
            SetConnectionString(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString);
        }
    }

    public string GetConnectionString()
    {
        return _connectionString;
    }

    public void SetConnectionString(string connectionString)
    {
        _connectionString = connectionString;
    }

    public List<CLS_SerieInfo> GetSeries()
    {
        try
        {
            List<CLS_SerieInfo> limitesList = new List<CLS_SerieInfo>();
            DataTable dtLimites = GetSeriesTable();
            CLS_SerieInfo serieInfo;

            if (dtLimites != null && dtLimites.Rows.Count > 0)
            {
                foreach (DataRow dr in dtLimites.Rows)
                {
                    serieInfo = new CLS_SerieInfo();
                    // Each column is compared with DBNull.Value and given a fallback. For example,
                    // a row with NULL NextFolio and NULL OmitirFactura yields NextFolio 1 and
                    // OmitirFactura true. NULL Activo and IsRetencion give false, NULL
                    // OperationType gives 1, and the other numeric and text columns fall back to 0
                    // or an empty string.
                    serieInfo.Id = dr["ID"] != DBNull.Value ? Convert.ToInt32(dr["ID"]) : 0;
                    serieInfo.RFC = dr["RFC"] != DBNull.Value ? dr["RFC"].ToString() : string.Empty;
                    serieInfo.OperationType = dr["OperationType"] != DBNull.Value ? Convert.ToInt32(dr["OperationType"]) : 1;
                    // Serie is trimmed, unlike RFC and TimbraFactura, which keep their spacing.
                    serieInfo.Serie = dr["Serie"] != DBNull.Value ? dr["Serie"].ToString().Trim() : string.Empty;
                    serieInfo.Active = dr["Activo"] != DBNull.Value ? Convert.ToBoolean(dr["Activo"]) : false;
                    serieInfo.NextFolio = dr["NextFolio"] != DBNull.Value ? Convert.ToInt64(dr["NextFolio"]) : (long)1;
                    serieInfo.BookId = dr["BookId"] != DBNull.Value ? Convert.ToInt32(dr["BookId"]) : 0;
                    serieInfo.IsRetencion = dr["IsRetencion"] != DBNull.Value ? Convert.ToBoolean(dr["IsRetencion"]) : false;
                    serieInfo.TimbraFactura = dr["TimbraFactura"] != DBNull.Value ? dr["TimbraFactura"].ToString() : string.Empty;
                    serieInfo.OmitirFactura = dr["OmitirFactura"] != DBNull.Value ? Convert.ToBoolean(dr["OmitirFactura"]) : true;

                    limitesList.Add(serieInfo);
                }
            }

            return limitesList;
        }
        catch (Exception ex)
        {
            // Rethrows the same exception object, so callers get the original type and message
            // instead of a wrapper as in the other repositories.
            throw ex;
        }
    }

    /// <summary>
    /// Obtiene la tabla de series.
    /// </summary>
    /// <returns>DataTable con las series.</returns>
    public DataTable GetSeriesTable()
    {
        try
        {
            string strTableName = new CLS_MAESTRA() { ConnectionString = GetConnectionString() }.GetHeaderTableName("@GACat_Series");
            // The physical name fills both placeholders, so ORDER BY qualifies Serie with the
            // table name. An empty result reaches GetSeries, which then returns an empty list.
            return SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM [{0}] WITH(NOLOCK) ORDER BY [{0}].[Serie] ASC", strTableName), GetConnectionString());
        }
        catch (Exception ex)
        {
            throw ex;
        }
    }
}
