/*
 * Persists CLS_ClavesDiesel_Info entities to one logical table, whose physical name Master
 * resolves when the object is built. Inserts and updates send the Clave and Nombre columns through
 * Functions. Lookups by ID or by Clave run SQL text through SqlHelper and turn the first returned
 * row into an entity with MapKey. Setup happens only when the configured connection string is
 * non-empty; otherwise the table name stays null, CountById answers 0 and both lookups throw. Any
 * failure inside a public data method is rethrown as a new Exception carrying the original message
 * in its text.
 */
using System;
using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;

internal sealed class DieselKeyRepository
{
    /// <summary>
    /// Stays null when no connection string is configured, because the constructor then skips
    /// creating it.
    /// </summary>
    public LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA Master;

    /// <summary>
    /// Shared by CountById, GetById and GetByKeyCode. Each of them checks it for null or empty
    /// before building SQL.
    /// </summary>
    private string _tableName;
    private string _connectionString;

    public DieselKeyRepository()
    {
        // With an empty setting, neither the connection string nor the table name is assigned.
        if (!string.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
        {
            SetConnectionString(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString);
            Master = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
            _tableName = Master.GetHeaderTableName("@ClavesDiesel_Aux_02");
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

    /// <summary>
    /// Insert en la base de datos eBook
    /// </summary>
    /// <param name="be">Objeto de la entidad CLS_ClavesDiesel_Info</param>
    /// <returns>Numerico mayor a 0, si el insert es exitoso</returns>
    public int InsertKey(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CalculoDiesel.CLS_ClavesDiesel_Info be)
    {
        try
        {
            if (be != null)
            {
                List<CLS_FieldValues> fieldValues = new List<CLS_FieldValues>();

                // Clave is sent with the Decimal field type and Nombre as text. The entity's Id is
                // not among the values for an insert.
                fieldValues.Add(new CLS_FieldValues("Clave", be.Clave, ModEnums.FieldType.Decimal));
                fieldValues.Add(new CLS_FieldValues("Nombre", be.Nombre, ModEnums.FieldType.Text));

                return Functions.InsertinBook("@ClavesDiesel_Aux_02", fieldValues, null, GetConnectionString());
            }
            else
                throw new Exception("El objeto [@ClavesDiesel_Info] no puede ser nulo.");
        }
        catch (Exception ex)
        {
            // The null-argument exception thrown above is caught here too, so a null entity
            // produces this message wrapping the null message.
            throw new Exception(string.Format("No se inserto el [@ClavesDiesel_Info] debido a: [{0}].", ex.Message));
        }
    }

    /// <summary>
    /// Actualizar en la base de datos eBook
    /// </summary>
    /// <param name="be">Objeto de la entidad CLS_ClavesDiesel_Info</param>
    /// <returns>1, si la actualizacion es exitosa</returns>
    public int UpdateKey(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CalculoDiesel.CLS_ClavesDiesel_Info be)
    {
        try
        {
            if (be != null)
            {
                List<CLS_FieldValues> fieldValues = new List<CLS_FieldValues>();

                fieldValues.Add(new CLS_FieldValues("Clave", be.Clave, ModEnums.FieldType.Decimal));
                fieldValues.Add(new CLS_FieldValues("Nombre", be.Nombre, ModEnums.FieldType.Text));

                // be.Id selects the row to change; the same two columns as InsertKey are
                // rewritten.
                return Functions.UpdateinBook("@ClavesDiesel_Aux_02", fieldValues, null, be.Id, GetConnectionString());
            }
            else
                throw new Exception("El objeto [@ClavesDiesel_Info] no puede ser nulo.");
        }
        catch (Exception ex)
        {
            throw new Exception(string.Format("No se actualizo el [@ClavesDiesel_Info] debido a: [{0}].", ex.Message));
        }
    }

    /// <summary>
    /// Metodo que devuelve si existe un registro por ID
    /// </summary>
    public int CountById(int id)
    {
        try
        {
            if (!string.IsNullOrEmpty(_tableName))
            {
                // The id is placed directly into the text, so id 12 ends the query with WHERE [ID]
                // = 12. The count comes back through Convert.ToInt32.
                return Convert.ToInt32(LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteScalar(string.Format("SELECT COUNT([ID]) FROM [{0}] WITH(NOLOCK) WHERE [{1}] = {2}", _tableName, "ID", id), GetConnectionString()));
            }
            else
                return 0;
        }
        catch (Exception ex)
        {
            throw new Exception(string.Format("No se puede verificar si existe el ID Proceso debido a:{0}", ex.Message));
        }
    }

    /// <summary>
    /// Obtiene la instancia del objeto procesado desde la base de datos por ID
    /// </summary>
    public LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CalculoDiesel.CLS_ClavesDiesel_Info GetById(long id)
    {
        try
        {
            if (!string.IsNullOrEmpty(_tableName))
            {
                // The long id is formatted into the SQL as is. When no row matches, the result is
                // null rather than an exception.
                System.Data.DataTable dt = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM [{0}] WITH(NOLOCK) WHERE ID = {1}", _tableName, id), GetConnectionString());

                if (dt != null && dt.Rows.Count > 0)
                {
                    return MapKey(dt.Rows[0]);
                }
                else
                    return null;
            }
            else
                throw new Exception(string.Format("No se encontro el nombre de la tabla [{0}].", "@ClavesDiesel_Aux_02"));
        }
        catch (Exception ex)
        {
            throw new Exception(string.Format("No se puede convertir la info en objeto de datos debido a: {0}", ex.Message));
        }
    }

    /// <summary>
    /// Obtiene los datos de la fila y hacerlo instancia de la entidad.
    /// </summary>
    public LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CalculoDiesel.CLS_ClavesDiesel_Info MapKey(System.Data.DataRow row)
    {
        try
        {
            if (row != null)
            {
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CalculoDiesel.CLS_ClavesDiesel_Info be = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CalculoDiesel.CLS_ClavesDiesel_Info();

                // A NULL ID arrives as DBNull.Value, which passes this check, and int.Parse of its
                // empty text then throws. Clave is read back with ToString, so the Decimal value
                // written by InsertKey returns as text.
                if (row["ID"] != null)
                    be.Id = int.Parse(row["ID"].ToString());

                if (row["Clave"] != null)
                    be.Clave = row["Clave"].ToString();

                if (row["Nombre"] != null)
                    be.Nombre = row["Nombre"].ToString();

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

    /// <summary>
    /// Obtiene la instancia del objeto procesado desde la base de datos
    /// </summary>
    /// <param name="clave">Clave a buscar</param>
    public LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CalculoDiesel.CLS_ClavesDiesel_Info GetByKeyCode(string clave)
    {
        try
        {
            if (!string.IsNullOrEmpty(_tableName))
            {
                // A null clave is searched as an empty string, and each single quote is doubled so
                // the value stays inside the literal: O'B is sent as 'O''B'. When several rows
                // share a Clave, ORDER BY ID DESC puts the highest ID first, and only that row is
                // mapped.
                System.Data.DataTable dt = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM [{0}] WITH(NOLOCK) WHERE [{1}] = '{2}' ORDER BY [{3}] DESC", _tableName, "Clave", (clave ?? string.Empty).Replace("'", "''"), "ID"), GetConnectionString());

                // When nothing matches, the result is null, as in GetById.
                if (dt != null && dt.Rows.Count > 0)
                {
                    return MapKey(dt.Rows[0]);
                }
                else
                    return null;
            }
            else
                throw new Exception(string.Format("No se encontro el nombre de la tabla [{0}].", "@ClavesDiesel_Aux_02"));
        }
        catch (Exception ex)
        {
            throw new Exception(string.Format("No se puede cargar el ultimo registro del proceso debido a : [{0}]", ex.Message));
        }
    }
}
