/*
 * Reads and writes diesel quota records in a book table through shared data-access helpers. The
 * constructor sets the connection string, creates MasterData and resolves the physical header
 * table name only when the configured system connection string is non-empty; otherwise all three
 * stay null. Insert and Update build the same five field/value pairs and pass them, with the
 * header name format, to the book helpers. CountById and GetById query the resolved table by id,
 * and GetById turns the first row into an entity through MapRow. Every method rethrows failures as
 * a new Exception whose message is a resource template filled with the caught message text.
 */
using System;
using System.Collections.Generic;
using System.Data;

using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CalculoDiesel;
using LORVAVEX.PROCNASA.DataAccess;
using LORVAVEX.PROCNASA.GLOBAL;

internal sealed class DieselQuotaRepository
{
    public CLS_MAESTRA MasterData;
    /// <summary>
    /// Read only by CountById and GetById; when it is null, CountById returns 0 and GetById throws.
    /// </summary>
    private string headerTableName;
    private string connectionString;

    public DieselQuotaRepository()
    {
        if (String.IsNullOrEmpty(CONFIG.SystemConnectionString) == false)
        {
            SetConnectionString(CONFIG.SystemConnectionString);
            MasterData = new CLS_MAESTRA();
            headerTableName = MasterData.GetHeaderTableName(GlobalResource.dEI_CUOTAS_DIESEL__HEADER__NAME_FORMAT);
        }
    }
    public string GetConnectionString()
    {
        return connectionString;
    }
    /// <summary>
    /// Changing the connection string later does not recompute headerTableName or MasterData.
    /// </summary>
    public void SetConnectionString(string value)
    {
        connectionString = value;
    }
    public int Insert(CLS_CuotaDiesel_Info info)
    {
        int result = 0;

        try
        {
            if (info != null)
            {
                List<CLS_FieldValues> fields = new List<CLS_FieldValues>();
                // Each value goes as its ToString text, with a FieldType tag that tells the helper
                // how to treat that text.
                fields.Add(new CLS_FieldValues(GlobalResource.dEI_CUOTAS_DIESEL__DATE, info.Fecha.ToString(), FieldType.Date));
                fields.Add(new CLS_FieldValues(GlobalResource.dEI_CUOTAS_DIESEL__CUOTA, info.Cuota.ToString(), FieldType.Money));
                fields.Add(new CLS_FieldValues(GlobalResource.dEI_CUOTAS_DIESEL__DATE_PUBLICATION, info.FhaPublicacion.ToString(), FieldType.Date));
                fields.Add(new CLS_FieldValues(GlobalResource.dEI_CUOTAS_DIESEL__ENDING_DATE, info.FinAplicacion.ToString(), FieldType.Date));
                fields.Add(new CLS_FieldValues(GlobalResource.dEI_CUOTAS_DIESEL__REFERENCIA_DOF, info.ReferenciaDOF, FieldType.Text));
                // Passes the name format rather than headerTableName, so inserting does not depend
                // on the constructor having resolved the table name.
                result = Functions.InsertinBook(GlobalResource.dEI_CUOTAS_DIESEL__HEADER__NAME_FORMAT, fields, null, GetConnectionString());
            }
            else
            {
                // Caught just below and rewrapped, so a null info surfaces as an insert failure
                // carrying the INFO__FAIL text.
                throw new Exception(GlobalResource.dEI_CUOTAS_DIESEL__INFO__FAIL);
            }
        }
        catch (Exception ex)
        {
            throw new Exception(String.Format(GlobalResource.dEI_CUOTAS_DIESEL__INSERT__FAIL, ex.Message));
        }

        return result;
    }

    public int Update(CLS_CuotaDiesel_Info info)
    {
        int result = 0;

        try
        {
            if (info != null)
            {
                List<CLS_FieldValues> fields = new List<CLS_FieldValues>();
                fields.Add(new CLS_FieldValues(GlobalResource.dEI_CUOTAS_DIESEL__DATE, info.Fecha.ToString(), FieldType.Date));
                fields.Add(new CLS_FieldValues(GlobalResource.dEI_CUOTAS_DIESEL__CUOTA, info.Cuota.ToString(), FieldType.Money));
                fields.Add(new CLS_FieldValues(GlobalResource.dEI_CUOTAS_DIESEL__DATE_PUBLICATION, info.FhaPublicacion.ToString(), FieldType.Date));
                fields.Add(new CLS_FieldValues(GlobalResource.dEI_CUOTAS_DIESEL__ENDING_DATE, info.FinAplicacion.ToString(), FieldType.Date));
                fields.Add(new CLS_FieldValues(GlobalResource.dEI_CUOTAS_DIESEL__REFERENCIA_DOF, info.ReferenciaDOF, FieldType.Text));
                // Same field list as Insert; the row to change is picked by info.Id.
                result = Functions.UpdateinBook(GlobalResource.dEI_CUOTAS_DIESEL__HEADER__NAME_FORMAT, fields, null, info.Id, GetConnectionString());
            }
            else
            {
                throw new Exception(GlobalResource.dEI_CUOTAS_DIESEL__INFO__FAIL);
            }
        }
        catch (Exception ex)
        {
            throw new Exception(String.Format(GlobalResource.dEI_CUOTAS_DIESEL__UPDATE__FAIL, ex.Message));
        }

        return result;
    }

    public int CountById(int id)
    {
        try
        {
            // With no resolved table name, counting reports 0 instead of failing.
            if (String.IsNullOrEmpty(headerTableName) == false)
            {
                // The SQL text comes from a resource template filled with table name, id column
                // and id; the scalar is converted to int.
                return Convert.ToInt32(SqlHelper.ExecuteScalar(String.Format(GlobalResource.dBA__COUNT, headerTableName, GlobalResource.dBA__ID, id), GetConnectionString()));
            }
            else
            {
                return 0;
            }
        }
        catch (Exception ex)
        {
            throw new Exception(String.Format(GlobalResource.dBA__COUNT__FAIL, ex.Message));
        }
    }

    /// <summary>
    /// Takes a long, while CountById takes an int and MapRow parses Id with Int32.Parse.
    /// </summary>
    public CLS_CuotaDiesel_Info GetById(long id)
    {
        try
        {
            if (String.IsNullOrEmpty(headerTableName) == false)
            {
                DataTable table = SqlHelper.ExecuteDatatable(String.Format(GlobalResource.dBA__QUERY__INFO, headerTableName, id), GetConnectionString());
                // Only the first row is mapped; an empty or null table gives null.
                if (table != null && table.Rows.Count > 0)
                {
                    return MapRow(table.Rows[0]);
                }
                else
                {
                    return null;
                }
            }
            else
            {
                // Unlike CountById, a missing table name is an error here; the catch below rewraps
                // it as a query failure.
                throw new Exception(String.Format(GlobalResource.dBA__HEADER_TABLE_NAME__NULL, GlobalResource.dEI_CUOTAS_DIESEL__HEADER__NAME_FORMAT));
            }
        }
        catch (Exception ex)
        {
            throw new Exception(String.Format(GlobalResource.dBA__QUERY__FAIL, ex.Message));
        }
    }

    public CLS_CuotaDiesel_Info MapRow(DataRow row)
    {
        try
        {
            if (row != null)
            {
                CLS_CuotaDiesel_Info result = new CLS_CuotaDiesel_Info();
                // The DataRow indexer returns DBNull.Value for a SQL NULL, so these checks pass;
                // DBNull gives an empty string, which the date, decimal and int conversions
                // reject, so the whole row fails to map. An unknown column name also throws and is
                // rewrapped.
                if (row[GlobalResource.dBA__ID] != null)
                {
                    // Parsed from text, so a cell holding 42 gives "42" and then 42.
                    result.Id = Int32.Parse(row[GlobalResource.dBA__ID].ToString());
                }
                if (row[GlobalResource.dEI_CUOTAS_DIESEL__DATE] != null)
                {
                    result.Fecha = Convert.ToDateTime(row[GlobalResource.dEI_CUOTAS_DIESEL__DATE].ToString());
                }
                if (row[GlobalResource.dEI_CUOTAS_DIESEL__CUOTA] != null)
                {
                    // Text-to-decimal conversion uses the current culture's number format.
                    result.Cuota = Convert.ToDecimal(row[GlobalResource.dEI_CUOTAS_DIESEL__CUOTA].ToString());
                }
                if (row[GlobalResource.dEI_CUOTAS_DIESEL__DATE_PUBLICATION] != null)
                {
                    result.FhaPublicacion = Convert.ToDateTime(row[GlobalResource.dEI_CUOTAS_DIESEL__DATE_PUBLICATION].ToString());
                }
                if (row[GlobalResource.dEI_CUOTAS_DIESEL__ENDING_DATE] != null)
                {
                    result.FinAplicacion = Convert.ToDateTime(row[GlobalResource.dEI_CUOTAS_DIESEL__ENDING_DATE].ToString());
                }
                if (row[GlobalResource.dEI_CUOTAS_DIESEL__REFERENCIA_DOF] != null)
                {
                    result.ReferenciaDOF = row[GlobalResource.dEI_CUOTAS_DIESEL__REFERENCIA_DOF].ToString();
                }
                return result;
            }
            else
            {
                throw new Exception(GlobalResource.dBA__ROW__NULL);
            }
        }
        catch (Exception ex)
        {
            // GetById wraps this again, so a mapping error reaches its caller with the
            // query-failure message applied twice.
            throw new Exception(String.Format(GlobalResource.dBA__QUERY__FAIL, ex.Message));
        }
    }

}
