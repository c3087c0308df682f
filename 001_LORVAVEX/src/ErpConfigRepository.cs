/*
 * Stores and loads ERP configuration, made of one header row plus any number of template rows,
 * under the logical name "CFG_ConfigERP". Insert and update build a header attribute list and one
 * detail attribute list per template, and hand both to Functions together. Reads query the
 * physical header table resolved through CLS_MAESTRA. Each row is mapped by MapConfig, which in
 * turn queries the detail table through RetrieveDetailCols whenever the header Id is positive.
 * Every method catches exceptions and rethrows them with a prefixed message.
 */
using System;
using System.Collections.Generic;
using LORVAVEX.PROCNASA;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.PROCNASA.DataAccess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;

sealed class ErpConfigRepository
{
    public CLS_MAESTRA Master;
    string HEADERTABLENAME;
    /// <summary>
    /// Physical name of the template detail table. RetrieveDetailCols returns null when this is
    /// empty.
    /// </summary>
    string DETAILTABLENAME;
    string _connectionString;

    /// <summary>
    /// Nothing is set up when the global connection string is null or empty. In that case Master,
    /// both table names and the connection string stay null, and every read throws "No se encontró
    /// la estructura de la tabla CFG_ConfigERP".
    /// </summary>
    public ErpConfigRepository()
    {
        if (!String.IsNullOrEmpty(GLOBAL.CONFIG.SystemConnectionString))
        {
            SetConnectionString(GLOBAL.CONFIG.SystemConnectionString);
            Master = new CLS_MAESTRA();
            HEADERTABLENAME = Master.GetHeaderTableName("CFG_ConfigERP");
            DETAILTABLENAME = Master.GetDetailTableName("CFG_ConfigERP");
        }
    }

    public string GetConnectionString()
    {
        return _connectionString;
    }

    public void SetConnectionString(string value)
    {
        _connectionString = value;
    }

    #region Manejo del Header
    /// <summary>
    /// Sends the header attributes and one detail list per template to InsertinBook and returns its
    /// result. A null argument surfaces as "Ocurrio un error al insertar registro: El objeto de
    /// información de configuración ERP no es válido".
    /// </summary>
    public int InsertConfig(CLS_ConfigERPInfo oConfig)
    {
        int val;
        try
        {
            if (oConfig != null)
            {
                List<CLS_FieldValues> Attributes = new List<CLS_FieldValues>();
                Attributes.Add(new CLS_FieldValues("TXT_PATH", oConfig.TxtPath, ModEnums.FieldType.TEXT));
                Attributes.Add(new CLS_FieldValues("EXITOSOS_PATH", oConfig.ExitososPath, ModEnums.FieldType.TEXT));
                Attributes.Add(new CLS_FieldValues("ERRORES_PATH", oConfig.ErroresPath, ModEnums.FieldType.TEXT));
                Attributes.Add(new CLS_FieldValues("DIFERENCIA_CANTIDADES", oConfig.DiferenciaCantidades.ToString(), ModEnums.FieldType.NUMBER));
                // DateTime.MinValue is treated as "not set", and the column is left out of the
                // list. Set dates are sent as DateTime.ToString() text, which follows the current
                // culture.
                if(oConfig.FechaEntradaVigor != DateTime.MinValue)
                    Attributes.Add(new CLS_FieldValues("FECHA_ENTRADA_VIGOR", oConfig.FechaEntradaVigor.ToString(), ModEnums.FieldType.DATE));
                Attributes.Add(new CLS_FieldValues("TOLERANCIA_ENTREGA_PENDIENTE", oConfig.ToleranciaEntregaPendiente.ToString(), ModEnums.FieldType.NUMBER));
                if(oConfig.FechaInicioValidacion != DateTime.MinValue)
                    Attributes.Add(new CLS_FieldValues("FECHA_INICIO_VALIDACION", oConfig.FechaInicioValidacion.ToString(), ModEnums.FieldType.DATE));

                // A null Plantillas sends a null detail list. An empty Plantillas sends an empty
                // list, not null. These are two distinct inputs to Functions.
                List<List<CLS_FieldValues>> DetailAttributes = new List<List<CLS_FieldValues>>();
                if (oConfig.Plantillas != null)
                {
                    foreach(CLS_ConfigPlantillaInfo itemPantilla in oConfig.Plantillas)
                    {
                        List<CLS_FieldValues> detail = new List<CLS_FieldValues>();
                        // Each template contributes exactly three NUMBER columns, in the same
                        // order on insert and update.
                        detail.Add(new CLS_FieldValues("ID_PLANTILLA", itemPantilla.IdPlantilla.ToString(), ModEnums.FieldType.NUMBER));
                        detail.Add(new CLS_FieldValues("MIN_DIAS_CONCILIA", itemPantilla.DiasMinimo.ToString(), ModEnums.FieldType.NUMBER));
                        detail.Add(new CLS_FieldValues("MAX_DIAS_CONCILIA", itemPantilla.DiasMaximo.ToString(), ModEnums.FieldType.NUMBER));
                        DetailAttributes.Add(detail);
                    }
                }
                else
                    DetailAttributes = null;
                
                // The logical name is passed here, not the resolved DETAILTABLENAME or
                // HEADERTABLENAME.
                val = Functions.InsertinBook("CFG_ConfigERP", Attributes, DetailAttributes, GetConnectionString());

                return val;
            }
            else
                throw new Exception("El objeto de información de configuración ERP no es válido");
        }
        catch(Exception ex)
        {
            throw new Exception(String.Format("Ocurrio un error al insertar registro: {0}", ex.Message));
        }
    }
    /// <summary>
    /// Builds the same header and detail lists as InsertConfig. The record is selected by
    /// oConfig.Id, which MapConfig fills from the ID column. Dates equal to DateTime.MinValue are
    /// left out of the update list as well.
    /// </summary>
    public int UpdateConfig(CLS_ConfigERPInfo oConfig)
    {
        int val;
        try
        {
            if (oConfig != null)
            {
                List<CLS_FieldValues> Attributes = new List<CLS_FieldValues>();
                Attributes.Add(new CLS_FieldValues("TXT_PATH", oConfig.TxtPath, ModEnums.FieldType.TEXT));
                Attributes.Add(new CLS_FieldValues("EXITOSOS_PATH", oConfig.ExitososPath, ModEnums.FieldType.TEXT));
                Attributes.Add(new CLS_FieldValues("ERRORES_PATH", oConfig.ErroresPath, ModEnums.FieldType.TEXT));
                Attributes.Add(new CLS_FieldValues("DIFERENCIA_CANTIDADES", oConfig.DiferenciaCantidades.ToString(), ModEnums.FieldType.NUMBER));
                if (oConfig.FechaEntradaVigor != DateTime.MinValue)
                    Attributes.Add(new CLS_FieldValues("FECHA_ENTRADA_VIGOR", oConfig.FechaEntradaVigor.ToString(), ModEnums.FieldType.DATE));

                Attributes.Add(new CLS_FieldValues("TOLERANCIA_ENTREGA_PENDIENTE", oConfig.ToleranciaEntregaPendiente.ToString(), ModEnums.FieldType.NUMBER));

                if (oConfig.FechaInicioValidacion != DateTime.MinValue)
                    Attributes.Add(new CLS_FieldValues("FECHA_INICIO_VALIDACION", oConfig.FechaInicioValidacion.ToString(), ModEnums.FieldType.DATE));

                List<List<CLS_FieldValues>> DetailAttributes = new List<List<CLS_FieldValues>>();
                if (oConfig.Plantillas != null)
                {
                    foreach (CLS_ConfigPlantillaInfo itemPantilla in oConfig.Plantillas)
                    {
                        List<CLS_FieldValues> detail = new List<CLS_FieldValues>();
                        detail.Add(new CLS_FieldValues("ID_PLANTILLA", itemPantilla.IdPlantilla.ToString(), ModEnums.FieldType.NUMBER));
                        detail.Add(new CLS_FieldValues("MIN_DIAS_CONCILIA", itemPantilla.DiasMinimo.ToString(), ModEnums.FieldType.NUMBER));
                        detail.Add(new CLS_FieldValues("MAX_DIAS_CONCILIA", itemPantilla.DiasMaximo.ToString(), ModEnums.FieldType.NUMBER));
                        DetailAttributes.Add(detail);
                    }
                }
                else
                    DetailAttributes = null;

                val = Functions.UpdateinBook("CFG_ConfigERP", Attributes, DetailAttributes, (long)oConfig.Id, GetConnectionString());

                return val;
            }
            else
                throw new Exception("El objeto de información de configuración ERP no es válido");
        }
        catch (Exception ex)
        {
            throw new Exception(String.Format("Ocurrio un error al actualizar registro: {0}", ex.Message));
        }
    }
    /// <summary>
    /// Id is written into the WHERE clause as a number. No matching row returns null rather than
    /// throwing. Mapping errors, including those from detail loading, surface with stacked prefixes
    /// such as "Error: Error: Error al recuperar plantilla: …".
    /// </summary>
    public CLS_ConfigERPInfo GetConfigById(long Id)
    {
        try
        {
            if (!String.IsNullOrEmpty(this.HEADERTABLENAME))
            {
                DataTable datosApi = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE ID = {1}", this.HEADERTABLENAME,Id), this.GetConnectionString());

                if (datosApi != null && datosApi.Rows.Count > 0)
                    return MapConfig(datosApi.Rows[0]);
                else
                    return null;
            }
            else
                throw new Exception(String.Format("No se encontró la estructura de la tabla {0}", "CFG_ConfigERP"));

        }
        catch (Exception ex)
        {
            throw new Exception(String.Format("Error: {0}", ex.Message));
        }
    }
    /// <summary>
    /// Selects every row with no ORDER BY and maps whichever row the database returns first. An
    /// empty table returns null.
    /// </summary>
    public CLS_ConfigERPInfo GetFirstConfig()
    {
        try
        {
            if (!String.IsNullOrEmpty(this.HEADERTABLENAME))
            {
                DataTable datosApi = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0}", this.HEADERTABLENAME), this.GetConnectionString());

                if (datosApi != null && datosApi.Rows.Count > 0)
                    return MapConfig(datosApi.Rows[0]);
                else
                    return null;
            }
            else
                throw new Exception(String.Format("No se encontró la estructura de la tabla {0}", "CFG_ConfigERP"));

        }
        catch (Exception ex)
        {
            throw new Exception(String.Format("Error: {0}", ex.Message));
        }
    }
    /// <summary>
    /// ID and the three path columns are only checked against null, which a DataRow indexer does
    /// not return for an existing column. The numeric and date columns are checked against DBNull.
    /// </summary>
    public CLS_ConfigERPInfo MapConfig(DataRow datosApidr)
    {
        try
        {

            if (datosApidr != null)
            {
                CLS_ConfigERPInfo oConfig = new CLS_ConfigERPInfo();
                if (datosApidr["ID"] != null)
                    oConfig.Id = Int32.Parse(datosApidr["ID"].ToString());
                if (datosApidr["TXT_PATH"] != null)
                    oConfig.TxtPath = datosApidr["TXT_PATH"].ToString();
                if (datosApidr["ERRORES_PATH"] != null)
                    oConfig.ErroresPath = datosApidr["ERRORES_PATH"].ToString();
                if (datosApidr["EXITOSOS_PATH"] != null)
                    oConfig.ExitososPath = datosApidr["EXITOSOS_PATH"].ToString();
                // On DBNull the assignment is skipped, and the property keeps the value a new
                // CLS_ConfigERPInfo starts with. The conversions parse the column's ToString()
                // text using the current culture.
                if (datosApidr["DIFERENCIA_CANTIDADES"] != System.DBNull.Value)
                    oConfig.DiferenciaCantidades = Convert.ToDecimal(datosApidr["DIFERENCIA_CANTIDADES"].ToString());
                if (datosApidr["FECHA_ENTRADA_VIGOR"] != System.DBNull.Value)
                    oConfig.FechaEntradaVigor = Convert.ToDateTime(datosApidr["FECHA_ENTRADA_VIGOR"].ToString());
                if (datosApidr["TOLERANCIA_ENTREGA_PENDIENTE"] != System.DBNull.Value)
                    oConfig.ToleranciaEntregaPendiente = Convert.ToDecimal(datosApidr["TOLERANCIA_ENTREGA_PENDIENTE"].ToString());
                if (datosApidr["FECHA_INICIO_VALIDACION"] != System.DBNull.Value)
                    oConfig.FechaInicioValidacion = Convert.ToDateTime(datosApidr["FECHA_INICIO_VALIDACION"].ToString());
                // Templates load only for a positive Id. With Id 0 or below, Plantillas keeps its
                // initial value.
                if (oConfig.Id > 0)
                    oConfig.Plantillas = RetrieveDetailCols(oConfig.Id);
                return oConfig;
            }
            else
                throw new Exception("La configuración es un DataRow vacío");

        }
        catch (Exception ex)
        {
            throw new Exception(String.Format("Error: {0}", ex.Message));
        }
    }
    #endregion

    #region Manejo del Detalle
    /// <summary>
    /// Returns null rather than an empty list when the detail table name is empty or no rows match.
    /// A configuration with no templates therefore maps to a null Plantillas, and passing it back
    /// to UpdateConfig sends a null detail list.
    /// </summary>
    private List<CLS_ConfigPlantillaInfo> RetrieveDetailCols(long IdConfigERP)
    {
        try
        {
            if (!String.IsNullOrEmpty(this.DETAILTABLENAME))
            {
                // Detail rows are matched by their ID column against the header Id passed in.
                DataTable datosApi = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE ID = {1}", this.DETAILTABLENAME, IdConfigERP), this.GetConnectionString());

                if (datosApi != null && datosApi.Rows.Count > 0)
                {
                    List<CLS_ConfigPlantillaInfo> Lst = new List<CLS_ConfigPlantillaInfo>();
                    foreach (DataRow dr in datosApi.Rows)
                    {
                        Lst.Add(RetrieveDetailRows(dr));
                    }
                    return Lst;
                }
                else
                    return null;
            }
            else
                return null;

        }
        catch (Exception ex)
        {
            throw new Exception(String.Format("Error al recuperar plantilla: {0}", ex.Message));
        }
    }
    /// <summary>
    /// Builds one template from a detail row, with each DBNull column read as 0. Non-null text must
    /// parse as an Int32, or the parse exception is rethrown with the "Error al recuperar el
    /// detalle de plantilla" prefix.
    /// </summary>
    private CLS_ConfigPlantillaInfo RetrieveDetailRows(DataRow dtr)
    {
        try
        {
            return new CLS_ConfigPlantillaInfo()
            {
                IdPlantilla = dtr["ID_PLANTILLA"] != System.DBNull.Value ? Int32.Parse(dtr["ID_PLANTILLA"].ToString()) : 0,
                DiasMinimo = dtr["MIN_DIAS_CONCILIA"] != System.DBNull.Value ? Int32.Parse(dtr["MIN_DIAS_CONCILIA"].ToString()) : 0 ,
                DiasMaximo = dtr["MAX_DIAS_CONCILIA"] != System.DBNull.Value ? Int32.Parse(dtr["MAX_DIAS_CONCILIA"].ToString()) : 0
            };
        }
        catch (Exception ex)
        {
            throw new Exception(String.Format("Error al recuperar el detalle de plantilla: {0}", ex.Message));
        }
    }
    #endregion

}
