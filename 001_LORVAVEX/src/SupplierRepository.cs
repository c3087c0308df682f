/*
 * Reads and writes supplier records in a book table whose physical name is looked up at call time.
 * Every method that reaches the database first creates a CLS_MAESTRA with the stored connection
 * string and asks it for the table name under one fixed lookup key; all of them except
 * DeleteAllSuppliers stop with a sentinel result when that name is empty. Reads build SQL text
 * directly, then either map a row into CLS_PProveedores_Info through MapSupplier or return raw
 * DataTables. Writes hand a list of column/value pairs to Functions under the same key. The
 * connection string must be set, by the constructor or SetConnectionString, before any database
 * call, and every failure is rethrown as a plain Exception carrying only the original message.
 */
using System;
using System.Data;
using System.Collections.Generic;
using LORVAVEX.PROCNASA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using static LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper.Catalogos;

/// <summary>
/// Capa de business Catálogo de Proveedores de eBook
/// </summary>
internal sealed class SupplierRepository
{
	/// <summary>
	/// Null until the constructor finds a non-empty configured value or SetConnectionString is
	/// called. Every database method passes it both to CLS_MAESTRA for the table-name lookup and to
	/// SqlHelper or Functions for the statement itself.
	/// </summary>
	private string _SystemConnectionString;
	/// <summary>
	/// Shared scratch slot: each method that uses it overwrites it with a fresh lookup before
	/// reading it, so it only reflects the latest call. GetSupplierById uses a local variable
	/// instead and leaves this field untouched.
	/// </summary>
	string m_HeaderTableName = string.Empty;

	/// <summary>
	/// Default constructor
	/// </summary>
	public SupplierRepository()
	{
		// When the configured value is null or empty the field stays null, and a connection string
		// has to be supplied through SetConnectionString before any query.
		if (!String.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
		{
			this.SetConnectionString(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString);
		}
	}

	/// <summary>
	/// Conexión de BD de Sistemas.
	/// </summary>
	public string GetConnectionString()
	{
		// Returns the stored value with no fallback to configuration, so the result is null if
		// neither the constructor nor SetConnectionString provided one.
		return this._SystemConnectionString;
	}

	/// <summary>
	/// Asigna la conexión de BD de Sistemas.
	/// </summary>
	public void SetConnectionString(string p_ConnectionString)
	{
		// Stored as is; nothing here checks for null or empty values.
		this._SystemConnectionString = p_ConnectionString;
	}

	/// <summary>
	/// Procedimiento que convierte un registro en la clase de info de maestra Proveedor
	/// </summary>
	/// <param name="p_Registro">registro a convertir</param>
	/// <returns>retorna la información del proveedor</returns>
	public CLS_PProveedores_Info MapSupplier(DataRow p_Registro)
	{
		// Properties whose column holds DBNull are never assigned, so they keep whatever the
		// CLS_PProveedores_Info constructor gives them.
		CLS_PProveedores_Info info = new CLS_PProveedores_Info();

		try
		{
			// Each column is read by name with the same lookup keys that the insert and update
			// lists use. If the row lacks one of these columns, the DataRow indexer throws and the
			// catch wraps it. Only Id is converted: a stored 17, whether decimal or the text "17",
			// becomes 17, while a non-numeric value throws.
			if (p_Registro[StringLookup.wk(996442011)] != DBNull.Value)
			{
				info.Id = Convert.ToInt32(p_Registro[StringLookup.wk(996442011)]);
			}

			if( p_Registro[StringLookup.wk(996494963)] != DBNull.Value )
			{
				info.Vendor = p_Registro[StringLookup.wk(996494963)].ToString();
			}

			if( p_Registro[StringLookup.wk(996494950)] != DBNull.Value )
			{
				info.Country = p_Registro[StringLookup.wk(996494950)].ToString();
			}

			if( p_Registro[StringLookup.wk(996494872)] != DBNull.Value )
			{
				info.Name = p_Registro[StringLookup.wk(996494872)].ToString();
			}

			if( p_Registro[StringLookup.wk(996494861)] != DBNull.Value )
			{
				info.Name2 = p_Registro[StringLookup.wk(996494861)].ToString();
			}

			if( p_Registro[StringLookup.wk(996494849)] != DBNull.Value )
			{
				info.City = p_Registro[StringLookup.wk(996494849)].ToString();
			}
            
            if (p_Registro[StringLookup.wk(996494902)] != DBNull.Value)
			{
                info.PostalCode = p_Registro[StringLookup.wk(996494902)].ToString();
			}

			if( p_Registro[StringLookup.wk(996494885)] != DBNull.Value )
			{
				info.Street = p_Registro[StringLookup.wk(996494885)].ToString();
			}

			if( p_Registro[StringLookup.wk(996495320)] != DBNull.Value )
			{
				info.TaxNumber1 = p_Registro[StringLookup.wk(996495320)].ToString();
			}

			if( p_Registro[StringLookup.wk(996495303)] != DBNull.Value )
			{
				info.TaxNumber2 = p_Registro[StringLookup.wk(996495303)].ToString();
			}

			if( p_Registro[StringLookup.wk(996495350)] != DBNull.Value )
			{
				info.Telephone1 = p_Registro[StringLookup.wk(996495350)].ToString();
			}

			if( p_Registro[StringLookup.wk(996495333)] != DBNull.Value )
			{
				info.VATRegNo = p_Registro[StringLookup.wk(996495333)].ToString();
			}

			if( p_Registro[StringLookup.wk(996499550)] != DBNull.Value )
			{
				info.Email = p_Registro[StringLookup.wk(996499550)].ToString();
			}

			if( p_Registro[StringLookup.wk(996495254)] != DBNull.Value )
			{
				info.TipoRFC = p_Registro[StringLookup.wk(996495254)].ToString();
			}

			return info;
		}
		catch (Exception ex)
		{
			// Rethrowing with only the message drops the original exception type, inner exception
			// and stack trace; every catch in this class does the same.
			throw new Exception(ex.Message);
		}
	}

	/// <summary>
	/// Procedimiento que obtiene los valores encontrados en la BD
	/// </summary>
    /// <param name="eBOOKID">eBOOKID para la consulta</param>
	/// <returns>retorna registro Proveedores encontrado en un tipo de dato CLS_PProveedores_Info</returns>
    public CLS_PProveedores_Info GetSupplierById(int eBOOKID)
	{
		CLS_PProveedores_Info _info;

		try
		{
			_info = new CLS_PProveedores_Info();

			CLS_MAESTRA objClaseMaestra = new CLS_MAESTRA();

			// One connection string drives both the table-name lookup and the query below.
			objClaseMaestra.ConnectionString = this.GetConnectionString();

			// An empty table name returns null without running any query.
			string headerTableName = objClaseMaestra.GetHeaderTableName(StringLookup.wk(996412102));

			if (!string.IsNullOrEmpty(headerTableName))
			{
                // eBOOKID is an int, so formatting it into the text adds only an optional sign and
                // digits; for example 42 gives "where hb.eBOOKID = 42".
                string str_query = string.Format(@"select * from {0} hb where hb.eBOOKID = {1}", headerTableName, eBOOKID);

                DataTable dt_Proveedores = SqlHelper.ExecuteDatatable(str_query, this.GetConnectionString());

                // Only the first row is mapped. Null comes back both when no row matches and when
                // the table name is empty, so a caller cannot tell the two apart from the result.
                if (dt_Proveedores != null && dt_Proveedores.Rows.Count > 0)
                {
                    return MapSupplier(dt_Proveedores.Rows[0]);
                }
                else
                {
                    return null;
                }
            }
            else
            {
                return null;
            }
		}
		catch (Exception ex)
		{
			throw new Exception(ex.Message);
		}
	}

	/// <summary>
	/// Procedimiento que Inserta un nuevo registro en el libro de Proveedores
	/// </summary>
	/// <param name="bookProveedores_Info">Información del proveedor a guardar</param>
	/// <returns>Retorna con el eBOOKID insertado el registro en la BD</returns>
    public int InsertSupplier(CLS_PProveedores_Info bookProveedores_Info)
	{
		try
		{
            // A null argument skips everything and falls through to return 0, the same result as
            // an empty table name.
            if (bookProveedores_Info != null)
            {
                List<CLS_FieldValues> lst_FieldNames = new List<CLS_FieldValues>();

                // Thirteen column/value pairs, one for each mapped property except Id, using the
                // same keys and order in which MapSupplier reads them. The key is not sent, so
                // Functions.InsertinBook handles the row's identifier and this method passes back
                // that function's return value.
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996494963), bookProveedores_Info.Vendor, 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996494950), bookProveedores_Info.Country, 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996494872), bookProveedores_Info.Name, 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996494861), bookProveedores_Info.Name2, 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996494849), bookProveedores_Info.City, 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996494902), bookProveedores_Info.PostalCode, 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996494885), bookProveedores_Info.Street, 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996495320), bookProveedores_Info.TaxNumber1, 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996495303), bookProveedores_Info.TaxNumber2, 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996495350), bookProveedores_Info.Telephone1, 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996495333), bookProveedores_Info.VATRegNo, 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996499550), bookProveedores_Info.Email, 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996495254), bookProveedores_Info.TipoRFC, 0));


                CLS_MAESTRA objClaseMaestra = new CLS_MAESTRA();

                objClaseMaestra.ConnectionString = this.GetConnectionString();

                // The resolved name only gates the insert; InsertinBook receives the book key, not
                // the resolved name.
                m_HeaderTableName = objClaseMaestra.GetHeaderTableName(StringLookup.wk(996412102));

                if (!string.IsNullOrEmpty(m_HeaderTableName))
                {

                    return Functions.InsertinBook(StringLookup.wk(996412102),
                                                  lst_FieldNames, null, this.GetConnectionString());
                }
            }
        }
		catch (Exception ex)
		{
			throw new Exception(ex.Message);
		}

		// Reached when the argument is null or the table name is empty, so 0 stands for "nothing
		// inserted".
		return 0;
	}

    /// <summary>
    /// Procedimiento que Inserta un nuevo registro en el libro de Proveedores a partir de un registro
    /// </summary>
    /// <param name="p_Registro">registro con los datos del proveedor</param>
    /// <returns>Retorna con el eBOOKID insertado el registro en la BD</returns>
    public int InsertSupplierFromRow(DataRow p_Registro)
    {
        try
        {
            if (p_Registro != null)
            {
                List<CLS_FieldValues> lst_FieldNames = new List<CLS_FieldValues>();

                // Values are taken with ToString, so a DBNull column becomes an empty string here,
                // while MapSupplier would leave that property unset. A row that lacks any of these
                // columns throws before anything is written.
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996494963), p_Registro[StringLookup.wk(996494963)].ToString(), 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996494950), p_Registro[StringLookup.wk(996494950)].ToString(), 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996494872), p_Registro[StringLookup.wk(996494872)].ToString(), 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996494861), p_Registro[StringLookup.wk(996494861)].ToString(), 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996494849), p_Registro[StringLookup.wk(996494849)].ToString(), 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996494902), p_Registro[StringLookup.wk(996494902)].ToString(), 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996494885), p_Registro[StringLookup.wk(996494885)].ToString(), 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996495320), p_Registro[StringLookup.wk(996495320)].ToString(), 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996495303), p_Registro[StringLookup.wk(996495303)].ToString(), 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996495350), p_Registro[StringLookup.wk(996495350)].ToString(), 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996495333), p_Registro[StringLookup.wk(996495333)].ToString(), 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996499550), p_Registro[StringLookup.wk(996499550)].ToString(), 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996495254), p_Registro[StringLookup.wk(996495254)].ToString(), 0));


                CLS_MAESTRA objClaseMaestra = new CLS_MAESTRA();

                objClaseMaestra.ConnectionString = this.GetConnectionString();

                m_HeaderTableName = objClaseMaestra.GetHeaderTableName(StringLookup.wk(996412102));

                if (!string.IsNullOrEmpty(m_HeaderTableName))
                {

                    return Functions.InsertinBook(StringLookup.wk(996412102),
                                                   lst_FieldNames, null, this.GetConnectionString());
                }
            }
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message);
        }

        // Reached when the row is null or the table name is empty.
        return 0;
    }

	/// <summary>
	/// Procedimiento que Actualiza un registro en el libro de Proveedores
	/// </summary>
	/// <param name="p_BookProveedores_Info">Información del proveedor a guardar</param>
	/// <returns>Retorna el resultado de la actualización en la BD</returns>
	public int UpdateSupplier(CLS_PProveedores_Info p_BookProveedores_Info)
	{
		try
		{
			if (p_BookProveedores_Info != null)
			{
				List<CLS_FieldValues> lst_FieldNames = new List<CLS_FieldValues>();

                // Same thirteen pairs as InsertSupplier. The record to change is identified
                // separately by Id, not by this list.
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996494963), p_BookProveedores_Info.Vendor, 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996494950), p_BookProveedores_Info.Country, 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996494872), p_BookProveedores_Info.Name, 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996494861), p_BookProveedores_Info.Name2, 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996494849), p_BookProveedores_Info.City, 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996494902), p_BookProveedores_Info.PostalCode, 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996494885), p_BookProveedores_Info.Street, 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996495320), p_BookProveedores_Info.TaxNumber1, 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996495303), p_BookProveedores_Info.TaxNumber2, 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996495350), p_BookProveedores_Info.Telephone1, 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996495333), p_BookProveedores_Info.VATRegNo, 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996499550), p_BookProveedores_Info.Email, 0));
                lst_FieldNames.Add(new CLS_FieldValues(StringLookup.wk(996495254), p_BookProveedores_Info.TipoRFC, 0));


                CLS_MAESTRA objClaseMaestra = new CLS_MAESTRA();

				objClaseMaestra.ConnectionString = this.GetConnectionString();

                m_HeaderTableName = objClaseMaestra.GetHeaderTableName(StringLookup.wk(996412102));

				if (!string.IsNullOrEmpty(m_HeaderTableName))
				{
                    // p_BookProveedores_Info.Id selects the record, and the result of UpdateinBook
                    // is returned unchanged.
                    return Functions.UpdateinBook(StringLookup.wk(996412102),
												  lst_FieldNames, null, p_BookProveedores_Info.Id, this.GetConnectionString());
				}
			}

			// Int32.MinValue marks a null argument or an empty table name. The insert methods use
			// 0 for the same cases, so callers have to test for the sentinel that matches the
			// method.
			return Int32.MinValue;
		}
		catch (Exception ex)
		{
			throw new Exception(ex.Message);
		}
	}

    /// <summary>
    /// Procedimiento que obtiene el eBOOKID de un proveedor encontrado en la BD
    /// </summary>
    /// <param name="v_EbookId">eBOOKID para la consulta</param>
    /// <returns>retorna el eBOOKID encontrado</returns>
    public int CountSupplierRecords(int v_EbookId)
    {
        try
        {

            CLS_MAESTRA objClaseMaestra = new CLS_MAESTRA();

            objClaseMaestra.ConnectionString = this.GetConnectionString();

            m_HeaderTableName = objClaseMaestra.GetHeaderTableName(StringLookup.wk(996412102));

            if (!string.IsNullOrEmpty(m_HeaderTableName))
            {
                // Returns the matching eBOOKID itself, not a row count: asking for 42 yields 42
                // when that row exists. If the helper yields null when nothing matches,
                // Convert.ToInt32 turns it into 0.
                return Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format(@"select eBOOKID  from {0} hb where eBOOKID = {1}"
                                    , m_HeaderTableName, v_EbookId), this.GetConnectionString()));
            }

            // Int32.MinValue means the table name could not be resolved, which keeps it apart from
            // the 0 returned when nothing matches.
            return Int32.MinValue;
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message);
        }
    }


    /// <summary>
    /// Procedimiento que obtiene el eBOOKID del proveedor que coincide con los datos dados
    /// </summary>
    /// <param name="Vendor">Proveedor</param>
    /// <param name="Name">Nombre</param>
    /// <param name="TaxNumber1">RFC</param>
    /// <returns>retorna el eBOOKID encontrado</returns>
    public int CountWhereFieldsMatch(string Vendor, string Name, string TaxNumber1)
    {
        try
        {

            CLS_MAESTRA objClaseMaestra = new CLS_MAESTRA();

            objClaseMaestra.ConnectionString = this.GetConnectionString();

            m_HeaderTableName = objClaseMaestra.GetHeaderTableName(StringLookup.wk(996412102));

            if (!string.IsNullOrEmpty(m_HeaderTableName))
            {
                // Column names are fixed in the SQL text, and each value passes through
                // EscapeSqlText; for example a'b is written as a''b inside the quotes. A null
                // argument stays null, which string.Format writes as nothing, so that filter
                // compares against an empty literal. If several rows match, the scalar is the
                // eBOOKID of whichever row the database returns first.
                return Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format(@"select eBOOKID  from {0} hb where Proveedor = '{1}' and Nombre = '{2}' and RFC = '{3}'"
                                    , m_HeaderTableName, EscapeSqlText(Vendor), EscapeSqlText(Name), EscapeSqlText(TaxNumber1)), this.GetConnectionString()));
            }

            return Int32.MinValue;
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message);
        }
    }

    /// <summary>
    /// Procedimiento que borra todos los registros de la tabla de Proveedores
    /// </summary>
    public void DeleteAllSuppliers()
    {
        try
        {

            CLS_MAESTRA objClaseMaestra = new CLS_MAESTRA();

            objClaseMaestra.ConnectionString = this.GetConnectionString();

            m_HeaderTableName = objClaseMaestra.GetHeaderTableName(StringLookup.wk(996412102));

            // Removes every row of the resolved table in a single statement that does not go
            // through Functions.
            SqlHelper.ExecuteNonQuery(string.Format(@"truncate Table {0}", m_HeaderTableName), this.GetConnectionString());

            
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message);
        }
    }

    /// <summary>
    /// Procedimiento que trae los proveedores que coinciden con el proveedor dado
    /// </summary>
    /// <param name="p_Library">Proveedor a buscar</param>
    /// <returns>Lista de proveedores</returns>
    public DataTable GetSuppliersByFilter(string p_Library)
    {
        // Starts as an empty DataTable with no columns, which is what the caller receives when the
        // table name is empty.
        DataTable results = new DataTable();
        try
        {
            CLS_MAESTRA dbMaestra = new CLS_MAESTRA();
            dbMaestra.ConnectionString = this.GetConnectionString();
            m_HeaderTableName = dbMaestra.GetHeaderTableName(StringLookup.wk(996412102));
            if (!string.IsNullOrEmpty(m_HeaderTableName))
            {
                // p_Library is compared with the Proveedor column after its quotes are doubled; a
                // null value becomes an empty literal.
                results = SqlHelper.ExecuteDatatable(String.Format(@"select * from {0} where Proveedor = '{1}'".ToString(), m_HeaderTableName, EscapeSqlText(p_Library)),
                                    this.GetConnectionString());
            }

            return results;
        }
        catch (Exception ex)
        {
            
            throw new Exception(ex.Message);
        }
    }

    /// <summary>
    /// Procedimiento que trae todos los proveedores del libro de Proveedores
    /// </summary>
    /// <returns>Lista de proveedores</returns>
    public DataTable GetAllSuppliers()
    {
        DataTable results = new DataTable();
        try
        {
            CLS_MAESTRA dbMaestra = new CLS_MAESTRA();
            dbMaestra.ConnectionString = this.GetConnectionString();
            m_HeaderTableName = dbMaestra.GetHeaderTableName(StringLookup.wk(996412102));
            if (!string.IsNullOrEmpty(m_HeaderTableName))
            {
                // Every column, with rows ordered by eBOOKID; GetSupplierList issues the same
                // query.
                results = SqlHelper.ExecuteDatatable(String.Format(@"select * from {0} ORDER BY {0}.eBOOKID" .ToString(), m_HeaderTableName),
                                    this.GetConnectionString());
            }

            return results;
        }
        catch (Exception ex)
        {

            throw new Exception(ex.Message);
        }
    }

    /// <summary>
    /// Procedimiento que trae la lista de proveedores del libro de Proveedores
    /// </summary>
    /// <returns>Lista de proveedores</returns>
    public DataTable GetSupplierList()
    {
        DataTable results = new DataTable();
        try
        {
            CLS_MAESTRA dbMaestra = new CLS_MAESTRA();
            dbMaestra.ConnectionString = this.GetConnectionString();
            m_HeaderTableName = dbMaestra.GetHeaderTableName(StringLookup.wk(996412102));
            if (!string.IsNullOrEmpty(m_HeaderTableName))
            {
                // Same query as GetAllSuppliers: every column, ordered by eBOOKID.
                results = SqlHelper.ExecuteDatatable(String.Format(@"select * from {0} ORDER BY {0}.eBOOKID".ToString(), m_HeaderTableName),
                                    this.GetConnectionString());
            }

            return results;
        }
        catch (Exception ex)
        {

            throw new Exception(ex.Message);
        }
    }

    /// <summary>
    /// Procedimiento que trae el RFC de todos los proveedores del libro de Proveedores
    /// </summary>
    /// <returns>Lista de RFC de proveedores</returns>
    public DataTable GetSupplierSummary()
    {
        DataTable results = new DataTable();
        try
        {
            CLS_MAESTRA dbMaestra = new CLS_MAESTRA();
            dbMaestra.ConnectionString = this.GetConnectionString();
            m_HeaderTableName = dbMaestra.GetHeaderTableName(StringLookup.wk(996412102));
            if (!string.IsNullOrEmpty(m_HeaderTableName))
            {
                // Only the RFC column is returned, still ordered by eBOOKID as in GetAllSuppliers.
                results = SqlHelper.ExecuteDatatable(String.Format(@"select RFC from {0} ORDER BY {0}.eBOOKID ".ToString(), m_HeaderTableName),
                                    this.GetConnectionString());
            }


            return results;
        }
        catch (Exception ex)
        {

            throw new Exception(ex.Message);
        }
    }

    /// <summary>
    /// Duplica las comillas simples de un texto para usarlo dentro de una literal SQL
    /// </summary>
    private static string EscapeSqlText(string p_Value)
    {
        // Doubles each single quote, so a quote in the value is read as a character instead of
        // ending the SQL literal; for example a'b becomes a''b. Null passes through as null.
        return p_Value == null ? null : p_Value.Replace("'", "''");
    }
}
