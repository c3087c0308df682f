/*
 * Moves records of the "B2B" book between ADO.NET DataRows, CLS_PaperB2B_Info objects and a
 * database table whose name is looked up on each call through
 * CLS_MAESTRA.GetHeaderTableName("B2B"). Reads go through FindById, which runs a SELECT and hands
 * the first row to MapRowToPaperInfo. Writes build a list of CLS_FieldValues, one per column, and
 * pass it with the book code to Functions.InsertinBook or Functions.UpdateinBook. The count
 * methods and ResetReceptionDates send SQL text through SqlHelper. Every data method uses the
 * instance connection string, so it must be set by the constructor or by the setter before any
 * call.
 */
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper;
using LORVAVEX.PROCNASA.DataAccess;
using static LORVAVEX.PROCNASA.GLOBAL;
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics.CodeAnalysis;
using System.Text;

/// <summary>
/// Holds only a connection string and the last looked-up table name. Each public data method
/// repeats the table lookup itself, so once the connection string is set the methods can be called
/// in any order. When the lookup yields null or empty text, most methods return a sentinel (null, 0
/// or int.MinValue) without touching the table, while ResetReceptionDates throws instead.
/// </summary>
internal sealed class PaperB2BService {

    #region Propiedades

    /// <summary>
    /// Stays null when the configured system connection string is empty and no value has been set
    /// through ConnectionString(string). Each data method passes it to every new CLS_MAESTRA it
    /// creates and to each SqlHelper call.
    /// </summary>
    private string connectionString;

    /// <summary>
    /// Insert, InsertFromRow, Update, the count methods and ResetReceptionDates overwrite this with
    /// the looked-up header table name, while FindById keeps its own local copy. Each method reads
    /// it only after assigning it in the same call.
    /// </summary>
    private string tableName
            = string.Empty;

    #endregion

    #region Constructors

    /// <summary>
    /// Copies CONFIG.SystemConnectionString only when it is non-empty, so an empty configuration
    /// leaves the connection string null until a caller supplies one through the setter.
    /// </summary>
    public PaperB2BService() {
        if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString)) {
            this.connectionString = CONFIG.SystemConnectionString;
        }
    }
    #endregion

    #region Getters & Setters

    /// <summary>
    /// This getter and setter pair stands in for a property. The setter replaces the connection
    /// string for all later calls on this instance, including those made through the CLS_MAESTRA
    /// objects each method creates.
    /// </summary>
    public string ConnectionString() { return this.connectionString; }
    public void ConnectionString(string p_value) { this.connectionString = p_value; }


    #endregion

    #region BusinessRules

    /// <summary>
    ///  Método que asigna los valores de registro
    /// </summary>
    /// <param name="p_dataRow">Registro de la tabla que contiene la base de datos.</param>
    public CLS_PaperB2B_Info MapRowToPaperInfo(DataRow p_dataRow) {

        // Copies each column into the matching property only when the column is not DBNull, so the
        // properties of null columns keep whatever value a new CLS_PaperB2B_Info starts with.
        // Every column name read here must exist in the row's table, because the DataRow indexer
        // throws for an unknown name. That failure, and any conversion error, reaches the caller
        // as a plain Exception carrying only the original message.
        CLS_PaperB2B_Info _Info = new CLS_PaperB2B_Info();

        try {
            // The key column is read under the name held by ModEnums.FIELD_AEBT_PK, taken from a
            // fresh ModEnums instance, and converted with Convert.ToInt32. A stored value outside
            // the Int32 range therefore throws an OverflowException, which the catch below
            // rewraps.
            if (p_dataRow[new ModEnums().FIELD_AEBT_PK] != DBNull.Value) { _Info.Id = Convert.ToInt32(p_dataRow[new ModEnums().FIELD_AEBT_PK]); }

            if (p_dataRow["DocumentCode"] != DBNull.Value) { _Info.DocumentCode = p_dataRow["DocumentCode"].ToString(); }

            // Date columns get a two-step test. DBNull leaves the property untouched, and a value
            // whose text is empty sets DateTime.MinValue. Any other value goes through
            // Convert.ToDateTime, which accepts a stored DateTime or a string parsable in the
            // current culture. The same pattern repeats for CFDI_FechaRegistroSAP and
            // Payment_FechaRegistroSAP.
            if (p_dataRow["ReceptionDate"] != DBNull.Value) {
                if (!String.IsNullOrEmpty(p_dataRow["ReceptionDate"].ToString())) {
                    _Info.ReceptionDate = Convert.ToDateTime(p_dataRow["ReceptionDate"]);
                }
                else {
                    _Info.ReceptionDate = System.DateTime.MinValue;
                }
            }

            if (p_dataRow["BatchNumber"] != DBNull.Value) { _Info.BatchNumber = Convert.ToInt32(p_dataRow["BatchNumber"]); }

            if (p_dataRow["Company_Code"] != DBNull.Value) { _Info.CompanyCode = p_dataRow["Company_Code"].ToString(); }

            if (p_dataRow["Company_Name"] != DBNull.Value) { _Info.CompanyName = p_dataRow["Company_Name"].ToString(); }

            if (p_dataRow["Company_RFC"] != DBNull.Value) { _Info.CompanyRFC = p_dataRow["Company_RFC"].ToString(); }

            if (p_dataRow["Customer_Number"] != DBNull.Value) { _Info.CustomerNumber = p_dataRow["Customer_Number"].ToString(); }

            if (p_dataRow["Customer_Name"] != DBNull.Value) { _Info.CustomerName = p_dataRow["Customer_Name"].ToString(); }

            if (p_dataRow["Customer_RFC"] != DBNull.Value) { _Info.CustomerRFC = p_dataRow["Customer_RFC"].ToString(); }

            if (p_dataRow["Vendor_Number"] != DBNull.Value) { _Info.VendorNumber = p_dataRow["Vendor_Number"].ToString(); }

            if (p_dataRow["Vendor_Name"] != DBNull.Value) { _Info.VendorName = p_dataRow["Vendor_Name"].ToString(); }

            if (p_dataRow["Vendor_RFC"] != DBNull.Value) { _Info.VendorRFC = p_dataRow["Vendor_RFC"].ToString(); }

            if (p_dataRow["CFDI_Document_Type"] != DBNull.Value) { _Info.CfdiDocumentType = p_dataRow["CFDI_Document_Type"].ToString(); }

            if (p_dataRow["CFDI_UUID"] != DBNull.Value) { _Info.CfdiUUID = p_dataRow["CFDI_UUID"].ToString(); }

            // Decimal columns are turned into text and parsed back with decimal.Parse. Because
            // ToString and Parse both use the current culture, a stored decimal survives the round
            // trip: 1234.50 becomes "1234.50" under a culture with a dot separator and parses back
            // to 1234.50. A string column holding text in another format throws a FormatException.
            if (p_dataRow["CFDI_Monto_Total"] != DBNull.Value) { _Info.CfdiMontoTotal = decimal.Parse(p_dataRow["CFDI_Monto_Total"].ToString()); }

            if (p_dataRow["CFDI_Moneda"] != DBNull.Value) { _Info.CfdiMoneda = p_dataRow["CFDI_Moneda"].ToString(); }

            if (p_dataRow["CFDI_Tipo_de_Cambio"] != DBNull.Value) { _Info.CfdiTipodeCambio = decimal.Parse(p_dataRow["CFDI_Tipo_de_Cambio"].ToString()); }

            if (p_dataRow["CFDI_Tax_Code"] != DBNull.Value) { _Info.CfdiTaxCode = Convert.ToInt32(p_dataRow["CFDI_Tax_Code"]); }

            if (p_dataRow["CFDI_Payment_Terms"] != DBNull.Value) { _Info.CfdiPaymentTerms = p_dataRow["CFDI_Payment_Terms"].ToString(); }

            if (p_dataRow["CFDI_NumRegistroSAP"] != DBNull.Value) { _Info.CfdiNumRegistroSAP = p_dataRow["CFDI_NumRegistroSAP"].ToString(); }

            if (p_dataRow["CFDI_FechaRegistroSAP"] != DBNull.Value) {
                if (!String.IsNullOrEmpty(p_dataRow["CFDI_FechaRegistroSAP"].ToString())) {
                    _Info.CfdiFechaRegistroSAP = Convert.ToDateTime(p_dataRow["CFDI_FechaRegistroSAP"]);
                }
                else {
                    _Info.CfdiFechaRegistroSAP = System.DateTime.MinValue;
                }
            }

            if (p_dataRow["PaymentBanckName"] != DBNull.Value) { _Info.PaymentBanckName = p_dataRow["PaymentBanckName"].ToString(); }

            if (p_dataRow["PaymentUUID"] != DBNull.Value) { _Info.PaymentUUID = p_dataRow["PaymentUUID"].ToString(); }

            if (p_dataRow["PaymentMontoTotal"] != DBNull.Value) { _Info.PaymentMontoTotal = decimal.Parse(p_dataRow["PaymentMontoTotal"].ToString()); }

            if (p_dataRow["PaymentMoneda"] != DBNull.Value) { _Info.PaymentMoneda = p_dataRow["PaymentMoneda"].ToString(); }

            if (p_dataRow["PaymentTipoDeCambio"] != DBNull.Value) { _Info.PaymentTipodeCambio = decimal.Parse(p_dataRow["PaymentTipoDeCambio"].ToString()); }

            if (p_dataRow["Payment_NumRegistroSAP"] != DBNull.Value) { _Info.PaymentNumRegistroSAP = p_dataRow["Payment_NumRegistroSAP"].ToString(); }

            if (p_dataRow["Payment_FechaRegistroSAP"] != DBNull.Value) {
                if (!String.IsNullOrEmpty(p_dataRow["Payment_FechaRegistroSAP"].ToString())) {
                    _Info.PaymentFechaRegistroSAP = Convert.ToDateTime(p_dataRow["Payment_FechaRegistroSAP"]);
                }
                else {
                    _Info.PaymentFechaRegistroSAP = System.DateTime.MinValue;
                }
            }

            if (p_dataRow["Factura"] != DBNull.Value) { _Info.Factura = p_dataRow["Factura"].ToString(); }

            return _Info;
        }
        catch (Exception _e) {
            // Rethrows as a new base Exception that holds only the message. Callers therefore
            // cannot catch by the original exception type and receive no inner exception.
            throw new Exception(_e.Message);
        }
    }

    /// <summary>
    /// Returns the record whose AEBT_PK equals p_RowId. It returns null when the header table name
    /// is empty or no row matches. If several rows match, only the first row in the result order is
    /// mapped.
    /// </summary>
    public CLS_PaperB2B_Info FindById(int p_RowId) {
        try {
            CLS_PaperB2B_Info _Info = new CLS_PaperB2B_Info();
            CLS_MAESTRA _MAESTRA = new CLS_MAESTRA { ConnectionString = this.ConnectionString() };
            // The table name is kept in a local here, so this method leaves the tableName field
            // unchanged.
            string _tableName = _MAESTRA.GetHeaderTableName("B2B");
            if (!string.IsNullOrEmpty(_tableName)) {

                // The id is formatted into the SQL text as an integer. For example, p_RowId 42
                // against a table named T gives "SELECT * FROM T WHERE AEBT_PK = 42".
                string _sqlText = string.Format("SELECT * FROM {0} WHERE AEBT_PK = {1}", _tableName, p_RowId);

                DataTable _Dt = SqlHelper.ExecuteDatatable(_sqlText, this.ConnectionString());

                // The null check comes before Rows.Count, so a null result from ExecuteDatatable
                // yields null rather than an exception.
                if (_Dt != null && _Dt.Rows.Count > 0) {
                    return MapRowToPaperInfo(_Dt.Rows[0]);
                }
                else {
                    return null;
                }
            }
            else {
                return null;
            }
        }
        catch (Exception _e) {
            throw new Exception(_e.Message);
        }
    }

    /// <summary>
    /// Builds one CLS_FieldValues per column, each value as text tagged with a ModEnums.FieldType,
    /// and passes the list with the book code "B2B" to Functions.InsertinBook, returning that
    /// result as it is. Returns 0 when p_Info is null or no header table name is found. Id is not
    /// part of the list.
    /// </summary>
    [SuppressMessage("Security", "CA2100:Revisar las consultas de SQL en busca de vulnerabilidades de seguridad", Justification = "<pendiente>")]
    public int Insert(CLS_PaperB2B_Info p_Info) {
        try {
            if (p_Info != null) {

                // These column names match the ones read by MapRowToPaperInfo and listed in
                // InsertFromRow and Update. A new column therefore needs an entry in all four
                // places to stay in step. Dates and numbers are sent as DateTime.ToString() and
                // decimal ToString() text in the current culture, so an unset date travels as the
                // text of DateTime.MinValue.
                List<CLS_FieldValues> _FieldValuesList = new List<CLS_FieldValues> {
                        new CLS_FieldValues("DocumentCode", p_Info.DocumentCode, ModEnums.FieldType.String),
                        new CLS_FieldValues("ReceptionDate", p_Info.ReceptionDate.ToString(), ModEnums.FieldType.Fecha),
                        new CLS_FieldValues("BatchNumber", p_Info.BatchNumber.ToString(), ModEnums.FieldType.Decimal),
                        new CLS_FieldValues("Company_Code", p_Info.CompanyCode, ModEnums.FieldType.String),
                        new CLS_FieldValues("Company_Name", p_Info.CompanyName, ModEnums.FieldType.String),
                        new CLS_FieldValues("Company_RFC", p_Info.CompanyRFC, ModEnums.FieldType.String),
                        new CLS_FieldValues("Customer_Number", p_Info.CustomerNumber, ModEnums.FieldType.String),
                        new CLS_FieldValues("Customer_Name", p_Info.CustomerName, ModEnums.FieldType.String),
                        new CLS_FieldValues("Customer_RFC", p_Info.CustomerRFC, ModEnums.FieldType.String),
                        new CLS_FieldValues("Vendor_Number", p_Info.VendorNumber, ModEnums.FieldType.String),
                        new CLS_FieldValues("Vendor_Name", p_Info.VendorName, ModEnums.FieldType.String),
                        new CLS_FieldValues("Vendor_RFC", p_Info.VendorRFC, ModEnums.FieldType.String),
                        new CLS_FieldValues("CFDI_Document_Type", p_Info.CfdiDocumentType, ModEnums.FieldType.String),
                        new CLS_FieldValues("CFDI_UUID", p_Info.CfdiUUID, ModEnums.FieldType.String),
                        new CLS_FieldValues("CFDI_Monto_Total", p_Info.CfdiMontoTotal.ToString(), ModEnums.FieldType.Decimal),
                        new CLS_FieldValues("CFDI_Moneda", p_Info.CfdiMoneda, ModEnums.FieldType.String),
                        new CLS_FieldValues("CFDI_Tipo_de_Cambio", p_Info.CfdiTipodeCambio.ToString(), ModEnums.FieldType.Decimal),
                        new CLS_FieldValues("CFDI_Tax_Code", p_Info.CfdiTaxCode.ToString(), ModEnums.FieldType.Decimal),
                        new CLS_FieldValues("CFDI_Payment_Terms", p_Info.CfdiPaymentTerms, ModEnums.FieldType.String),
                        new CLS_FieldValues("CFDI_NumRegistroSAP", p_Info.CfdiNumRegistroSAP, ModEnums.FieldType.String),
                        new CLS_FieldValues("CFDI_FechaRegistroSAP", p_Info.CfdiFechaRegistroSAP.ToString(), ModEnums.FieldType.Fecha),
                        new CLS_FieldValues("PaymentBanckName", p_Info.PaymentBanckName, ModEnums.FieldType.String),
                        new CLS_FieldValues("PaymentUUID", p_Info.PaymentUUID, ModEnums.FieldType.String),
                        new CLS_FieldValues("PaymentMontoTotal", p_Info.PaymentMontoTotal.ToString(), ModEnums.FieldType.Decimal),
                        new CLS_FieldValues("PaymentMoneda", p_Info.PaymentMoneda, ModEnums.FieldType.String),
                        new CLS_FieldValues("PaymentTipoDeCambio", p_Info.PaymentTipodeCambio.ToString(), ModEnums.FieldType.Decimal),
                        new CLS_FieldValues("Payment_NumRegistroSAP", p_Info.PaymentNumRegistroSAP, ModEnums.FieldType.String),
                        new CLS_FieldValues("Payment_FechaRegistroSAP", p_Info.PaymentFechaRegistroSAP.ToString(), ModEnums.FieldType.Fecha),
                        new CLS_FieldValues("Factura", p_Info.Factura.ToString(), ModEnums.FieldType.String)
                    };

                // The looked-up table name only gates the call. InsertinBook itself receives the
                // book code "B2B", not the table name.
                CLS_MAESTRA _MAESTRA = new CLS_MAESTRA { ConnectionString = this.ConnectionString() };
                this.tableName = _MAESTRA.GetHeaderTableName("B2B");
                if (!string.IsNullOrEmpty(this.tableName)) {
                    return Functions.InsertinBook("B2B", _FieldValuesList, null, this.ConnectionString());
                }
            }
        }
        catch (Exception _e) {
            throw new Exception(_e.Message);
        }
        // Reached only when p_Info is null or the header table name is empty.
        return 0;
    }
    /// <summary>
    /// Performs the same insert as Insert, but takes the values straight from a DataRow's columns
    /// by name. Each value is the column's ToString(), so DBNull becomes an empty string, and dates
    /// and decimals take the text the row's own values produce in the current culture. A row
    /// lacking any listed column throws before anything is written. Returns 0 for a null row or an
    /// empty table name.
    /// </summary>
    public int InsertFromRow(DataRow p_Info) {
        try {
            if (p_Info != null) {

                List<CLS_FieldValues> _FieldValuesList = new List<CLS_FieldValues> {
                        new CLS_FieldValues("DocumentCode", p_Info["DocumentCode"].ToString(), ModEnums.FieldType.String),
                        new CLS_FieldValues("ReceptionDate", p_Info["ReceptionDate"].ToString(), ModEnums.FieldType.Fecha),
                        new CLS_FieldValues("BatchNumber", p_Info["BatchNumber"].ToString(), ModEnums.FieldType.Decimal),
                        new CLS_FieldValues("Company_Code", p_Info["Company_Code"].ToString(), ModEnums.FieldType.String),
                        new CLS_FieldValues("Company_Name", p_Info["Company_Name"].ToString(), ModEnums.FieldType.String),
                        new CLS_FieldValues("Company_RFC", p_Info["Company_RFC"].ToString(), ModEnums.FieldType.String),
                        new CLS_FieldValues("Customer_Number", p_Info["Customer_Number"].ToString(), ModEnums.FieldType.String),
                        new CLS_FieldValues("Customer_Name", p_Info["Customer_Name"].ToString(), ModEnums.FieldType.String),
                        new CLS_FieldValues("Customer_RFC", p_Info["Customer_RFC"].ToString(), ModEnums.FieldType.String),
                        new CLS_FieldValues("Vendor_Number", p_Info["Vendor_Number"].ToString(), ModEnums.FieldType.String),
                        new CLS_FieldValues("Vendor_Name", p_Info["Vendor_Name"].ToString(), ModEnums.FieldType.String),
                        new CLS_FieldValues("Vendor_RFC", p_Info["Vendor_RFC"].ToString(), ModEnums.FieldType.String),
                        new CLS_FieldValues("CFDI_Document_Type", p_Info["CFDI_Document_Type"].ToString(), ModEnums.FieldType.String),
                        new CLS_FieldValues("CFDI_UUID", p_Info["CFDI_UUID"].ToString(), ModEnums.FieldType.String),
                        new CLS_FieldValues("CFDI_Monto_Total", p_Info["CFDI_Monto_Total"].ToString().ToString(), ModEnums.FieldType.Decimal),
                        new CLS_FieldValues("CFDI_Moneda", p_Info["CFDI_Moneda"].ToString(), ModEnums.FieldType.String),
                        new CLS_FieldValues("CFDI_Tipo_de_Cambio", p_Info["CFDI_Tipo_de_Cambio"].ToString().ToString(), ModEnums.FieldType.Decimal),
                        new CLS_FieldValues("CFDI_Tax_Code", p_Info["CFDI_Tax_Code"].ToString(), ModEnums.FieldType.Decimal),
                        new CLS_FieldValues("CFDI_Payment_Terms", p_Info["CFDI_Payment_Terms"].ToString(), ModEnums.FieldType.String),
                        new CLS_FieldValues("CFDI_NumRegistroSAP", p_Info["CFDI_NumRegistroSAP"].ToString(), ModEnums.FieldType.String),
                        new CLS_FieldValues("CFDI_FechaRegistroSAP", p_Info["CFDI_FechaRegistroSAP"].ToString(), ModEnums.FieldType.Fecha),
                        new CLS_FieldValues("PaymentBanckName", p_Info["PaymentBanckName"].ToString(), ModEnums.FieldType.String),
                        new CLS_FieldValues("PaymentUUID", p_Info["PaymentUUID"].ToString(), ModEnums.FieldType.String),
                        new CLS_FieldValues("PaymentMontoTotal", p_Info["PaymentMontoTotal"].ToString(), ModEnums.FieldType.Decimal),
                        new CLS_FieldValues("PaymentMoneda", p_Info["PaymentMoneda"].ToString(), ModEnums.FieldType.String),
                        new CLS_FieldValues("PaymentTipoDeCambio", p_Info["PaymentTipoDeCambio"].ToString(), ModEnums.FieldType.Decimal),
                        new CLS_FieldValues("Payment_NumRegistroSAP", p_Info["Payment_NumRegistroSAP"].ToString(), ModEnums.FieldType.String),
                        new CLS_FieldValues("Payment_FechaRegistroSAP", p_Info["Payment_FechaRegistroSAP"].ToString(), ModEnums.FieldType.Fecha),
                        new CLS_FieldValues("Factura", p_Info["Factura"].ToString(), ModEnums.FieldType.String)
                    };

                CLS_MAESTRA _MAESTRA = new CLS_MAESTRA { ConnectionString = this.ConnectionString() };
                this.tableName = _MAESTRA.GetHeaderTableName("B2B");
                if (!string.IsNullOrEmpty(this.tableName)) {
                    return Functions.InsertinBook("B2B", _FieldValuesList, null, this.ConnectionString());
                }
            }
        }
        catch (Exception _e) {
            throw new Exception(_e.Message);
        }
        return 0;
    }

    /// <summary>
    /// Sends the same column list as Insert, plus p_Info.Id as the row to change, to
    /// Functions.UpdateinBook with book code "B2B", and returns its result. When p_Info is null or
    /// no header table name is found it returns int.MinValue rather than 0. Callers must therefore
    /// test for this sentinel separately from Insert's.
    /// </summary>
    [SuppressMessage("Security", "CA2100:Revisar las consultas de SQL en busca de vulnerabilidades de seguridad", Justification = "<pendiente>")]
    public int Update(CLS_PaperB2B_Info p_Info) {
        try {
            if (p_Info != null) {

                List<CLS_FieldValues> _FieldValuesList = new List<CLS_FieldValues> {
                        new CLS_FieldValues("DocumentCode", p_Info.DocumentCode, ModEnums.FieldType.String),
                        new CLS_FieldValues("ReceptionDate", p_Info.ReceptionDate.ToString(), ModEnums.FieldType.Fecha),
                        new CLS_FieldValues("BatchNumber", p_Info.BatchNumber.ToString(), ModEnums.FieldType.Decimal),
                        new CLS_FieldValues("Company_Code", p_Info.CompanyCode, ModEnums.FieldType.String),
                        new CLS_FieldValues("Company_Name", p_Info.CompanyName, ModEnums.FieldType.String),
                        new CLS_FieldValues("Company_RFC", p_Info.CompanyRFC, ModEnums.FieldType.String),
                        new CLS_FieldValues("Customer_Number", p_Info.CustomerNumber, ModEnums.FieldType.String),
                        new CLS_FieldValues("Customer_Name", p_Info.CustomerName, ModEnums.FieldType.String),
                        new CLS_FieldValues("Customer_RFC", p_Info.CustomerRFC, ModEnums.FieldType.String),
                        new CLS_FieldValues("Vendor_Number", p_Info.VendorNumber, ModEnums.FieldType.String),
                        new CLS_FieldValues("Vendor_Name", p_Info.VendorName, ModEnums.FieldType.String),
                        new CLS_FieldValues("Vendor_RFC", p_Info.VendorRFC, ModEnums.FieldType.String),
                        new CLS_FieldValues("CFDI_Document_Type", p_Info.CfdiDocumentType, ModEnums.FieldType.String),
                        new CLS_FieldValues("CFDI_UUID", p_Info.CfdiUUID, ModEnums.FieldType.String),
                        new CLS_FieldValues("CFDI_Monto_Total", p_Info.CfdiMontoTotal.ToString(), ModEnums.FieldType.Decimal),
                        new CLS_FieldValues("CFDI_Moneda", p_Info.CfdiMoneda, ModEnums.FieldType.String),
                        new CLS_FieldValues("CFDI_Tipo_de_Cambio", p_Info.CfdiTipodeCambio.ToString(), ModEnums.FieldType.Decimal),
                        new CLS_FieldValues("CFDI_Tax_Code", p_Info.CfdiTaxCode.ToString(), ModEnums.FieldType.Decimal),
                        new CLS_FieldValues("CFDI_Payment_Terms", p_Info.CfdiPaymentTerms, ModEnums.FieldType.String),
                        new CLS_FieldValues("CFDI_NumRegistroSAP", p_Info.CfdiNumRegistroSAP, ModEnums.FieldType.String),
                        new CLS_FieldValues("CFDI_FechaRegistroSAP", p_Info.CfdiFechaRegistroSAP.ToString(), ModEnums.FieldType.Fecha),
                        new CLS_FieldValues("PaymentBanckName", p_Info.PaymentBanckName, ModEnums.FieldType.String),
                        new CLS_FieldValues("PaymentUUID", p_Info.PaymentUUID, ModEnums.FieldType.String),
                        new CLS_FieldValues("PaymentMontoTotal", p_Info.PaymentMontoTotal.ToString(), ModEnums.FieldType.Decimal),
                        new CLS_FieldValues("PaymentMoneda", p_Info.PaymentMoneda, ModEnums.FieldType.String),
                        new CLS_FieldValues("PaymentTipoDeCambio", p_Info.PaymentTipodeCambio.ToString(), ModEnums.FieldType.Decimal),
                        new CLS_FieldValues("Payment_NumRegistroSAP", p_Info.PaymentNumRegistroSAP, ModEnums.FieldType.String),
                        new CLS_FieldValues("Payment_FechaRegistroSAP", p_Info.PaymentFechaRegistroSAP.ToString(), ModEnums.FieldType.Fecha),
                        new CLS_FieldValues("Factura", p_Info.Factura.ToString(), ModEnums.FieldType.String)
                    };

                CLS_MAESTRA _MAESTRA = new CLS_MAESTRA { ConnectionString = this.ConnectionString() };
                this.tableName = _MAESTRA.GetHeaderTableName("B2B");
                if (!string.IsNullOrEmpty(this.tableName)) {
                    // The record's Id is passed as its own argument, apart from the column list,
                    // which does not contain the key.
                    return Functions.UpdateinBook("B2B", _FieldValuesList, null, p_Info.Id, this.ConnectionString());
                }
            }
        }
        catch (Exception _e) {
            throw new Exception(_e.Message);
        }
        return int.MinValue;
    }

    /// <summary>
    /// Returns how many rows carry an AEBT_PK equal to p_RowId, or int.MinValue when the header
    /// table name is empty. The COUNT(1) scalar is converted with Convert.ToInt32.
    /// </summary>
    public int CountById(int p_RowId) {
        try {
            CLS_MAESTRA _MAESTRA = new CLS_MAESTRA { ConnectionString = this.ConnectionString() };
            this.tableName = _MAESTRA.GetHeaderTableName("B2B");
            if (!string.IsNullOrEmpty(this.tableName)) {
                string cmdText = string.Format("SELECT COUNT(1) AS Total FROM {0} WHERE AEBT_PK = {1}", this.tableName, p_RowId);
                return Convert.ToInt32(SqlHelper.ExecuteScalar(cmdText, this.ConnectionString()));
            }
            else {
                return int.MinValue;
            }
        }
        catch (Exception _e) {
            throw new Exception(_e.Message);
        }
    }

    /// <summary>
    /// Counts every row in the header table. Because int.MinValue marks a missing table name, a
    /// result of 0 means an empty table rather than a failed lookup.
    /// </summary>
    public int CountAll() {
        try {
            CLS_MAESTRA _MAESTRA = new CLS_MAESTRA { ConnectionString = this.ConnectionString() };
            this.tableName = _MAESTRA.GetHeaderTableName("B2B");
            if (!string.IsNullOrEmpty(this.tableName)) {
                return Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format("SELECT COUNT(1) AS Total FROM {0}", this.tableName),
                                            this.ConnectionString()));
            }
            else {
                return int.MinValue;
            }
        }
        catch (Exception _e) {
            throw new Exception(_e.Message);
        }
    }

    /// <summary>
    /// Counts the rows where the column named by pFieldFilter equals the text pRFC. The column name
    /// goes through QuoteIdentifier, and the value sits in a quoted literal with each single quote
    /// doubled and null treated as empty. For example, pFieldFilter "Vendor_RFC" and pRFC "AB'C"
    /// give WHERE [Vendor_RFC] = 'AB''C'.
    /// </summary>
    public int CountWhere(string pFieldFilter, string pRFC) {
        try {
            CLS_MAESTRA _MAESTRA = new CLS_MAESTRA { ConnectionString = this.ConnectionString() };
            this.tableName = _MAESTRA.GetHeaderTableName("B2B");
            if (!string.IsNullOrEmpty(this.tableName)) {
                return Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format("SELECT COUNT(1) AS Total FROM {0} WHERE {1} = '{2}'", this.tableName, QuoteIdentifier(pFieldFilter), (pRFC ?? string.Empty).Replace("'", "''")),
                                            this.ConnectionString()));
            }
            else {
                return int.MinValue;
            }
        }
        catch (Exception _e) {
            throw new Exception(_e.Message);
        }
    }

    /// <summary>
    /// Wraps a name in square brackets and doubles each closing bracket inside it. For example,
    /// "a]b" becomes "[a]]b]" and null becomes "[]".
    /// </summary>
    private static string QuoteIdentifier(string p_name) {
        return "[" + (p_name ?? string.Empty).Replace("]", "]]") + "]";
    }

    /// <summary>
    /// Runs two UPDATE statements in one command on the header table. Rows with DownloadNumber 1 go
    /// to 0 with DownloadDate cleared, and rows above 1 drop by one. Returns whatever
    /// SqlHelper.ExecuteNonQuery reports. Unlike the other methods, it throws when no header table
    /// name is found and has no catch block, so errors reach the caller with their original type.
    /// </summary>
    public int ResetReceptionDates() {
        CLS_MAESTRA _MAESTRA = new CLS_MAESTRA { ConnectionString = this.ConnectionString() };
        this.tableName = _MAESTRA.GetHeaderTableName("B2B");
        if (!string.IsNullOrEmpty(this.tableName)) {
            StringBuilder _SB = new StringBuilder();
            // The reset to 0 must run before the decrement. In the reverse order, a row at 2 would
            // first fall to 1 and then be reset to 0, losing two steps along with its
            // DownloadDate. In this order, values 1, 2 and 5 become 0, 1 and 4.
            _SB.AppendLine(string.Format("UPDATE {0} SET DownloadNumber = 0, DownloadDate = NULL WHERE DownloadNumber= 1", this.tableName, "ReceptionDate"));
            _SB.AppendLine(string.Format("UPDATE {0} SET DownloadNumber = DownloadNumber - 1 WHERE DownloadNumber > 1", this.tableName, "ReceptionDate"));
            return SqlHelper.ExecuteNonQuery(_SB.ToString(), this.ConnectionString());
        }
        // The message names the book code, not a table, because the lookup returned no table name
        // to report.
        throw new Exception(string.Format("No existe la tabla de encabezados para el libro {0}", "B2B"));
    }

    #endregion
}
