/*
 * Stores and reads CLS_FormaDePagoDiesel_Info records in the book named FormaDePagoDiesel. Writes
 * go through the eBOOK Functions.InsertinBook and UpdateinBook by book name and pass only Clave
 * and Descripcion. Reads build SQL text against the header table name that the constructor
 * resolves once through CLS_MAESTRA and keeps in _tableName. GetById and GetByKey both hand the
 * first matching row to MapFromRow. When no system connection string is configured, the table name
 * stays null, so CountById returns 0 and the two Get methods throw.
 */
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CalculoDiesel;
using LORVAVEX.PROCNASA.DataAccess;
using System;
using System.Collections.Generic;
using System.Data;

internal sealed class PaymentFormRepository
{
    #region Declarations
    /// <summary>
    /// Created by the constructor only when a connection string is configured; otherwise it is left
    /// null.
    /// </summary>
    public CLS_MAESTRA Maestra;        // MAESTRA Book
    /// <summary>
    /// Resolved once in the constructor and null when no system connection string was configured;
    /// the read methods test it before building any SQL.
    /// </summary>
    private string _tableName;       // Database table name
    private string _connectionString;       // Database connection string

    #endregion

    #region Constructor
    public PaymentFormRepository()
    {
        // Without a configured connection string nothing is initialised, and ConnectionString,
        // Maestra and _tableName all stay null.
        if (!string.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
        {
            ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString;
            Maestra = new CLS_MAESTRA();
            _tableName = Maestra.GetHeaderTableName("FormaDePagoDiesel");
        }
    }
    #endregion

    #region Properties

    /// <summary>
    /// Get-Set the database connection string property
    /// </summary>
    /// <returns></returns>
    public string ConnectionString
    {
        get { return _connectionString; }
        set { _connectionString = value; }
    }
    #endregion

    #region Metodos

    /// <summary>
    /// Inserta información del FormaDePago
    /// </summary>
    /// <param name="formaDePago"></param>
    /// <returns></returns>
    public int Insert(CLS_FormaDePagoDiesel_Info formaDePago)
    {
        try
        {
            if (formaDePago != null)
            {
                List<CLS_FieldValues> lstDeFieldsValues =
                    new List<CLS_FieldValues>();
                // Only Clave (as Text) and Descripcion (as NText) are sent; Id is not among the
                // values, so the insert sets no other field.
                lstDeFieldsValues.Add(new CLS_FieldValues("Clave", formaDePago.Clave, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                lstDeFieldsValues.Add(new CLS_FieldValues("Descripcion", formaDePago.Descripcion, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NText));

                // Returns whatever int InsertinBook yields for the FormaDePagoDiesel book.
                return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(
                    "FormaDePagoDiesel", lstDeFieldsValues, null, ConnectionString);
            }
            else
            {
                // Thrown inside the try, so the catch wraps it and the caller sees the Error al
                // insertar message followed by this text.
                throw new Exception("Los parámetros no son válidos.");
            }
        }
        catch (Exception Exp)
        {
            // Each data method in this class ends the same way: the caught message is embedded in
            // a new Exception with an operation-specific Spanish prefix.
            throw new Exception(string.Format("Error al insertar la Forma de Pago.\nVerifique: {0}", Exp.Message));
        }
    }

    /// <summary>
    /// Actualiza información de la Forma de Pago
    /// </summary>
    /// <param name="formaDePago"></param>
    /// <returns></returns>
    public int Update(CLS_FormaDePagoDiesel_Info formaDePago)
    {
        try
        {
            //Valida los parámetros de entrada y realiza la operación
            if (formaDePago != null)
            {
                List<CLS_FieldValues> lstDeFieldsValues =
                    new List<CLS_FieldValues>();
                lstDeFieldsValues.Add(new CLS_FieldValues("Clave", formaDePago.Clave, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                lstDeFieldsValues.Add(new CLS_FieldValues("Descripcion", formaDePago.Descripcion, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NText));


                // The record is located by formaDePago.Id, and Clave and Descripcion are the only
                // fields written.
                return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(
                    "FormaDePagoDiesel", lstDeFieldsValues, null, formaDePago.Id, ConnectionString);
            }
            else
            {
                throw new Exception("Los parámetros no son válidos.");
            }
        }
        catch (Exception Exp)
        {
            throw new Exception(string.Format("Error al actualizar El FormaDePagoDiesel.\nVerifique: {0}", Exp.Message));
        }
    }

    /// <summary>
    /// Obtiene el número de Forma de Pago con el identificador especificado
    /// </summary>
    /// <param name="id"></param>
    /// <returns></returns>
    public int CountById(int id)
    {
        try
        {
            // An unresolved table name yields 0 rather than an error, so a caller cannot tell a
            // missing table from a missing record.
            if (!string.IsNullOrEmpty(_tableName))
            {
                // The int id is formatted as a number, so with table name T and id 7 the command
                // reads SELECT COUNT(Id) FROM [T] WHERE [Id] = 7.
                string sql = string.Format("SELECT COUNT({1}) FROM [{0}] WHERE [{1}] = {2}", _tableName, "Id", id);

                // ExecuteScalar's single value is converted to Int32, so a matching Id gives at
                // least 1 and no match gives 0.
                return Convert.ToInt32(SqlHelper.ExecuteScalar(sql, ConnectionString));
            }
            else
            {
                return 0;
            }
        }
        catch (Exception ex)
        {
            throw new Exception(string.Format("Error al contar el número de Forma de Pago. Verifique: {0}", ex.Message));
        }
    }

    /// <summary>
    /// Gets Forma de Pago by the specified Id
    /// </summary>
    /// <param name="id">Id parameter</param>
    public CLS_FormaDePagoDiesel_Info GetById(long id)
    {
        try
        {
            if (!string.IsNullOrEmpty(_tableName))
            {
                // The id is formatted into the SQL text, so with table T and id 42 the command
                // reads SELECT * FROM [T] WHERE [T].[Id] = 42.
                string sqlCommand = string.Format("SELECT * FROM [{0}] WHERE [{0}].[Id] = {1}", _tableName, id);

                //Execute method
                DataTable tblForma = SqlHelper.ExecuteDatatable(sqlCommand, ConnectionString);

                if (tblForma != null && tblForma.Rows.Count > 0)
                {
                    // Only the first row is mapped; any further rows with the same Id are ignored.
                    return MapFromRow(tblForma.Rows[0]);
                }
                else
                {
                    // A missing row returns null, unlike a missing table name, which throws.
                    return null;
                }
            }
            else
            {
                throw new Exception(string.Format("No se obtuvo el nombre de la tabla '{0}'.", "FormaDePagoDiesel"));
            }
        }
        catch (Exception Exp)
        {
            throw new Exception(string.Format("Error al obtener la Forma de Pago.\nVerifique: {0}", Exp.Message));
        }
    }

    /// <summary>
    /// Convierte un registro en la información de la Forma de Pago
    /// </summary>
    /// <param name="drwRow"></param>
    public CLS_FormaDePagoDiesel_Info MapFromRow(DataRow drwRow)
    {
        try
        {
            if (drwRow != null)
            {

                CLS_FormaDePagoDiesel_Info objFormaPago = new CLS_FormaDePagoDiesel_Info();

                // Each column is copied only when the indexer returns non-null; otherwise the
                // property keeps its default value.
                if (drwRow["Id"] != null)
                {
                    // Id goes through ToString and int.Parse, so text that does not parse as an
                    // Int32 raises an exception, which the catch wraps.
                    objFormaPago.Id = int.Parse(drwRow["Id"].ToString());
                }

                if (drwRow["Clave"] != null)
                {
                    objFormaPago.Clave = drwRow["Clave"].ToString();
                }

                if (drwRow["Descripcion"] != null)
                {
                    objFormaPago.Descripcion = drwRow["Descripcion"].ToString();
                }


                return objFormaPago;
            }
            else
            {
                // A null row is rejected here, and the catch adds the Error al obtener prefix to
                // this message.
                throw new Exception("Los paámetros de entrada no están definidos.");
            }
        }
        catch (Exception Exp)
        {
            throw new Exception(string.Format("Error al obtener la Forma de Pago.\nVerifique: {0}", Exp.Message));
        }
    }

    /// <summary>
    /// Obtiene la Forma de Pago con la descripción especificada.
    /// </summary>
    /// <param name="Descripcion"></param>
    /// <returns></returns>
    public CLS_FormaDePagoDiesel_Info GetByKey(string Descripcion)
    {
        try
        {
            if (!string.IsNullOrEmpty(_tableName))
            {
                // Each single quote is doubled so the value stays inside the quoted SQL literal,
                // so a'b becomes a''b. A null Descripcion formats as an empty string, so the query
                // compares against ''.
                string valorSeguro = Descripcion == null ? null : Descripcion.Replace("'", "''");
                // Selects only Id, Clave and Descripcion, the same columns MapFromRow reads, and
                // filters on Descripcion, not on Clave.
                string sqlCommand = string.Format("SELECT [{3}].[{0}], [{3}].[{1}], [{3}].[{2}] " +
                                             " FROM [{3}] " +
                                             " WHERE [{3}].[{2}] = '{4}'", "Id", "Clave", "Descripcion", _tableName, valorSeguro);

                //Execute method
                DataTable tblFormaPago = SqlHelper.ExecuteDatatable(sqlCommand, ConnectionString);

                if (tblFormaPago != null && tblFormaPago.Rows.Count > 0)
                {
                    // When several rows share the description, only the first returned row is
                    // mapped.
                    return MapFromRow(tblFormaPago.Rows[0]);
                }
                else
                {
                    return null;
                }
            }
            else
            {
                throw new Exception(string.Format("No se obtuvo el nombre de la tabla '{0}'.", "FormaDePagoDiesel"));
            }
        }
        catch (Exception Exp)
        {
            throw new Exception(string.Format("Error al obtener la Forma de Pago.\nVerifique: {0}", Exp.Message));
        }
    }
    #endregion
}
