/*
 * Reads and writes several tables through a shared SQL helper and a set of "book" insert and
 * update functions, covering a payments report, an account catalog, user-to-branch assignments and
 * the column names of voucher detail rows. Each store class copies the global configuration's
 * SystemConnectionString into a private field when it is constructed and passes that field to the
 * SQL helper or book function on each call, so SetConnectionString must be called before any query
 * if a different database is wanted. Text that is pasted into SQL passes through SqlValueEscaper
 * first. Writes are built as lists of name, value and field-type entries and are handed to
 * InsertinBook or UpdateinBook together with a book name. Failures are rethrown, and most are
 * first wrapped in a new Exception whose formatted message includes the original one.
 */
using System;
using System.Collections.Generic;
using System.Data;

/// <summary>
/// Prepares a string for placement inside a single-quoted SQL literal by doubling each single
/// quote. For example, it's becomes it''s, which the database reads back as one quote character and
/// not as the end of the literal.
/// </summary>
internal static class SqlValueEscaper {
    internal static string Escape(string value) {
        // A null value is returned as null rather than as an empty string, so a caller that feeds
        // the result into string.Replace removes the placeholder instead of inserting anything.
        return value == null ? null : value.Replace("'", "''");
    }
}

/// <summary>
/// Returns the payments report as a DataTable by taking one of two SQL texts stored as resources,
/// filling four placeholders in it and running the result on this loader's connection.
/// </summary>
internal sealed class PaymentsReportLoader {
    private string connectionString;
    public PaymentsReportLoader() {
        // CONFIG is checked for null before it is read. If it is null or its string is empty,
        // connectionString stays null until SetConnectionString is called.
        if (LORVAVEX.PROCNASA.GLOBAL.CONFIG != null && !string.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)) {
            SetConnectionString(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString);
        }
    }
    public string GetConnectionString() {
        return connectionString;
    }
    public void SetConnectionString(string value) {
        connectionString = value;
    }
    /// <summary>
    /// The length of mode alone picks the template: more than 10 characters selects the Excel
    /// resource, and anything shorter, such as a 7-character mode, selects the standard one. A null
    /// mode, firstCode or secondCode throws at .Length or .ToUpper inside the try block and is
    /// rethrown. A null firstValue or secondValue escapes to null, which makes Replace delete that
    /// placeholder.
    /// </summary>
    public System.Data.DataTable GetPaymentsReport(string firstValue, string secondValue, string mode, string firstCode, string secondCode) {
        try {
            if (mode.Length > 10) {
                string excelQuery = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties.Resources.SP_RPT_PAGOSRECIBIDOSEXCEL_AUDITANET.ToString();
                new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().ConnectionString = GetConnectionString();
                // The four replacements run in order on the Excel template. The two values are
                // escaped and inserted as they are, while each code is upper-cased, escaped and
                // placed between two copies of the same lookup string before it replaces its
                // placeholder.
                return LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(excelQuery.Replace(StringLookup.wk(996456258), SqlValueEscaper.Escape(firstValue)).Replace(StringLookup.wk(996425286), SqlValueEscaper.Escape(secondValue)).Replace(StringLookup.wk(996456308), StringLookup.wk(996456288) + SqlValueEscaper.Escape(firstCode.ToUpper()) + StringLookup.wk(996456288)).Replace(StringLookup.wk(996456216), StringLookup.wk(996456288) + SqlValueEscaper.Escape(secondCode.ToUpper()) + StringLookup.wk(996456288)), GetConnectionString());
            }
            // This is the path for a mode of 10 characters or fewer. It applies exactly the same
            // four replacements to the standard report template, so any change to the placeholders
            // has to be made in both branches.
            string query = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties.Resources.SP_RPT_PAGOSAUDITANET.ToString();
            new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().ConnectionString = GetConnectionString();
            return LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(query.Replace(StringLookup.wk(996456258), SqlValueEscaper.Escape(firstValue)).Replace(StringLookup.wk(996425286), SqlValueEscaper.Escape(secondValue)).Replace(StringLookup.wk(996456308), StringLookup.wk(996456288) + SqlValueEscaper.Escape(firstCode.ToUpper()) + StringLookup.wk(996456288)).Replace(StringLookup.wk(996456216), StringLookup.wk(996456288) + SqlValueEscaper.Escape(secondCode.ToUpper()) + StringLookup.wk(996456288)), GetConnectionString());
        } catch (System.Exception ex) {
            throw ex;
        }
    }
}

/// <summary>
/// Looks up two header table names through CLS_MAESTRA and inserts them into a format template
/// taken from StringLookup. Both methods use the same first table key and differ only in the second
/// key and in the order of the arguments.
/// </summary>
internal sealed class TableNameFormatter {
    public TableNameFormatter() {
    }
    /// <summary>
    /// Looks up the shared table name and a second table name, then formats them as {0} and {1} in
    /// that order.
    /// </summary>
    public string BuildFirstTableFormat() {
        string firstTable = string.Empty;
        string secondTable = string.Empty;
        string result = string.Empty;
        try {
            new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_gMaestraInfo();
            LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA master = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
            firstTable = master.GetHeaderTableName(StringLookup.wk(996423436));
            secondTable = master.GetHeaderTableName(StringLookup.wk(996415949));
            // The template is used only when both names were found. If either lookup returns null
            // or empty, the method returns string.Empty, which callers must treat as no result.
            if (!string.IsNullOrEmpty(firstTable) && !string.IsNullOrEmpty(secondTable)) {
                result = string.Format(StringLookup.wk(996594482), firstTable, secondTable);
            }
        } catch (System.Exception ex) {
            // Any failure reaches the caller as a plain Exception that carries only the original
            // message text.
            throw new System.Exception(ex.Message);
        }
        return result;
    }
    /// <summary>
    /// Uses the same first key as BuildFirstTableFormat with a different second key. It passes the
    /// second name as {0} and the shared name as {1}, which is the reverse of the first method.
    /// </summary>
    public string BuildSecondTableFormat() {
        string firstTable = string.Empty;
        string secondTable = string.Empty;
        string result = string.Empty;
        try {
            new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_gMaestraInfo();
            LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA master = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
            firstTable = master.GetHeaderTableName(StringLookup.wk(996423436));
            secondTable = master.GetHeaderTableName(StringLookup.wk(996428319));
            if (!string.IsNullOrEmpty(firstTable) && !string.IsNullOrEmpty(secondTable)) {
                // The arguments are in reversed order on purpose to match this template. Swapping
                // them would place each table name into the other's slot.
                result = string.Format(StringLookup.wk(996600551), secondTable, firstTable);
            }
        } catch (System.Exception ex) {
            throw new System.Exception(ex.Message);
        }
        return result;
    }
}

/// <summary>
/// Stores an accounting catalog as one header record per year, month and RFC with one detail row
/// per account, using InsertinBook and UpdateinBook. It also deletes a period's rows with two
/// direct SQL statements against the header and detail tables resolved in the constructor.
/// </summary>
internal sealed class AccountCatalogStore {
    /// <summary>
    /// This field is set only when the constructor found a connection string, and stays null
    /// otherwise.
    /// </summary>
    public LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA Master;
    /// <summary>
    /// The header and detail table names are resolved once, at construction. If they are empty,
    /// DeleteCatalogRows skips its work.
    /// </summary>
    private string headerTableName;
    private string detailTableName;
    private string connectionString;
    public AccountCatalogStore() {
        // In a new instance GetConnectionString is still null, so this check only tests whether
        // the configured string is non-empty.
        if (string.IsNullOrEmpty(GetConnectionString()) && !string.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)) {
            SetConnectionString(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString);
        }
        // The table names are resolved only when a connection string exists at this moment.
        // Calling SetConnectionString later changes the connection used for queries but does not
        // resolve the table names again.
        if (!string.IsNullOrEmpty(GetConnectionString())) {
            Master = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
            headerTableName = Master.GetHeaderTableName(StringLookup.wk(996455059));
            detailTableName = Master.GetDetailTableName(StringLookup.wk(996455059));
        }
    }
    public string GetConnectionString() {
        return connectionString;
    }
    public void SetConnectionString(string value) {
        connectionString = value;
    }
    /// <summary>
    /// Builds the header as seven entries in a fixed order. Anio is Numeric, RFC has the Key type
    /// and the other five are String. It returns the value from InsertinBook, and a null catalog
    /// returns 0 without touching the database.
    /// </summary>
    public int InsertCatalog(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ContabilidadElectronica.CLS_CatalogoCuentas_v1_3_Info.Catalogo catalog) {
        try {
            if (catalog != null) {
                System.Collections.Generic.List<System.Collections.Generic.List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues>> details = null;
                System.Collections.Generic.List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues> header = new System.Collections.Generic.List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues>();
                header.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(StringLookup.wk(996460146), catalog.Anio, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric));
                header.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(StringLookup.wk(996460132), catalog.Mes, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                header.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(StringLookup.wk(996434692), catalog.RFC, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Key));
                header.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(StringLookup.wk(996454468), catalog.Certificado, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                header.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(StringLookup.wk(996454580), catalog.NoCertificado, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                header.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(StringLookup.wk(996454514), catalog.Sello, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                header.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(StringLookup.wk(996471460), catalog.Version, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                // When Ctas is null or empty, details stays null and only the header is passed on,
                // with no list of detail rows.
                if (catalog.Ctas != null && catalog.Ctas.Count > 0) {
                    details = new System.Collections.Generic.List<System.Collections.Generic.List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues>>();
                    // Adds one row of six entries per account. CodAgrup and Nivel are Numeric and
                    // NumCta, Natur, Desc and SubCtaDe are String, so a catalog with 3 accounts
                    // sends 3 rows.
                    foreach (LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ContabilidadElectronica.CLS_CatalogoCuentas_v1_3_Info.Ctas account in catalog.Ctas) {
                        System.Collections.Generic.List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues> row = new System.Collections.Generic.List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues>();
                        row.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(StringLookup.wk(996454909), account.NumCta, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                        row.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(StringLookup.wk(996454928), account.Natur, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                        row.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(StringLookup.wk(996455021), account.Desc, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                        row.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(StringLookup.wk(996454999), account.CodAgrup, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric));
                        row.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(StringLookup.wk(996454916), account.Nivel, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric));
                        row.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(StringLookup.wk(996454968), account.SubCtaDe, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                        details.Add(row);
                    }
                }
                return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(StringLookup.wk(996455059), header, details, GetConnectionString());
            }
            return 0;
        } catch (System.Exception ex) {
            // Any failure, including one raised by InsertinBook, is rethrown as a new Exception
            // whose message is a lookup template filled with the original message.
            throw new System.Exception(string.Format(StringLookup.wk(996628877), ex.Message));
        }
    }
    /// <summary>
    /// Builds the same header and rows as InsertCatalog and calls UpdateinBook with catalog.Id as
    /// the record to change. The two field lists must be kept identical when either one is edited.
    /// A null catalog returns 0.
    /// </summary>
    public int UpdateCatalog(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ContabilidadElectronica.CLS_CatalogoCuentas_v1_3_Info.Catalogo catalog) {
        try {
            if (catalog != null) {
                System.Collections.Generic.List<System.Collections.Generic.List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues>> details = null;
                System.Collections.Generic.List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues> header = new System.Collections.Generic.List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues>();
                header.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(StringLookup.wk(996460146), catalog.Anio, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric));
                header.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(StringLookup.wk(996460132), catalog.Mes, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                header.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(StringLookup.wk(996434692), catalog.RFC, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Key));
                header.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(StringLookup.wk(996454468), catalog.Certificado, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                header.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(StringLookup.wk(996454580), catalog.NoCertificado, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                header.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(StringLookup.wk(996454514), catalog.Sello, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                header.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(StringLookup.wk(996471460), catalog.Version, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                if (catalog.Ctas != null && catalog.Ctas.Count > 0) {
                    details = new System.Collections.Generic.List<System.Collections.Generic.List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues>>();
                    foreach (LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ContabilidadElectronica.CLS_CatalogoCuentas_v1_3_Info.Ctas account in catalog.Ctas) {
                        System.Collections.Generic.List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues> row = new System.Collections.Generic.List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues>();
                        row.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(StringLookup.wk(996454909), account.NumCta, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                        row.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(StringLookup.wk(996454928), account.Natur, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                        row.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(StringLookup.wk(996455021), account.Desc, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                        row.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(StringLookup.wk(996454999), account.CodAgrup, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric));
                        row.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(StringLookup.wk(996454916), account.Nivel, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric));
                        row.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(StringLookup.wk(996454968), account.SubCtaDe, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                        details.Add(row);
                    }
                }
                return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(StringLookup.wk(996455059), header, details, catalog.Id, GetConnectionString());
            }
            return 0;
        } catch (System.Exception ex) {
            // This uses the same wrapping template as InsertCatalog, so the message alone does not
            // show whether an insert or an update failed.
            throw new System.Exception(string.Format(StringLookup.wk(996628877), ex.Message));
        }
    }
    /// <summary>
    /// Deletes a period only when year is positive, month is non-empty and both table names were
    /// resolved at construction. Otherwise it returns without doing anything and without raising an
    /// error. The month is escaped because it is text, while year is an int and is formatted as it
    /// is.
    /// </summary>
    public void DeleteCatalogRows(int year, string month) {
        try {
            if (year > 0 && !string.IsNullOrEmpty(month) && !string.IsNullOrEmpty(headerTableName) && !string.IsNullOrEmpty(detailTableName)) {
                string safeMonth = SqlValueEscaper.Escape(month);
                // The first statement is formatted with the detail table, the header table, the
                // month and year column names, the escaped month and the year. It runs before the
                // header-only statement below.
                LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteScalar(string.Format(StringLookup.wk(996614233), new object[]{detailTableName, headerTableName, StringLookup.wk(996460132), StringLookup.wk(996460146), safeMonth, year}), GetConnectionString(), 0);
                // The second statement takes only the header table, the two column names and the
                // values. For example, year 2023 and month 05 are applied to both statements.
                LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteScalar(string.Format(StringLookup.wk(996614178), new object[]{headerTableName, StringLookup.wk(996460132), StringLookup.wk(996460146), safeMonth, year}), GetConnectionString(), 0);
            }
        } catch (System.Exception ex) {
            // Failures from either statement are wrapped with a different lookup template from the
            // one used by insert and update.
            throw new System.Exception(string.Format(StringLookup.wk(996454844), ex.Message));
        }
    }
}

/// <summary>
/// Reads and maintains the rows that link a user name to a branch (Sucursal) in a single book. Its
/// insert and update methods go through the book functions, and its select and delete methods run
/// formatted SQL.
/// </summary>
internal sealed class UserBranchStore {
    private string connectionString;
    public UserBranchStore() {
        if (!string.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)) {
            SetConnectionString(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString);
        }
    }
    public string GetConnectionString() {
        return connectionString;
    }
    public void SetConnectionString(string value) {
        connectionString = value;
    }
    /// <summary>
    /// Resolves the table with a CLS_MAESTRA that uses this store's connection string, selects the
    /// rows for the escaped userName and maps each row to a CLS_UserSucursalInfo. It returns an
    /// empty list when nothing matches.
    /// </summary>
    public System.Collections.Generic.List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Restricciones.CLS_UserSucursalInfo> GetUserBranches(string userName) {
        System.Collections.Generic.List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Restricciones.CLS_UserSucursalInfo> result = new System.Collections.Generic.List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Restricciones.CLS_UserSucursalInfo>();
        try {
            string tableName = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA(){ConnectionString = GetConnectionString()}.GetHeaderTableName(StringLookup.wk(996496838));
            if (string.IsNullOrEmpty(tableName)) {
                // A missing table name is raised as an error rather than producing a query with no
                // table. The catch block below passes it on unchanged.
                throw new System.Exception(StringLookup.wk(996655356));
            }
            System.Data.DataTable table = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format(StringLookup.wk(996657100), tableName, SqlValueEscaper.Escape(userName)), GetConnectionString());
            if (table != null && table.Rows.Count > 0) {
                foreach (System.Data.DataRow row in table.Rows) {
                    LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Restricciones.CLS_UserSucursalInfo info = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Restricciones.CLS_UserSucursalInfo();
                    // The Id column is converted directly with Convert.ToInt32, so a DBNull in it
                    // throws. Usuario and Sucursal keep their defaults when their columns hold
                    // DBNull.
                    info.Id = System.Convert.ToInt32(row[StringLookup.wk(996568061)]);
                    if (row[StringLookup.wk(996496538)] != System.DBNull.Value) {
                        info.Usuario = row[StringLookup.wk(996496538)].ToString();
                    }
                    if (row[StringLookup.wk(996436373)] != System.DBNull.Value) {
                        info.Sucursal = row[StringLookup.wk(996436373)].ToString();
                    }
                    result.Add(info);
                }
            }
            return result;
        } catch (System.Exception ex) {
            throw ex;
        }
    }
    /// <summary>
    /// Deletes every row for the escaped userName and returns the count from ExecuteNonQuery. The
    /// table name comes from the static Functions.GetHeaderTableName, which receives no connection
    /// string here.
    /// </summary>
    public int DeleteUserBranch(string userName) {
        try {
            if (!string.IsNullOrEmpty(userName)) {
                string tableName = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(StringLookup.wk(996496838));
                return LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(string.Format(StringLookup.wk(996657049), tableName, SqlValueEscaper.Escape(userName)), GetConnectionString());
            }
            // A null or empty userName is thrown inside the try block. The catch below therefore
            // wraps it in the same way as a database error, writes it to the console and throws it
            // again.
            throw new System.Exception(StringLookup.wk(996657080));
        } catch (System.Exception ex) {
            string message = string.Format(StringLookup.wk(996655251), ex.Message);
            System.Console.WriteLine(message);
            throw new System.Exception(message);
        }
    }
    /// <summary>
    /// Inserts a single record with Usuario and Sucursal as String entries and no detail rows. A
    /// null info raises an error that is then wrapped, logged to the console and rethrown.
    /// </summary>
    public int InsertUserBranch(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Restricciones.CLS_UserSucursalInfo info) {
        try {
            if (info != null) {
                System.Collections.Generic.List<System.Collections.Generic.List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues>> details = null;
                System.Collections.Generic.List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues> fields = new System.Collections.Generic.List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues>();
                fields.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(StringLookup.wk(996496538), info.Usuario, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                fields.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(StringLookup.wk(996436373), info.Sucursal, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(StringLookup.wk(996496838), fields, details, GetConnectionString());
            }
            throw new System.Exception(StringLookup.wk(996496470));
        } catch (System.Exception ex) {
            string message = string.Format(StringLookup.wk(996656901), ex.Message);
            System.Console.WriteLine(message);
            throw new System.Exception(message);
        }
    }
    /// <summary>
    /// Sends the Id both as a Numeric entry, converted to text, and as the record key for
    /// UpdateinBook, followed by Usuario and Sucursal. A null info uses the same lookup message as
    /// the empty-name case in DeleteUserBranch.
    /// </summary>
    public int UpdateUserBranch(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Restricciones.CLS_UserSucursalInfo info) {
        try {
            if (info != null) {
                System.Collections.Generic.List<System.Collections.Generic.List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues>> details = null;
                System.Collections.Generic.List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues> fields = new System.Collections.Generic.List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues>();
                string idField = StringLookup.wk(996568061).ToString();
                fields.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(idField, info.Id.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric));
                fields.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(StringLookup.wk(996496538), info.Usuario, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                fields.Add(new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues(StringLookup.wk(996436373), info.Sucursal, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(StringLookup.wk(996496838), fields, details, info.Id, GetConnectionString());
            }
            throw new System.Exception(StringLookup.wk(996657080));
        } catch (System.Exception ex) {
            string message = string.Format(StringLookup.wk(996655270), ex.Message);
            System.Console.WriteLine(message);
            throw new System.Exception(message);
        }
    }
}

/// <summary>
/// Replaces each field-name property of the base FieldNames with a column name read from
/// StringLookup. Each getter looks its value up again on every read and nothing is cached, so the
/// names follow whatever StringLookup returns.
/// </summary>
internal sealed class VoucherDetailFieldNames : LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_gComprobanteDetalleInfo.FieldNames {
    public VoucherDetailFieldNames() {
    }
    public override string Cantidad {
        get { return StringLookup.wk(996466876); }
    }
    public override string ComprobanteId {
        get { return StringLookup.wk(996442011); }
    }
    public override string Descripcion {
        get { return StringLookup.wk(996436455); }
    }
    public override string Importe {
        get { return StringLookup.wk(996417691); }
    }
    public override string NoIdentificacion {
        get { return StringLookup.wk(996420110); }
    }
    public override string Unidad {
        get { return StringLookup.wk(996420566); }
    }
    public override string ValorUnitario {
        get { return StringLookup.wk(996420553); }
    }
    public override string Id {
        get { return StringLookup.wk(996657786); }
    }
    public override string Clave {
        get { return StringLookup.wk(996466861); }
    }
    public override string ClaveProdServ {
        get { return StringLookup.wk(996420597); }
    }
    public override string ClaveUnidad {
        get { return StringLookup.wk(996420577); }
    }
    public override string DescuentoC {
        get { return StringLookup.wk(996466777); }
    }
    /// <summary>
    /// The Tras_ group has seven properties: Base, Impuesto, TipoFactor, TasaoCuota, Importe, Iva
    /// and IEPS. The Ret_ group below has only the first five of those.
    /// </summary>
    public override string Tras_Base {
        get { return StringLookup.wk(996466753); }
    }
    public override string Tras_Impuesto {
        get { return StringLookup.wk(996466798); }
    }
    public override string Tras_TipoFactor {
        get { return StringLookup.wk(996466711); }
    }
    public override string Tras_TasaoCuota {
        get { return StringLookup.wk(996466750); }
    }
    public override string Tras_Importe {
        get { return StringLookup.wk(996466725); }
    }
    public override string Tras_Iva {
        get { return StringLookup.wk(996467151); }
    }
    public override string Tras_IEPS {
        get { return StringLookup.wk(996467197); }
    }
    public override string Ret_Base {
        get { return StringLookup.wk(996467178); }
    }
    public override string Ret_Impuesto {
        get { return StringLookup.wk(996467094); }
    }
    public override string Ret_TipoFactor {
        get { return StringLookup.wk(996467134); }
    }
    public override string Ret_TasaoCuota {
        get { return StringLookup.wk(996467108); }
    }
    public override string Ret_Importe {
        get { return StringLookup.wk(996467018); }
    }
    public override string ObjetoImp {
        get { return StringLookup.wk(996467059); }
    }
    public override string ClaveGuidDet {
        get { return StringLookup.wk(996467043); }
    }
    /// <summary>
    /// A nested sealed class with no members other than its empty constructor.
    /// </summary>
    public sealed class Placeholder {
        public Placeholder() {
        }
    }
}
