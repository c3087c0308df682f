/*
 * Reads every row of one header table, located through CLS_MAESTRA, and turns each row into a
 * CLS_SucursalInfo. The constructor seeds ConnectionString from CONFIG.SystemConnectionString.
 * LoadBranches calls QueryBranchTable, which asks CLS_MAESTRA for the table name and runs an
 * unfiltered SELECT through SqlHelper; LoadBranches then copies fixed column names into each
 * entity. The connection string is read at each call, so setting ConnectionString after
 * construction redirects later queries.
 */
using System;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.PROCNASA.DataAccess;
using static LORVAVEX.PROCNASA.GLOBAL;

internal sealed class BranchRepository
{
    #region Declarations

    /// <summary>
    /// Stays null when the configured system connection string is null or empty, until a caller
    /// sets ConnectionString.
    /// </summary>
    private string _connectionString;       // Database Connection String

    #endregion

    #region Properties

    /// <summary>
    /// QueryBranchTable reads this on every call and hands it to both CLS_MAESTRA and SqlHelper, so
    /// the table-name lookup and the query run against the same database.
    /// </summary>
    public string ConnectionString
    {
        get
        {
            return this._connectionString;
        }
        set
        {
            this._connectionString = value;
        }
    }

    #endregion
    
    #region Constructors

    public BranchRepository()
    {
        // Only a non-empty configured value is copied; otherwise the field keeps its default of
        // null.
        if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
        {
            this.ConnectionString = CONFIG.SystemConnectionString;
        }
    }

    #endregion

    #region Methods
    
    public List<CLS_SucursalInfo> LoadBranches()
    {
        try
        {
            CLS_SucursalInfo sucursalInfo;
            DataTable dttSucursales = this.QueryBranchTable();
            List<CLS_SucursalInfo> lstSucursalInfo = new List<CLS_SucursalInfo>();
            // A null or empty table skips the loop, so the method returns an empty list rather
            // than null.
            if (dttSucursales != null && dttSucursales.Rows.Count > 0)
            {
                // Each column name used below must exist in the result table; the DataRow indexer
                // throws ArgumentException for an unknown column, and the catch block rethrows it.
                foreach (DataRow drwSucursales in dttSucursales.Rows)
                {
                    sucursalInfo = new CLS_SucursalInfo();

                    // Id is converted to Int32, so a value outside the Int32 range raises
                    // OverflowException; the text fields call ToString on whatever the column
                    // holds.
                    sucursalInfo.Id = drwSucursales["Id"] != null ? Convert.ToInt32(drwSucursales["Id"]) : 0;
                    sucursalInfo.Nombre = drwSucursales["Nombre"] != null ? drwSucursales["Nombre"].ToString() : String.Empty;
                    sucursalInfo.RFC = drwSucursales["RFC"] != null ? drwSucursales["RFC"].ToString() : String.Empty;
                    sucursalInfo.Calle = drwSucursales["Calle"] != null ? drwSucursales["Calle"].ToString() : String.Empty;
                    sucursalInfo.NoExterior = drwSucursales["NoExterior"] != null ? drwSucursales["NoExterior"].ToString() : String.Empty;
                    sucursalInfo.NoInterior = drwSucursales["NoInterior"] != null ? drwSucursales["NoInterior"].ToString() : String.Empty;
                    sucursalInfo.Colonia = drwSucursales["Colonia"] != null ? drwSucursales["Colonia"].ToString() : String.Empty;
                    sucursalInfo.Referencia = drwSucursales["Referencia"] != null ? drwSucursales["Referencia"].ToString() : String.Empty;
                    sucursalInfo.Localidad = drwSucursales["Localidad"] != null ? drwSucursales["Localidad"].ToString() : String.Empty;
                    sucursalInfo.Municipio = drwSucursales["Municipio"] != null ? drwSucursales["Municipio"].ToString() : String.Empty;
                    sucursalInfo.Estado = drwSucursales["Estado"] != null ? drwSucursales["Estado"].ToString() : String.Empty;
                    sucursalInfo.Pais = drwSucursales["Pais"] != null ? drwSucursales["Pais"].ToString() : String.Empty;
                    sucursalInfo.CodigoPostal = drwSucursales["CodigoPostal"] != null ? drwSucursales["CodigoPostal"].ToString() : String.Empty;
                    sucursalInfo.Telefono = drwSucursales["Telefono"] != null ? drwSucursales["Telefono"].ToString() : String.Empty;
                    sucursalInfo.LugarExpedicion = drwSucursales["LugarExpedicion"] != null ? drwSucursales["LugarExpedicion"].ToString() : String.Empty;
                    
                    lstSucursalInfo.Add(sucursalInfo);
                }
            }

            return lstSucursalInfo;
        }
        catch (System.Exception ex)
        {
            throw ex;
        }
    }

    public DataTable QueryBranchTable()
    {
        try
        {
            // A new CLS_MAESTRA is built on each call with this repository's connection string, so
            // no lookup result is kept between calls.
            CLS_MAESTRA maestraBook = new CLS_MAESTRA { ConnectionString = this.ConnectionString };

            // The header table name comes from the MAESTRA book for the given key and is used as
            // both the table and the column qualifier.
            string pstrBkName = maestraBook.GetHeaderTableName("I0397F72LI20166K0HO0_AD");
            // With a table name T this formats to SELECT [T].* FROM [T], which returns all columns
            // and rows with no filter or ordering.
            string pstrSqlCmd = "SELECT [{0}].* FROM [{0}]";

            return SqlHelper.ExecuteDatatable(string.Format(pstrSqlCmd, pstrBkName), this.ConnectionString);
        }
        catch (System.Exception ex)
        {
            throw ex;
        }
    }
    #endregion 
}
