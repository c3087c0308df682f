/*
 * Reads and writes download records for the logical table "LOC_REC_SAT". Writes go through
 * Functions.InsertinBook and Functions.UpdateinBook, which take the logical name and a list of
 * column/value/type triples. Reads resolve the physical header table name through CLS_MAESTRA and
 * run plain SELECT text through SqlHelper.ExecuteDatatable. Every read row is turned into a
 * CLS_DescargaInfo by MapDownload. Each public method catches any exception and throws a new one
 * whose message is a prefix plus the caught message, so nested calls stack prefixes.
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
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;

sealed class DownloadRepository
{
    public CLS_MAESTRA Master;
    /// <summary>
    /// Physical header table name resolved from "LOC_REC_SAT". Only the SELECT queries use it;
    /// inserts and updates pass the logical name straight to Functions.
    /// </summary>
    string HEADERTABLENAME;
    string _connectionString;

    /// <summary>
    /// The connection string is read from global configuration before the table name is resolved.
    /// The table name is resolved once here, and only GetDownloadsByStatus resolves it again. If it
    /// comes back empty, GetDownloadById and GetDownloadsByRequest throw "No se encontró la
    /// estructura de la tabla LOC_REC_SAT" on every call.
    /// </summary>
    public DownloadRepository()
    {
        SetConnectionString(GLOBAL.CONFIG.SystemConnectionString);
        Master = new CLS_MAESTRA();
        HEADERTABLENAME = Master.GetHeaderTableName("LOC_REC_SAT");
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
    /// Sends one header row of eight columns with a null detail list and returns whatever
    /// InsertinBook returns. A null argument throws inside the try, so the caller sees "Ocurrio un
    /// error al insertar registro: El objeto de información de inventario no es válido".
    /// </summary>
    public int InsertDownload(CLS_DescargaInfo oDescarga)
    {
        int retVal;
        try
        {
            if (oDescarga != null)
            {
                List<CLS_FieldValues> Attributes = new List<CLS_FieldValues>();
                Attributes.Add(new CLS_FieldValues("IDSOLICITUD", oDescarga.IdSolicitud, ModEnums.FieldType.TEXT));
                Attributes.Add(new CLS_FieldValues("RFCSOLICITANTE", oDescarga.RFCSolicitante, ModEnums.FieldType.TEXT));
                Attributes.Add(new CLS_FieldValues("IDPAQUETE", oDescarga.IdPaquete, ModEnums.FieldType.TEXT));
                Attributes.Add(new CLS_FieldValues("CODESTATUS", oDescarga.CodEstatus, ModEnums.FieldType.TEXT));
                Attributes.Add(new CLS_FieldValues("MENSAJE", oDescarga.Mensaje, ModEnums.FieldType.TEXT));
                // The status integer is sent as its decimal text tagged NUMBER. For example, 3
                // becomes "3".
                Attributes.Add(new CLS_FieldValues("ESTATUSSATWS", oDescarga.EstatusAuditaNET.ToString(), ModEnums.FieldType.NUMBER));
                Attributes.Add(new CLS_FieldValues("NOMBREZIP", oDescarga.NombreZip, ModEnums.FieldType.TEXT));
                Attributes.Add(new CLS_FieldValues("RUTAZIP", oDescarga.RutaZip, ModEnums.FieldType.TEXT));
                
                retVal = Functions.InsertinBook("LOC_REC_SAT", Attributes, null, GetConnectionString());

                return retVal;
            }
            else
                throw new Exception("El objeto de información de inventario no es válido");
        }
        catch(Exception ex)
        {
            throw new Exception(String.Format("Ocurrio un error al insertar registro: {0}", ex.Message));
        }
    }

    /// <summary>
    /// Uses the same eight columns as InsertDownload, and the record is picked by oDescarga.Id.
    /// MapDownload fills Id from NUM_DOC, so an object read through this class can be changed and
    /// passed back here.
    /// </summary>
    public int UpdateDownload(CLS_DescargaInfo oDescarga)
    {
        int retVal;
        try
        {
            if (oDescarga != null)
            {
                List<CLS_FieldValues> Attributes = new List<CLS_FieldValues>();
                Attributes.Add(new CLS_FieldValues("IDSOLICITUD", oDescarga.IdSolicitud, ModEnums.FieldType.TEXT));
                Attributes.Add(new CLS_FieldValues("RFCSOLICITANTE", oDescarga.RFCSolicitante, ModEnums.FieldType.TEXT));
                Attributes.Add(new CLS_FieldValues("IDPAQUETE", oDescarga.IdPaquete, ModEnums.FieldType.TEXT));
                Attributes.Add(new CLS_FieldValues("CODESTATUS", oDescarga.CodEstatus, ModEnums.FieldType.TEXT));
                Attributes.Add(new CLS_FieldValues("MENSAJE", oDescarga.Mensaje, ModEnums.FieldType.TEXT));
                Attributes.Add(new CLS_FieldValues("ESTATUSSATWS", oDescarga.EstatusAuditaNET.ToString(), ModEnums.FieldType.NUMBER));
                Attributes.Add(new CLS_FieldValues("NOMBREZIP", oDescarga.NombreZip, ModEnums.FieldType.TEXT));
                Attributes.Add(new CLS_FieldValues("RUTAZIP", oDescarga.RutaZip, ModEnums.FieldType.TEXT));

                retVal = Functions.UpdateinBook("LOC_REC_SAT", Attributes, null, (long)oDescarga.Id, GetConnectionString());

                return retVal;
            }
            else
                throw new Exception("El objeto de información de inventario no es válido");
        }
        catch (Exception ex)
        {
            throw new Exception(String.Format("Ocurrio un error al actualizar registro: {0}", ex.Message));
        }
    }

    /// <summary>
    /// Id is written into the WHERE clause as a number, and only the first matching row is mapped.
    /// Unlike ErpConfigRepository.GetConfigById, no match throws instead of returning null. The
    /// caller sees "Error: No se encontraron datos de esa descarga". A mapping failure surfaces as
    /// "Error: Error: …" because MapDownload wraps it once and this method wraps it again.
    /// </summary>
    public CLS_DescargaInfo GetDownloadById(long Id)
    {
        try
        {
            if (!String.IsNullOrEmpty(this.HEADERTABLENAME))
            {
                DataTable datosApi = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE NUM_DOC = {1}", this.HEADERTABLENAME, Id), this.GetConnectionString());

                if (datosApi != null && datosApi.Rows.Count > 0)
                    return MapDownload(datosApi.Rows[0]);
                else
                    throw new Exception("No se encontraron datos de esa descarga");
            }
            else
                throw new Exception(String.Format("No se encontró la estructura de la tabla {0}", "LOC_REC_SAT"));

        }
        catch (Exception ex)
        {
            throw new Exception(String.Format("Error: {0}", ex.Message));
        }
    }

    /// <summary>
    /// CodEstatus is placed between the IN parentheses exactly as given. The caller must therefore
    /// pass the complete list text, with values separated by commas and quoted as the column needs.
    /// No matching row yields an empty list, not null.
    /// </summary>
    public List<CLS_DescargaInfo> GetDownloadsByRequest(string CodEstatus)
    {
        try
        {
            if (!String.IsNullOrEmpty(this.HEADERTABLENAME))
            {
                List<CLS_DescargaInfo> lstSolpendientes = new List<CLS_DescargaInfo>();
                DataTable datosApi = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE CODESTATUS IN ({1})", this.HEADERTABLENAME, CodEstatus), this.GetConnectionString());
                if (datosApi != null && datosApi.Rows.Count > 0)
                {
                    foreach (DataRow dr in datosApi.Rows)
                    {
                        lstSolpendientes.Add(MapDownload(dr));
                    }
                }
                return lstSolpendientes;
            }
            else
                throw new Exception(String.Format("No se encontró la estructura de la tabla {0}", "LOC_REC_SAT"));

        }
        catch (Exception ex)
        {
            throw new Exception(String.Format("Error: {0}", ex.Message));
        }
    }

    /// <summary>
    /// Copies each column by name into a new CLS_DescargaInfo. A column absent from the row makes
    /// the DataRow indexer throw, and that surfaces as "Error: …". NUM_DOC and ESTATUSSATWS go
    /// through Int32.Parse, so their text must be a whole number in Int32 range, or the parse
    /// exception is wrapped the same way.
    /// </summary>
    public CLS_DescargaInfo MapDownload(DataRow Descargadr)
    {
        try
        {

            if (Descargadr != null)
            {
                CLS_DescargaInfo oDescarga = new CLS_DescargaInfo();
                if (Descargadr["NUM_DOC"] != null)
                    oDescarga.Id = Int32.Parse(Descargadr["NUM_DOC"].ToString());
                if (Descargadr["IDSOLICITUD"] != null)
                    oDescarga.IdSolicitud = Descargadr["IDSOLICITUD"].ToString();
                if (Descargadr["RFCSOLICITANTE"] != null)
                    oDescarga.RFCSolicitante = Descargadr["RFCSOLICITANTE"].ToString();
                if (Descargadr["IDPAQUETE"] != null)
                    oDescarga.IdPaquete = Descargadr["IDPAQUETE"].ToString();
                if (Descargadr["CODESTATUS"] != null)
                    oDescarga.CodEstatus = Descargadr["CODESTATUS"].ToString();
                if (Descargadr["MENSAJE"] != null)
                    oDescarga.Mensaje = Descargadr["MENSAJE"].ToString();
                if (Descargadr["ESTATUSSATWS"] != null)
                    oDescarga.EstatusAuditaNET = Int32.Parse(Descargadr["ESTATUSSATWS"].ToString());
                if (Descargadr["NOMBREZIP"] != null)
                    oDescarga.NombreZip = Descargadr["NOMBREZIP"].ToString();
                if (Descargadr["RUTAZIP"] != null)
                    oDescarga.RutaZip = Descargadr["RUTAZIP"].ToString();
                return oDescarga;
            }
            else
                throw new Exception("La descarga es un DataRow vacío");

        }
        catch (Exception ex)
        {
            throw new Exception(String.Format("Error: {0}", ex.Message));
        }
    }

    /// <summary>
    /// Re-resolves the header table name on every call, so a name that was empty at construction
    /// can still work here. The query is built from the status codes in the array.
    /// </summary>
    public List<CLS_DescargaInfo> GetDownloadsByStatus(int[] lstProcesosAuditaNET)
    {
        try
        {
            HEADERTABLENAME = Master.GetHeaderTableName("LOC_REC_SAT");
            if (!String.IsNullOrEmpty(this.HEADERTABLENAME))
            {
                List<CLS_DescargaInfo> lstSolpendientes = new List<CLS_DescargaInfo>();
                string sqlQry = String.Format("SELECT * FROM {0}", this.HEADERTABLENAME);
                string sqlWhr = string.Empty;
                // Each code after the first is joined with OR. For example, [1, 3] gives "
                // ESTATUSSATWS = 1 OR ESTATUSSATWS = 3": the first pass inserts an empty joiner,
                // the second pass inserts "OR".
                foreach (int item in lstProcesosAuditaNET)
                {
                    sqlWhr += String.Format(" {2} {0} = {1}", "ESTATUSSATWS", item.ToString(), !String.IsNullOrEmpty(sqlWhr) ? "OR" : string.Empty);
                }

                // An empty array leaves sqlWhr empty. No WHERE is added, and every row of the
                // table is returned.
                if (!String.IsNullOrEmpty(sqlWhr))
                    sqlQry += String.Format(" WHERE {0}", sqlWhr);

                DataTable datosApi = SqlHelper.ExecuteDatatable(sqlQry, this.GetConnectionString());
                // Unlike GetDownloadsByRequest, this method does not check the row count, but an
                // empty table still yields an empty list.
                if (datosApi != null)
                {
                    foreach (DataRow dr in datosApi.Rows)
                    {
                        lstSolpendientes.Add(MapDownload(dr));
                    }
                }
                return lstSolpendientes;
            }
            else
                throw new Exception(String.Format("No se encontró la estructura de la tabla {0}", "LOC_REC_SAT"));

        }
        catch (Exception ex)
        {
            throw new Exception(String.Format("Error: {0}", ex.Message));
        }
    }

    #endregion
}
