/*
 * Reads and writes a supplier catalogue stored as a "book" whose physical table name is looked up
 * by book name on every call through CLS_MAESTRA.GetHeaderTableName. Reads turn DataRow columns
 * into CLS_PProveedores_Info objects. Writes build a list of CLS_FieldValues and pass it to
 * Functions.InsertinBook or UpdateinBook. Deletes are soft: they negate NUM_DOC, so queries that
 * filter on num_doc>0 skip those rows. ConnectionString is shared by all calls and copied into
 * each CLS_MAESTRA, and every data method rethrows any failure as a plain Exception that carries
 * only the original message.
 */
using System;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper.Catalogos;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.PROCNASA.DataAccess;
using static LORVAVEX.PROCNASA.GLOBAL;
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Paper.Catalogos
{
    internal class CLS_PProveedores_DAL
    {
        /// <summary>
        /// Logical book name, not a table name: it is resolved to the header table at call time and
        /// is also passed directly to InsertinBook and UpdateinBook.
        /// </summary>
        public const string BookName = "PProveedor";
        /// <summary>
        /// Filled by the constructor only when CONFIG has a non-empty value; otherwise it stays
        /// null, and the caller must set it before any data method runs.
        /// </summary>
        public string ConnectionString { get; set; }
        /// <summary>
        /// Overwritten by each method that resolves the table, so it only reflects the most recent
        /// call; no method relies on a value left by an earlier one.
        /// </summary>
        string HeaderTableName = string.Empty;
        public CLS_PProveedores_DAL()
        {
            if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
            {
                ConnectionString = CONFIG.SystemConnectionString;
            }
        }
        /// <summary>
        /// Doubles single quotes so a value can sit inside a '...' SQL literal, e.g. O'Brien
        /// becomes O''Brien. Null stays null, and string.Format then renders it as nothing, giving
        /// ''. It is applied only to string arguments; integer ids are formatted in directly.
        /// </summary>
        private static string EscapeSql(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }
        /// <summary>
        /// Copies each of the fourteen expected columns that is not DBNull; a DBNull column leaves
        /// that property at its default. A row missing any of these columns throws, and the error
        /// is rethrown. Rows from GetEntityObject(int) and GetProveedoresE carry these exact names;
        /// rows from GetProveedores use renamed columns such as ID and "Name 2", so they do not fit
        /// here.
        /// </summary>
        public CLS_PProveedores_Info GetEntityObject(DataRow row)
        {
            CLS_PProveedores_Info PProveedoresEntity = new CLS_PProveedores_Info();
            try
            {
                // NUM_DOC maps to Id; Convert.ToInt32 throws if the stored value is not numeric.
                if (row["NUM_DOC"] != DBNull.Value) PProveedoresEntity.Id = Convert.ToInt32(row["NUM_DOC"]);
                if (row["Vendor"] != DBNull.Value) PProveedoresEntity.Vendor = row["Vendor"].ToString();
                if (row["Country"] != DBNull.Value) PProveedoresEntity.Country = row["Country"].ToString();
                if (row["Name"] != DBNull.Value) PProveedoresEntity.Name = row["Name"].ToString();
                if (row["Name2"] != DBNull.Value) PProveedoresEntity.Name2 = row["Name2"].ToString();
                if (row["City"] != DBNull.Value) PProveedoresEntity.City = row["City"].ToString();
                if (row["PostalCode"] != DBNull.Value) PProveedoresEntity.PostalCode = row["PostalCode"].ToString();
                if (row["Street"] != DBNull.Value) PProveedoresEntity.Street = row["Street"].ToString();
                if (row["TaxNumber1"] != DBNull.Value) PProveedoresEntity.TaxNumber1 = row["TaxNumber1"].ToString();
                if (row["TaxNumber2"] != DBNull.Value) PProveedoresEntity.TaxNumber2 = row["TaxNumber2"].ToString();
                if (row["Telephone1"] != DBNull.Value) PProveedoresEntity.Telephone1 = row["Telephone1"].ToString();
                if (row["VATRegNo"] != DBNull.Value) PProveedoresEntity.VATRegNo = row["VATRegNo"].ToString();
                if (row["Email"] != DBNull.Value) PProveedoresEntity.Email = row["Email"].ToString();
                if (row["TipoRFC"] != DBNull.Value) PProveedoresEntity.TipoRFC = row["TipoRFC"].ToString();
                return PProveedoresEntity;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        } 
        /// <summary>
        /// Returns null when the table name cannot be resolved or no row matches; otherwise it maps
        /// the first row returned. The num_doc &gt;0 condition hides soft-deleted rows, and any id
        /// of zero or below never matches.
        /// </summary>
        public CLS_PProveedores_Info GetEntityObject(int id)
        {
            try
            {
                CLS_PProveedores_Info PProveedoresInfo = new CLS_PProveedores_Info();
                CLS_MAESTRA objMaestra_DAL = new CLS_MAESTRA();
                objMaestra_DAL.ConnectionString = this.ConnectionString;
                string ttable = objMaestra_DAL.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(ttable))
                {
                    // For id 7 this becomes "... where (num_doc >0) and (num_doc =7)".
                    string strSql = string.Format("select * from {0} where (num_doc >0) and (num_doc ={1})", ttable, id);
                    DataTable dt = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(strSql, ConnectionString);
                    if (dt != null && dt.Rows.Count > 0)
                    {
                        return GetEntityObject(dt.Rows[0]);
                    }
                    else
                        return null;
                }
                else
                    return null;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Sends thirteen string fields but not Id, so the key is not taken from the object; the
        /// int result is whatever InsertinBook returns. Returns 0 when the object is null or the
        /// table name cannot be resolved. The resolved name is only checked; InsertinBook receives
        /// BookName.
        /// </summary>
        public int Insert(CLS_PProveedores_Info PProveedoresInfo) 
        {
            try
            {
                if (PProveedoresInfo != null)
                {
                    List<CLS_FieldValues> nvalues = new List<CLS_FieldValues>();
                    // Property values are passed as they are, so a null property reaches
                    // InsertinBook as null.
                    nvalues.Add(new CLS_FieldValues("Vendor", PProveedoresInfo.Vendor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("Country", PProveedoresInfo.Country, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("Name", PProveedoresInfo.Name, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("Name2", PProveedoresInfo.Name2, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("City", PProveedoresInfo.City, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("PostalCode", PProveedoresInfo.PostalCode, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("Street", PProveedoresInfo.Street, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("TaxNumber1", PProveedoresInfo.TaxNumber1, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("TaxNumber2", PProveedoresInfo.TaxNumber2, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("Telephone1", PProveedoresInfo.Telephone1, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("VATRegNo", PProveedoresInfo.VATRegNo, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("Email", PProveedoresInfo.Email, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("TipoRFC", PProveedoresInfo.TipoRFC, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    CLS_MAESTRA objMaestra_DAL = new CLS_MAESTRA();
                    objMaestra_DAL.ConnectionString = this.ConnectionString;
                    HeaderTableName = objMaestra_DAL.GetHeaderTableName(BookName);
                    if (!string.IsNullOrEmpty(HeaderTableName))
                        return Functions.InsertinBook(BookName, nvalues, null, ConnectionString);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            return 0;
        }
        /// <summary>
        /// Same fields as the object overload, but each value comes from DataRow.ToString. A DBNull
        /// column therefore becomes an empty string rather than null, and a missing column throws
        /// before anything is written. Returns 0 for a null row or an unresolved table.
        /// </summary>
        public int Insert(DataRow nRow)
        {
            try
            {
                if (nRow != null)
                {
                    List<CLS_FieldValues> nvalues = new List<CLS_FieldValues>();
                    nvalues.Add(new CLS_FieldValues("Vendor", nRow["Vendor"].ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("Country", nRow["Country"].ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("Name", nRow["Name"].ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("Name2", nRow["Name2"].ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("City", nRow["City"].ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("PostalCode", nRow["PostalCode"].ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("Street", nRow["Street"].ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("TaxNumber1", nRow["TaxNumber1"].ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("TaxNumber2", nRow["TaxNumber2"].ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("Telephone1", nRow["Telephone1"].ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("VATRegNo", nRow["VATRegNo"].ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("Email", nRow["Email"].ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("TipoRFC", nRow["TipoRFC"].ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    CLS_MAESTRA objMaestra_DAL = new CLS_MAESTRA();
                    objMaestra_DAL.ConnectionString = this.ConnectionString;
                    HeaderTableName = objMaestra_DAL.GetHeaderTableName(BookName);
                    if (!string.IsNullOrEmpty(HeaderTableName))
                        return Functions.InsertinBook(BookName, nvalues, null, ConnectionString);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            return 0;
        }
        /// <summary>
        /// Sends the same thirteen fields keyed by the object's Id, so Id must already identify an
        /// existing record. Returns int.MinValue, not 0 as Insert does, when the object is null or
        /// the table name cannot be resolved.
        /// </summary>
        public int Update(CLS_PProveedores_Info PProveedoresInfo)
        {
            try
            {
                if (PProveedoresInfo != null)
                {
                    List<CLS_FieldValues> nvalues = new List<CLS_FieldValues>();
                    nvalues.Add(new CLS_FieldValues("Vendor", PProveedoresInfo.Vendor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("Country", PProveedoresInfo.Country, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("Name", PProveedoresInfo.Name, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("Name2", PProveedoresInfo.Name2, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("City", PProveedoresInfo.City, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("PostalCode", PProveedoresInfo.PostalCode, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("Street", PProveedoresInfo.Street, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("TaxNumber1", PProveedoresInfo.TaxNumber1, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("TaxNumber2", PProveedoresInfo.TaxNumber2, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("Telephone1", PProveedoresInfo.Telephone1, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("VATRegNo", PProveedoresInfo.VATRegNo, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("Email", PProveedoresInfo.Email, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    nvalues.Add(new CLS_FieldValues("TipoRFC", PProveedoresInfo.TipoRFC, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    CLS_MAESTRA objMaestra_DAL = new CLS_MAESTRA();
                    objMaestra_DAL.ConnectionString = this.ConnectionString;
                    HeaderTableName = objMaestra_DAL.GetHeaderTableName(BookName);
                    if (!string.IsNullOrEmpty(HeaderTableName))
                    {
                        return Functions.UpdateinBook(BookName, nvalues, null, PProveedoresInfo.Id, ConnectionString);
                    }
                }
                return int.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Soft delete: for id 42, NUM_DOC becomes -42. GetEntityObject(int), GetProveedores and
        /// GetProveedoresE then skip the row, but ValidarProveedor, ListaProveedores and
        /// AyudaProveedores still see it. A second call with 42 matches nothing, while a call with
        /// -42 turns it back into 42.
        /// </summary>
        public int Delete(int id)
        {
            try
            {
                CLS_MAESTRA objMaestra_DAL = new CLS_MAESTRA();
                objMaestra_DAL.ConnectionString = this.ConnectionString;
                HeaderTableName = objMaestra_DAL.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // The id is formatted into the SQL as an integer, and the statement changes
                    // only rows whose NUM_DOC equals it exactly.
                    string strSql = string.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC = {1};", HeaderTableName, id);
                    // Returns whatever ExecuteScalar yields for an UPDATE, passed through
                    // Convert.ToInt32, which turns null into 0. It is not an affected-row count.
                    return Convert.ToInt32(PROCNASA.DataAccess.SqlHelper.ExecuteScalar(strSql, ConnectionString));
                }
                // int.MinValue means the table name could not be resolved and nothing was run.
                return int.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Matches only when tax number, name and vendor number are all exactly equal. There is no
        /// num_doc&gt;0 filter, so soft-deleted rows also match.
        /// </summary>
        public int ValidarProveedor(string RFC, string NombreProveedor,string NumeroProveedor)
        {
            try
            {
                CLS_MAESTRA objMaestra_DAL = new CLS_MAESTRA();
                objMaestra_DAL.ConnectionString = this.ConnectionString;
                HeaderTableName = objMaestra_DAL.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // Each string argument goes through EscapeSql, so a quote in a name such as
                    // O'Brien does not end the literal early.
                    string strSql = string.Format("SELECT * FROM {0} WHERE TaxNumber1='{1}' AND Name='{2}' and Vendor='{3}';", HeaderTableName, EscapeSql(RFC), EscapeSql(NombreProveedor), EscapeSql(NumeroProveedor));
                    // The query selects every column, so the int returned is whatever
                    // ExecuteScalar yields for that result set after Convert.ToInt32, with null
                    // becoming 0.
                    return Convert.ToInt32(PROCNASA.DataAccess.SqlHelper.ExecuteScalar(strSql, ConnectionString));
                }
                return int.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Removes every row of the book table, including soft-deleted ones.
        /// </summary>
        public void TruncateBook()
        {
            try
            {
                CLS_MAESTRA objMaestra_DAL = new CLS_MAESTRA();
                objMaestra_DAL.ConnectionString = this.ConnectionString;
                // Unlike the other methods, this one does not check for an empty table name. An
                // unresolved name produces "DELETE FROM ", which fails at the database and is
                // rethrown.
                HeaderTableName = objMaestra_DAL.GetHeaderTableName(BookName);
                string strSQL = string.Format("DELETE FROM {0}",HeaderTableName);
                SqlHelper.ExecuteNonQuery(strSQL, ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Returns only NUM_DOC for rows with the given vendor number whose trimmed TaxNumber1 is
        /// 12 or 13 characters long; an 11-character value is excluded. There is no num_doc&gt;0
        /// filter, so negated ids can appear. An unresolved table gives an empty DataTable with no
        /// columns.
        /// </summary>
        public DataTable ListaProveedores(string NumeroProveedor)
        {
            DataTable chkProveedor = new DataTable();
            try
            {
                CLS_MAESTRA objMaestra_DAL = new CLS_MAESTRA();
                objMaestra_DAL.ConnectionString = this.ConnectionString;
                HeaderTableName = objMaestra_DAL.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // Len is applied after trimming both ends, so surrounding spaces do not count
                    // toward the 12 to 13 length window.
                    string strSql = string.Format("select NUM_DOC from {0} where (Len(rtrim(Ltrim(TaxNumber1)))>=12 and Len(rtrim(Ltrim(TaxNumber1)))<=13) and Vendor='{1}';", HeaderTableName, EscapeSql(NumeroProveedor));
                    chkProveedor = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(strSql, ConnectionString);
                }
                return chkProveedor;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Lists every supplier whose trimmed TaxNumber1 is 12 or 13 characters long, with columns
        /// renamed to RFC, NumeroProveedor and Proveedor. Soft-deleted rows are not filtered out.
        /// </summary>
        public DataTable AyudaProveedores()
        {
            DataTable chkProveedor = new DataTable();
            try
            {
                CLS_MAESTRA objMaestra_DAL = new CLS_MAESTRA();
                objMaestra_DAL.ConnectionString = this.ConnectionString;
                HeaderTableName = objMaestra_DAL.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // The bracketed aliases set the column names that callers of this DataTable
                    // see, so renaming them changes what callers must read.
                    string strSql = string.Format("select TaxNumber1 as [RFC], Vendor as [NumeroProveedor],Name as [Proveedor] from {0} where (Len(rtrim(Ltrim(TaxNumber1)))>=12 and Len(rtrim(Ltrim(TaxNumber1)))<=13);", HeaderTableName);
                    chkProveedor = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(strSql, ConnectionString);
                }
                return chkProveedor;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Lists active suppliers only (num_doc&gt;0). Columns are renamed for display, for example
        /// NUM_DOC becomes ID and TaxNumber1 becomes "Tax Number 1". An unresolved table gives an
        /// empty DataTable with no columns.
        /// </summary>
        public DataTable GetProveedores()
        {
            DataTable chkProveedor = new DataTable();
            try
            {
                CLS_MAESTRA objMaestra_DAL = new CLS_MAESTRA();
                objMaestra_DAL.ConnectionString = this.ConnectionString;
                HeaderTableName = objMaestra_DAL.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // Aliases that contain spaces need the brackets; column lookups by these
                    // display names must match them exactly.
                    string strSql = string.Format("select NUM_DOC as [ID],Vendor,Country, Name, Name2 as [Name 2], City, PostalCode as [Postal Code], Street,TaxNumber1 as [Tax Number 1],TaxNumber2 as [Tax Number 2],Telephone1 as [Telephone 1],VATRegNo as [VAT Reg. No.], Email,TipoRFC as Tipo from {0}  where num_doc>0;", HeaderTableName);
                    chkProveedor = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(strSql, ConnectionString);
                }
                return chkProveedor;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Lists active suppliers whose vendor number starts with E. It keeps the stored column
        /// names, so each row can be passed straight to GetEntityObject(DataRow).
        /// </summary>
        public DataTable GetProveedoresE()
        {
            DataTable chkProveedor = new DataTable();
            try
            {
                CLS_MAESTRA objMaestra_DAL = new CLS_MAESTRA();
                objMaestra_DAL.ConnectionString = this.ConnectionString;
                HeaderTableName = objMaestra_DAL.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // SUBSTRING(Vendor,1,1) takes the first character, so a vendor E100 is
                    // included and A100 is not.
                    string strSql = string.Format("select NUM_DOC,Vendor,Country, Name, Name2, City, PostalCode, Street,TaxNumber1,TaxNumber2 ,Telephone1 ,VATRegNo, Email,TipoRFC from {0}  where num_doc>0 and SUBSTRING (Vendor ,1,1)='E';", HeaderTableName);
                    chkProveedor = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(strSql, ConnectionString);
                }
                return chkProveedor;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
    }
}
