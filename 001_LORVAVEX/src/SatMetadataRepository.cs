/*
 * Stores and reads CLS_MetadatosInfo records in one logical table whose physical name Master
 * resolves. Unlike the sibling repositories, the constructor always reads the configured
 * connection string and resolves the table name, with no check for an empty setting. Insert and
 * update send twelve columns through Functions. The three lookups run SQL text through SqlHelper
 * and convert rows with MapMetadata, which reads back only seven of those columns.
 * GetMetadataBatch re-resolves the shared _tableName field on every call, and later lookups use
 * the name it stored.
 */
using System;
using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;

internal sealed class SatMetadataRepository
{
    /// <summary>
    /// Always created by the constructor, so GetMetadataBatch calls it without a null check.
    /// </summary>
    public LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA Master;

    /// <summary>
    /// Set by the constructor and overwritten by each GetMetadataBatch call. GetMetadataById and
    /// GetMetadataList throw when it is null or empty.
    /// </summary>
    private string _tableName;
    private string _connectionString;

    public SatMetadataRepository()
    {
        // The setting is used as is, so an empty configuration leaves a null or empty connection
        // string while the table name is still requested from Master.
        SetConnectionString(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString);
        Master = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
        _tableName = Master.GetHeaderTableName("@DetalleComplementoTimbradoFiscalDigital_Aux_20");
    }

    public string GetConnectionString()
    {
        return _connectionString;
    }

    public void SetConnectionString(string connectionString)
    {
        _connectionString = connectionString;
    }

    /// <summary>
    /// Insert en la base de datos eBook
    /// </summary>
    /// <param name="be">Objeto de la entidad CLS_MetadatosInfo</param>
    /// <returns>Numerico mayor a 0, si el insert es exitoso</returns>
    public int InsertMetadata(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_MetadatosInfo be)
    {
        try
        {
            if (be != null)
            {
                List<CLS_FieldValues> fieldValues = new List<CLS_FieldValues>();

                // Twelve values are sent, and the Id is not among them. RFCPac is written to the
                // RFCProvCertif column. Non-text members are turned into strings with ToString,
                // each paired with its FieldType.
                fieldValues.Add(new CLS_FieldValues("UUID", be.UUID, ModEnums.FieldType.Text));
                fieldValues.Add(new CLS_FieldValues("NombreEmisor", be.NombreEmisor, ModEnums.FieldType.Text));
                fieldValues.Add(new CLS_FieldValues("RFCEmisor", be.RFCEmisor, ModEnums.FieldType.Text));
                fieldValues.Add(new CLS_FieldValues("NombreReceptor", be.NombreReceptor, ModEnums.FieldType.Text));
                fieldValues.Add(new CLS_FieldValues("RFCReceptor", be.RFCReceptor, ModEnums.FieldType.Text));
                fieldValues.Add(new CLS_FieldValues("RFCProvCertif", be.RFCPac.ToString(), ModEnums.FieldType.Entero));
                fieldValues.Add(new CLS_FieldValues("FechaEmision", be.FechaEmision.ToString(), ModEnums.FieldType.Fecha));
                fieldValues.Add(new CLS_FieldValues("FechaCertificacionSat", be.FechaCertificacionSat.ToString(), ModEnums.FieldType.Fecha));
                fieldValues.Add(new CLS_FieldValues("Monto", be.Monto.ToString(), ModEnums.FieldType.Entero));
                fieldValues.Add(new CLS_FieldValues("EfectoComprobante", be.EfectoComprobante, ModEnums.FieldType.Entero));

                fieldValues.Add(new CLS_FieldValues("Estatus", be.Estatus, ModEnums.FieldType.Entero));
                fieldValues.Add(new CLS_FieldValues("FechaCancelacion", be.FechaCancelacion.ToString(), ModEnums.FieldType.Fecha));

                return Functions.InsertinBook("@DetalleComplementoTimbradoFiscalDigital_Aux_20", fieldValues, null, GetConnectionString());
            }
            else
                throw new Exception("El objeto [@ClavesDiesel_Info] no puede ser nulo.");
        }
        catch (Exception ex)
        {
            // The null-argument exception thrown above is caught here as well and wrapped into
            // this message.
            throw new Exception(string.Format("No se inserto el [@ClavesDiesel_Info] debido a: [{0}].", ex.Message));
        }
    }

    /// <summary>
    /// Actualizar en la base de datos eBook
    /// </summary>
    /// <param name="be">Objeto de la entidad CLS_MetadatosInfo</param>
    /// <returns>1, si la actualizacion es exitosa</returns>
    public int UpdateMetadata(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_MetadatosInfo be)
    {
        try
        {
            if (be != null)
            {
                List<CLS_FieldValues> fieldValues = new List<CLS_FieldValues>();

                // Uses the same twelve columns and conversions as InsertMetadata, with be.Id
                // choosing the row to update.
                fieldValues.Add(new CLS_FieldValues("UUID", be.UUID, ModEnums.FieldType.Text));
                fieldValues.Add(new CLS_FieldValues("NombreEmisor", be.NombreEmisor, ModEnums.FieldType.Text));
                fieldValues.Add(new CLS_FieldValues("RFCEmisor", be.RFCEmisor, ModEnums.FieldType.Text));
                fieldValues.Add(new CLS_FieldValues("NombreReceptor", be.NombreReceptor, ModEnums.FieldType.Text));
                fieldValues.Add(new CLS_FieldValues("RFCReceptor", be.RFCReceptor, ModEnums.FieldType.Text));
                fieldValues.Add(new CLS_FieldValues("RFCProvCertif", be.RFCPac.ToString(), ModEnums.FieldType.Entero));
                fieldValues.Add(new CLS_FieldValues("FechaEmision", be.FechaEmision.ToString(), ModEnums.FieldType.Fecha));
                fieldValues.Add(new CLS_FieldValues("FechaCertificacionSat", be.FechaCertificacionSat.ToString(), ModEnums.FieldType.Fecha));
                fieldValues.Add(new CLS_FieldValues("Monto", be.Monto.ToString(), ModEnums.FieldType.Entero));
                fieldValues.Add(new CLS_FieldValues("EfectoComprobante", be.EfectoComprobante, ModEnums.FieldType.Entero));

                fieldValues.Add(new CLS_FieldValues("Estatus", be.Estatus, ModEnums.FieldType.Entero));
                fieldValues.Add(new CLS_FieldValues("FechaCancelacion", be.FechaCancelacion.ToString(), ModEnums.FieldType.Fecha));

                return Functions.UpdateinBook("@DetalleComplementoTimbradoFiscalDigital_Aux_20", fieldValues, null, be.Id, GetConnectionString());
            }
            else
                throw new Exception("El objeto [@ClavesDiesel_Info] no puede ser nulo.");
        }
        catch (Exception ex)
        {
            throw new Exception(string.Format("No se inserto el [@ClavesDiesel_Info] debido a: [{0}].", ex.Message));
        }
    }

    /// <summary>
    /// Obtiene la instancia del objeto procesado desde la base de datos por ID
    /// </summary>
    public LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_MetadatosInfo GetMetadataById(long id)
    {
        try
        {
            if (!string.IsNullOrEmpty(_tableName))
            {
                // Here an ID with no row is an error rather than a null result. The exception
                // raised below is caught and rewrapped by the outer catch.
                System.Data.DataTable dt = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM [{0}] WITH(NOLOCK) WHERE ID = {1}", _tableName, id), GetConnectionString());

                if (dt != null && dt.Rows.Count > 0)
                {
                    return MapMetadata(dt.Rows[0]);
                }
                else
                    throw new Exception("No se econtro el registro [{0}] con [{1}].");
            }
            else
                throw new Exception(string.Format("No se encontro el nombre de la tabla [{0}].", "@DetalleComplementoTimbradoFiscalDigital_Aux_20"));
        }
        catch (Exception ex)
        {
            throw new Exception(string.Format("No se puede convertir la info en objeto de datos debido a: {0}", ex.Message));
        }
    }

    /// <summary>
    /// Obtiene la lista de metadatos desde la base de datos por UUID
    /// </summary>
    /// <param name="uuid">UUID a buscar</param>
    public List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_MetadatosInfo> GetMetadataList(string uuid)
    {
        try
        {
            if (!string.IsNullOrEmpty(_tableName))
            {
                List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_MetadatosInfo> metas = new List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_MetadatosInfo>();
                // Only the seven columns that MapMetadata reads are selected. A column added to
                // MapMetadata must also be added here, or the row indexer throws for every row.
                // The UUID is quoted with single quotes doubled, and a null UUID is searched as an
                // empty string.
                System.Data.DataTable dt = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format("SELECT [ID],[UUID],[NombreEmisor],[RFCEmisor],[NombreReceptor],[RFCReceptor],[RFCProvCertif] FROM [{0}] WITH(NOLOCK) WHERE [UUID] = '{1}'", _tableName, (uuid ?? string.Empty).Replace("'", "''")), GetConnectionString());

                // No match returns an empty list, never null.
                if (dt != null && dt.Rows.Count > 0)
                {
                    foreach (System.Data.DataRow row in dt.Rows)
                        metas.Add(MapMetadata(row));

                }

                return metas;
            }
            else
                throw new Exception(string.Format("No se encontro el nombre de la tabla [{0}].", "@DetalleComplementoTimbradoFiscalDigital_Aux_20"));
        }
        catch (Exception ex)
        {
            throw new Exception(string.Format("No se puede convertir la info en objeto de datos debido a: {0}", ex.Message));
        }
    }

    /// <summary>
    /// Obtiene los datos de la fila y hacerlo instancia de la entidad.
    /// </summary>
    public LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_MetadatosInfo MapMetadata(System.Data.DataRow row)
    {
        try
        {
            if (row != null)
            {
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_MetadatosInfo be = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_MetadatosInfo();

                // Only ID, UUID, NombreEmisor, RFCEmisor, NombreReceptor, RFCReceptor and
                // RFCProvCertif are read. FechaEmision, Monto, Estatus and the other columns
                // written by InsertMetadata are therefore left as a new CLS_MetadatosInfo holds
                // them on every object these lookups return. A database NULL arrives as
                // DBNull.Value and passes these checks; for ID, int.Parse of its empty text
                // throws.
                if (row["ID"] != null)
                    be.Id = int.Parse(row["ID"].ToString());

                if (row["UUID"] != null)
                    be.UUID = row["UUID"].ToString();

                if (row["NombreEmisor"] != null)
                    be.NombreEmisor = row["NombreEmisor"].ToString();

                if (row["RFCEmisor"] != null)
                    be.RFCEmisor = row["RFCEmisor"].ToString();

                if (row["NombreReceptor"] != null)
                    be.NombreReceptor = row["NombreReceptor"].ToString();

                if (row["RFCReceptor"] != null)
                    be.RFCReceptor = row["RFCReceptor"].ToString();

                // The RFCProvCertif column fills RFCPac, mirroring the mapping used when writing.
                if (row["RFCProvCertif"] != null)
                    be.RFCPac = row["RFCProvCertif"].ToString();

                return be;
            }
            else
                throw new Exception(string.Format("No se puede convertir la fila en objeto datafield, porque el DataRow es nulo."));
        }
        catch (Exception ex)
        {
            throw new Exception(string.Format("No se puede convertir la info en objeto de datos debido a: {0}", ex.Message));
        }
    }

    public List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_MetadatosInfo> GetMetadataBatch(int[] ids)
    {
        try
        {
            // Refreshes the shared _tableName before each batch query. The new value stays in the
            // field for the other methods.
            _tableName = Master.GetHeaderTableName("@DetalleComplementoTimbradoFiscalDigital_Aux_20");

            if (!string.IsNullOrEmpty(_tableName))
            {
                List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_MetadatosInfo> metas = new List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_MetadatosInfo>();
                // The trailing space lets the optional WHERE clause be appended directly.
                string sql = string.Format("SELECT * FROM [{0}] WITH(NOLOCK) ",_tableName );

                // A null array and an empty array both give an empty string, so no WHERE clause is
                // added and every row of the table is returned. For ids {3, 7, 12} the clause
                // becomes WHERE [ID] IN ( 3,7,12 ).
                string strIDs = ids != null ? string.Join(",", ids) : string.Empty;

                if (!string.IsNullOrEmpty(strIDs))
                {
                    sql += string.Format("WHERE [ID] IN ( {0} )", strIDs);
                }


                System.Data.DataTable dt = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sql, GetConnectionString());

                // A null table yields an empty list. Rows are mapped in the order the query
                // returns them.
                if (dt != null)
                {
                    foreach (System.Data.DataRow row in dt.Rows)
                        metas.Add(MapMetadata(row));
                }

                return metas;
            }
            else
                throw new Exception(string.Format("No se encontro el nombre de la tabla [{0}].", "@DetalleComplementoTimbradoFiscalDigital_Aux_20"));
        }
        catch (Exception ex)
        {
            throw new Exception(string.Format("No se puede cargar los metadatos debido a : [{0}]", ex.Message));
        }
    }
}
