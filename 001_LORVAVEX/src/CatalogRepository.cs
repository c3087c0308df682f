/*
 * Maps CatalogEntry objects to rows of one logical table and back. The constructor asks Master for
 * the physical table name and captures the configured connection string. Insert and update build a
 * list of column values and hand it to Functions. The count and lookup methods run SQL text
 * directly through SqlHelper, and GetById turns its single row into an entity through MapEntry.
 * Every public data method catches any failure and throws a new Exception whose text embeds the
 * original message.
 */
using System;
using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;

internal sealed class CatalogRepository
{
    /// <summary>
    /// Created only when a connection string is configured, so it stays null otherwise.
    /// </summary>
    public LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA Master;

    /// <summary>
    /// Physical table name returned by Master. It stays null when the constructor skips setup,
    /// which makes CountById return 0 and GetById throw.
    /// </summary>
    private string _tableName;
    private string _connectionString;

    public CatalogRepository()
    {
        // When the configured connection string is null or empty, the connection string, Master
        // and the table name all stay null.
        if (!string.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
        {
            SetConnectionString(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString);
            Master = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
            _tableName = Master.GetHeaderTableName("@AV_RelacionTabuladorAntigConsumoCombustin_Aux");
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
    /// <param name="be">Objeto de la entidad CatalogEntry</param>
    /// <returns>Numerico mayor a 0, si el insert es exitoso</returns>
    public int InsertEntry(CatalogEntry be)
    {
        try
        {
            if (be != null)
            {
                List<CLS_FieldValues> fieldValues = new List<CLS_FieldValues>();

                // Only the code and description are sent. The entity's ID is not among the values,
                // so whatever GetId holds plays no part in the insert.
                fieldValues.Add(new CLS_FieldValues("CLACD_Descripcion", be.GetCode(), ModEnums.FieldType.Text));
                fieldValues.Add(new CLS_FieldValues("Cantidad_Descripcion", be.GetDescription(), ModEnums.FieldType.Text));

                return Functions.InsertinBook("@AV_RelacionTabuladorAntigConsumoCombustin_Aux", fieldValues, null, GetConnectionString());
            }
            else
                throw new Exception("El objeto [@ClavesDiesel_Info] no puede ser nulo.");
        }
        catch (Exception ex)
        {
            // This catch also receives the null-argument exception thrown above, so a null entry
            // surfaces as the insert message wrapping the null message. Only the text of the
            // original exception is carried over, not the exception object.
            throw new Exception(string.Format("No se inserto el [@ClavesDiesel_Info] debido a: [{0}].", ex.Message));
        }
    }

    /// <summary>
    /// Actualizar en la base de datos eBook
    /// </summary>
    /// <param name="be">Objeto de la entidad CatalogEntry</param>
    /// <returns>1, si la actualizacion es exitosa</returns>
    public int UpdateEntry(CatalogEntry be)
    {
        try
        {
            if (be != null)
            {
                List<CLS_FieldValues> fieldValues = new List<CLS_FieldValues>();

                fieldValues.Add(new CLS_FieldValues("CLACD_Descripcion", be.GetCode(), ModEnums.FieldType.Text));
                fieldValues.Add(new CLS_FieldValues("Cantidad_Descripcion", be.GetDescription(), ModEnums.FieldType.Text));

                // The entity's ID chooses the row to change; code and description are written with
                // the same column mapping as InsertEntry.
                return Functions.UpdateinBook("@AV_RelacionTabuladorAntigConsumoCombustin_Aux", fieldValues, null, be.GetId(), GetConnectionString());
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
                // The id is formatted straight into the SQL text, so id 5 yields WHERE [ID] = 5.
                // The scalar count is converted to int, so an ID with no row gives 0 rather than
                // an error.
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
    public CatalogEntry GetById(long id)
    {
        try
        {
            if (!string.IsNullOrEmpty(_tableName))
            {
                // Only the first row is mapped. No row gives null, whereas an empty table name
                // throws.
                System.Data.DataTable dt = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM [{0}] WITH(NOLOCK) WHERE ID = {1}", _tableName, id), GetConnectionString());

                if (dt != null && dt.Rows.Count > 0)
                {
                    return MapEntry(dt.Rows[0]);
                }
                else
                    return null;
            }
            else
                throw new Exception(string.Format("No se encontro el nombre de la tabla [{0}].", "@AV_RelacionTabuladorAntigConsumoCombustin_Aux"));
        }
        catch (Exception ex)
        {
            throw new Exception(string.Format("No se puede convertir la info en objeto de datos debido a: {0}", ex.Message));
        }
    }

    /// <summary>
    /// Obtiene los datos de la fila y hacerlo instancia de la entidad.
    /// </summary>
    public CatalogEntry MapEntry(System.Data.DataRow row)
    {
        try
        {
            if (row != null)
            {
                CatalogEntry be = new CatalogEntry();

                // A database NULL arrives from the indexer as DBNull.Value, not null, so it passes
                // these checks. For ID, int.Parse then receives empty text and throws, while the
                // text columns become empty strings. A column absent from the row makes the
                // indexer throw, and the catch below rewraps either case.
                if (row["ID"] != null)
                    be.SetId(int.Parse(row["ID"].ToString()));

                if (row["CLACD_Descripcion"] != null)
                    be.SetCode(row["CLACD_Descripcion"].ToString());

                if (row["Cantidad_Descripcion"] != null)
                    be.SetDescription(row["Cantidad_Descripcion"].ToString());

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
}
