/*
 * Reads, writes, soft-deletes and clears rows of the header table for the book named by BookName,
 * mapping them to and from CLS_PaperB2B_Info. Every method except GetEntityObject(DataRow) first
 * asks CLS_MAESTRA for the header table name, using this instance's ConnectionString. When that
 * name comes back empty, the method returns a sentinel (null, 0 or int.MinValue) or, in
 * CreateMaestraB2BIndex, throws. The same column keys, including fdiTaxCode and PaymentBanckName,
 * are read in GetEntityObject(DataRow) and written in Insert and Update, so renaming a column
 * means changing all of them together. Delete marks a row by negating NUM_DOC, and
 * GetEntityObject(int) only matches positive NUM_DOC values.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using static LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums;
using LORVAVEX.PROCNASA.DataAccess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Paper
{
    /// <summary>
    /// Implementación de Logica de Datos para el Papel de Trabajo B2B.
    /// </summary>
    class CLS_PaperB2B_DAL
    {
        #region PROPIEDADES 

        /// <summary>
        /// Nombre del Book en el sistema.
        /// </summary>
        public const string BookName = "MaestraB2B";
        /// <summary>
        /// Cadena de conexión para la base de datos.
        /// </summary>
        public string ConnectionString { get; set; }

        #endregion

        #region MIEMBROS

        /// <summary>
        /// Nombre de la tabla de Maetra.
        /// </summary>
        string HeaderTableName = string.Empty;
        #endregion

        #region CONSTRUCTORES
        /// <summary>
        /// Constructor por default.
        /// </summary>
        public CLS_PaperB2B_DAL()
        {
            // ConnectionString is copied from the global config only when that setting is
            // non-empty; otherwise it stays null until a caller assigns it. Every method hands
            // this value to CLS_MAESTRA and SqlHelper, so it must be set before any call.
            if (!string.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
            {
                this.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;
            }

        }
        #endregion

        #region METODOS

        /// <summary>
        /// Prepara un objeto del tipo CLS_PaperB2B_Info cargado con la información pasada en la fila que se retorna en una 
        /// consulta del Paper B2B en la tabla de base de datos.
        /// </summary>
        /// <param name="row">Fila que contiene información de una consulta en la tabla Paper B2B</param>
        /// <returns>Objeto del tipo CLS_PaperB2B_Info con la información pasada en el row</returns>
        public CLS_PaperB2B_Info GetEntityObject(DataRow row)
        {
            // Each column is checked against DBNull before it is converted, so a NULL column
            // leaves the matching property with whatever value a new CLS_PaperB2B_Info starts
            // with. Only a column that is missing from the row, or a value that cannot be
            // converted, makes the mapping fail.
            CLS_PaperB2B_Info PaperInfo = new CLS_PaperB2B_Info();
            // If the row lacks any of the column names used below, the DataRow indexer throws. The
            // catch then rethrows it as a plain Exception.
            try
            {
                // NUM_DOC becomes Id. Update later uses this Id as the key of the row to change.
                if (row["NUM_DOC"] != DBNull.Value)
                    PaperInfo.Id = Convert.ToInt32(row["NUM_DOC"]);

                if (row["DocumentCode"] != DBNull.Value)
                    PaperInfo.DocumentCode = row["DocumentCode"].ToString();

                //Fecha de Recepcion
                if (row["ReceptionDate"] != DBNull.Value)
                    if (!string.IsNullOrEmpty(row["ReceptionDate"].ToString()))
                    {
                        // The else pairs with the inner if. A DBNull value skips both branches and
                        // leaves ReceptionDate untouched, an empty string gives DateTime.MinValue,
                        // and any other text is parsed by Convert.ToDateTime under the current
                        // culture.
                        PaperInfo.ReceptionDate = Convert.ToDateTime(row["ReceptionDate"]);
                    }
                    else
                    {
                        // DateTime.MinValue marks a date that was stored as empty text. Insert and
                        // Update write it back through ToString(), so the marker is saved as the
                        // MinValue date text rather than as NULL.
                        PaperInfo.ReceptionDate = DateTime.MinValue;
                    }

                //Número de Lote
                if (row["BatchNumber"] != DBNull.Value)
                    PaperInfo.BatchNumber = Convert.ToInt32(row["BatchNumber"]);

                // The company, customer and vendor code, name and RFC columns are copied as text
                // through ToString(), with no trimming or validation.
                if (row["CompanyCode"] != DBNull.Value)
                    PaperInfo.CompanyCode = row["CompanyCode"].ToString();

                if (row["CompanyName"] != DBNull.Value)
                    PaperInfo.CompanyName = row["CompanyName"].ToString();

                if (row["CompanyRFC"] != DBNull.Value)
                    PaperInfo.CompanyRFC = row["CompanyRFC"].ToString();

                if (row["CustomerNumber"] != DBNull.Value)
                    PaperInfo.CustomerNumber = row["CustomerNumber"].ToString();

                if (row["CustomerName"] != DBNull.Value)
                    PaperInfo.CustomerName = row["CustomerName"].ToString();

                if (row["CustomerRFC"] != DBNull.Value)
                    PaperInfo.CustomerRFC = row["CustomerRFC"].ToString();

                if (row["VendorNumber"] != DBNull.Value)
                    PaperInfo.VendorNumber = row["VendorNumber"].ToString();

                if (row["VendorName"] != DBNull.Value)
                    PaperInfo.VendorName = row["VendorName"].ToString();

                if (row["VendorRFC"] != DBNull.Value)
                    PaperInfo.VendorRFC = row["VendorRFC"].ToString();

                if (row["CfdiDocumentType"] != DBNull.Value)
                    PaperInfo.CfdiDocumentType = row["CfdiDocumentType"].ToString();

                if (row["CfdiUUID"] != DBNull.Value)
                    PaperInfo.CfdiUUID = row["CfdiUUID"].ToString();

                // The value is turned into text and then parsed with decimal.Parse, which uses the
                // current culture's separators. For example, "1234.50" becomes 1234.50m under a
                // culture that uses a period for decimals, so the culture used on read must match
                // the one used on write.
                if (row["CfdiMontoTotal"] != DBNull.Value)
                    PaperInfo.CfdiMontoTotal = decimal.Parse(row["CfdiMontoTotal"].ToString());

                if (row["CfdiMoneda"] != DBNull.Value)
                    PaperInfo.CfdiMoneda = row["CfdiMoneda"].ToString();

                // The column key is CfdiTipodecambio while the property is CfdiTipodeCambio.
                // Insert and Update use the same column key, so the three places must stay in
                // step.
                if (row["CfdiTipodecambio"] != DBNull.Value)
                    PaperInfo.CfdiTipodeCambio = decimal.Parse(row["CfdiTipodecambio"].ToString());

                // The column key fdiTaxCode is read into CfdiTaxCode as an int. Insert and Update
                // write it back under the same key as a Numeric field.
                if (row["fdiTaxCode"] != DBNull.Value)
                    PaperInfo.CfdiTaxCode = Convert.ToInt32(row["fdiTaxCode"]);

                if (row["CfdiPaymentTerms"] != DBNull.Value)
                    PaperInfo.CfdiPaymentTerms = row["CfdiPaymentTerms"].ToString();

                if (row["CfdiNumRegistroSAP"] != DBNull.Value)
                    PaperInfo.CfdiNumRegistroSAP = row["CfdiNumRegistroSAP"].ToString();

                //Fecha Registor SAP
                if (row["CfdiFechaRegistroSAP"] != DBNull.Value)
                    if (!string.IsNullOrEmpty(row["CfdiFechaRegistroSAP"].ToString()))
                    {
                        // This follows the same rule as ReceptionDate: DBNull leaves the property
                        // untouched, empty text gives DateTime.MinValue, and any other value is
                        // converted.
                        PaperInfo.CfdiFechaRegistroSAP = Convert.ToDateTime(row["CfdiFechaRegistroSAP"]);
                    }
                    else
                    {
                        PaperInfo.CfdiFechaRegistroSAP = DateTime.MinValue;
                    }

                // The column key PaymentBanckName is used as it stands, and Insert and Update
                // write the same key.
                if (row["PaymentBanckName"] != DBNull.Value)
                    PaperInfo.PaymentBanckName = row["PaymentBanckName"].ToString();

                if (row["PaymentUUID"] != DBNull.Value)
                    PaperInfo.PaymentUUID = row["PaymentUUID"].ToString();

                // PaymentMontoTotal and PaymentTipodeCambio are parsed exactly like their Cfdi
                // counterparts, through ToString() and then decimal.Parse.
                if (row["PaymentMontoTotal"] != DBNull.Value)
                    PaperInfo.PaymentMontoTotal = decimal.Parse(row["PaymentMontoTotal"].ToString());

                if (row["PaymentMoneda"] != DBNull.Value)
                    PaperInfo.PaymentMoneda = row["PaymentMoneda"].ToString();

                if (row["PaymentTipodeCambio"] != DBNull.Value)
                    PaperInfo.PaymentTipodeCambio = decimal.Parse(row["PaymentTipodeCambio"].ToString());

                if (row["PaymentNumRegistroSAP"] != DBNull.Value)
                    PaperInfo.PaymentNumRegistroSAP = row["PaymentNumRegistroSAP"].ToString();

                //Fecha Registro SAP
                if (row["PaymentFechaRegistroSAP"] != DBNull.Value)
                    if (!string.IsNullOrEmpty(row["PaymentFechaRegistroSAP"].ToString()))
                    {
                        // The payment SAP registration date uses the same DBNull, empty and parse
                        // branches as the other two dates.
                        PaperInfo.PaymentFechaRegistroSAP = Convert.ToDateTime(row["PaymentFechaRegistroSAP"]);
                    }
                    else
                    {
                        PaperInfo.PaymentFechaRegistroSAP = DateTime.MinValue;
                    }

                // Factura is the last column read, so every earlier conversion has already
                // succeeded by the time this line runs.
                if (row["Factura"] != DBNull.Value)
                    PaperInfo.Factura = row["Factura"].ToString();

                // The object is returned only after every column has been processed; a failure
                // partway through means no partial object reaches the caller.
                return PaperInfo;

            }
            catch (Exception ex)
            {
                // Only the message is carried forward, so callers receive a plain Exception. They
                // lose the original exception type, such as FormatException or
                // InvalidCastException.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Prepara un objeto del tipo CLS_PaperB2B_Info cargado con la información pasada en la consulta de la tabla.
        /// </summary>
        /// <param name="id">Número de documento.</param>
        /// <returns>Objeto de CLS_PaperB2B_Info con la información de dicha consulta.</returns>
        public CLS_PaperB2B_Info GetEntityObject(int id)
        {
            // This overload looks up a single document by its number and delegates the column
            // mapping to GetEntityObject(DataRow).
            try
            {
                // This instance is never used; the returned object comes from the row overload, or
                // the method returns null.
                CLS_PaperB2B_Info PaperInfo = new CLS_PaperB2B_Info();
                CLS_MAESTRA oMaestra = new CLS_MAESTRA();
                oMaestra.ConnectionString = ConnectionString;
                // The table name is looked up again on every call and kept in a local variable, so
                // this read does not change the HeaderTableName field.
                string tableName = oMaestra.GetHeaderTableName(BookName);

                // An unknown table and a missing document both give null, so callers cannot tell
                // the two apart.
                if (!string.IsNullOrEmpty(tableName))
                {

                    // For an id of 15 and a table named T, the query is "select * from T where
                    // (num_doc >0) and (num_doc =15)". Because of the num_doc >0 condition, an id
                    // of zero or below never matches, and rows negated by Delete are skipped.
                    string query = string.Format("select * from {0} where (num_doc >0) and (num_doc ={1})", tableName, id);
                    DataTable dt = SqlHelper.ExecuteDatatable(query, this.ConnectionString);
                    // A null DataTable and an empty result are both treated as "not found".
                    if (dt != null && dt.Rows.Count > 0)
                    {
                        // Only the first row is mapped; any further rows with the same NUM_DOC are
                        // ignored.
                        return GetEntityObject(dt.Rows[0]);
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
        /// Inserta un nuevo registro en la tabla MaestraB2B.
        /// </summary>
        /// <param name="PaperInfo">Objeto de PaperB2BInfo.</param>
        /// <returns>Resultado de la inserción del Papel de Trabajo en la base de datos.</returns>
        public int Insert(CLS_PaperB2B_Info PaperInfo)
        {
            // Insert writes one row built from the entity. It returns whatever InsertinBook
            // returns, or 0 when PaperInfo is null or the table name cannot be resolved.
            try
            {
                if (PaperInfo != null)
                {
                    // Each field is passed as a column key, a string value and a FieldType.
                    // Numbers and dates are turned into text with ToString() under the current
                    // culture. NUM_DOC is not among the fields, so Id plays no part in an insert.
                    List<CLS_FieldValues> Fields = new List<CLS_FieldValues>();
                    //Código Documento
                    Fields.Add(new CLS_FieldValues("DocumentCode", PaperInfo.DocumentCode, FieldType.Text));
                    //Fecha Recepción
                    Fields.Add(new CLS_FieldValues("ReceptionDate", PaperInfo.ReceptionDate.ToString(), FieldType.Date));
                    //Numero de Lote
                    Fields.Add(new CLS_FieldValues("BatchNumber", PaperInfo.BatchNumber.ToString(), FieldType.Numeric));
                    //Código Empresa
                    Fields.Add(new CLS_FieldValues("CompanyCode", PaperInfo.CompanyCode, FieldType.Text));
                    //Nombre Empresa
                    Fields.Add(new CLS_FieldValues("CompanyName", PaperInfo.CompanyName, FieldType.Text));
                    //RFC Empresa
                    Fields.Add(new CLS_FieldValues("CompanyRFC", PaperInfo.CompanyRFC, FieldType.Text));
                    //Número Cliente
                    Fields.Add(new CLS_FieldValues("CustomerNumber", PaperInfo.CustomerNumber, FieldType.Text));
                    //Nombre Cliente
                    Fields.Add(new CLS_FieldValues("CustomerName", PaperInfo.CustomerName, FieldType.Text));
                    //RFC Cliente
                    Fields.Add(new CLS_FieldValues("CustomerRFC", PaperInfo.CustomerRFC, FieldType.Text));
                    //Número Proveedor
                    Fields.Add(new CLS_FieldValues("VendorNumber", PaperInfo.VendorNumber, FieldType.Text));
                    //Nombre Proveedor
                    Fields.Add(new CLS_FieldValues("VendorName", PaperInfo.VendorName, FieldType.Text));
                    //RFC Proveedor
                    Fields.Add(new CLS_FieldValues("VendorRFC", PaperInfo.VendorRFC, FieldType.Text));
                    //Tipo de Documento CFDI
                    Fields.Add(new CLS_FieldValues("CfdiDocumentType", PaperInfo.CfdiDocumentType, FieldType.Text));
                    //UUID CFDI
                    Fields.Add(new CLS_FieldValues("CfdiUUID", PaperInfo.CfdiUUID, FieldType.Text));
                    //Monto Total CFDI
                    Fields.Add(new CLS_FieldValues("CfdiMontoTotal", PaperInfo.CfdiMontoTotal.ToString() , FieldType.Numeric));
                    //Moneda CFDI
                    Fields.Add(new CLS_FieldValues("CfdiMoneda", PaperInfo.CfdiMoneda, FieldType.Text));
                    //Tipo de Cambio CFDI
                    Fields.Add(new CLS_FieldValues("CfdiTipodecambio", PaperInfo.CfdiTipodeCambio.ToString() , FieldType.Numeric));
                    //Tax Code CFDI
                    Fields.Add(new CLS_FieldValues("fdiTaxCode", PaperInfo.CfdiTaxCode.ToString(), FieldType.Numeric));
                    //Payment Terms CFDI
                    Fields.Add(new CLS_FieldValues("CfdiPaymentTerms", PaperInfo.CfdiPaymentTerms, FieldType.Text));
                    //Número Registro SAP CFDI
                    Fields.Add(new CLS_FieldValues("CfdiNumRegistroSAP", PaperInfo.CfdiNumRegistroSAP, FieldType.Text));
                    //Fecha Registro SAP CFDI
                    Fields.Add(new CLS_FieldValues("CfdiFechaRegistroSAP", PaperInfo.CfdiFechaRegistroSAP.ToString(), FieldType.Date));
                    //Nombre Banco Payment
                    Fields.Add(new CLS_FieldValues("PaymentBanckName", PaperInfo.PaymentBanckName, FieldType.Text));
                    //UUID Payment
                    Fields.Add(new CLS_FieldValues("PaymentUUID", PaperInfo.PaymentUUID, FieldType.Text));
                    //Monto Total Payment
                    Fields.Add(new CLS_FieldValues("PaymentMontoTotal", PaperInfo.PaymentMontoTotal.ToString(), FieldType.Numeric));
                    //Moneda Payment
                    Fields.Add(new CLS_FieldValues("PaymentMoneda", PaperInfo.PaymentMoneda, FieldType.Text));
                    //Tipo de Cambio Payment
                    Fields.Add(new CLS_FieldValues("PaymentTipodeCambio", PaperInfo.PaymentTipodeCambio.ToString(), FieldType.Numeric));
                    //Número Registor SAP Payment
                    Fields.Add(new CLS_FieldValues("PaymentNumRegistroSAP", PaperInfo.PaymentNumRegistroSAP, FieldType.Text));
                    //Fecha de Registro SAP Payment
                    Fields.Add(new CLS_FieldValues("PaymentFechaRegistroSAP", PaperInfo.PaymentFechaRegistroSAP.ToString(), FieldType.Date));
                    //Factura
                    Fields.Add(new CLS_FieldValues("Factura", PaperInfo.Factura.ToString(), FieldType.Text));

                    CLS_MAESTRA oMaestra = new CLS_MAESTRA();
                    oMaestra.ConnectionString = ConnectionString;
                    // The table-name lookup only works as a precondition here. InsertinBook
                    // receives the book name, not the table name. The lookup also overwrites the
                    // shared HeaderTableName field with the latest result.
                    this.HeaderTableName = oMaestra.GetHeaderTableName(BookName);

                    //Inserta el Registro en la base de datos.
                    if (!string.IsNullOrEmpty(this.HeaderTableName))
                        return Functions.InsertinBook(BookName, Fields, null, this.ConnectionString);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }

            // This line is reached when PaperInfo is null or the table name is empty. Errors never
            // reach it, because the catch rethrows them.
            return 0;
        }

        /// <summary>
        /// Inserta un nuevo registro en la tabla MaestraB2B.
        /// </summary>
        /// <param name="nRow">Row de PaperB2B.</param>
        /// <returns>Inserta el Papel de Trabajo en la BD.</returns>

        public int Insert(DataRow nRow)
        {

            try
            {
                // This overload copies the columns of a DataRow without parsing them. For example,
                // a numeric column holding 12.5 is sent as the text "12.5" under the current
                // culture.
                if (nRow != null)
                {
                    // A DBNull column turns into an empty string through ToString(), so NULL
                    // values reach InsertinBook as empty text tagged with the column's FieldType.
                    // A row missing any of these column keys throws at the indexer.
                    List<CLS_FieldValues> Fields = new List<CLS_FieldValues>();
                    //Código Documento
                    Fields.Add(new CLS_FieldValues("DocumentCode", nRow["DocumentCode"].ToString(), FieldType.Text));
                    //Fecha Recepción
                    Fields.Add(new CLS_FieldValues("ReceptionDate", nRow["ReceptionDate"].ToString(), FieldType.Date));
                    //Numero de Lote
                    Fields.Add(new CLS_FieldValues("BatchNumber", nRow["BatchNumber"].ToString(), FieldType.Numeric));
                    //Código Empresa
                    Fields.Add(new CLS_FieldValues("CompanyCode", nRow["CompanyCode"].ToString(), FieldType.Text));
                    //Nombre Empresa
                    Fields.Add(new CLS_FieldValues("CompanyName", nRow["CompanyName"].ToString(), FieldType.Text));
                    //RFC Empresa
                    Fields.Add(new CLS_FieldValues("CompanyRFC", nRow["CompanyRFC"].ToString(), FieldType.Text));
                    //Número Cliente
                    Fields.Add(new CLS_FieldValues("CustomerNumber", nRow["CustomerNumber"].ToString(), FieldType.Text));
                    //Nombre Cliente
                    Fields.Add(new CLS_FieldValues("CustomerName", nRow["CustomerName"].ToString(), FieldType.Text));
                    //RFC Cliente
                    Fields.Add(new CLS_FieldValues("CustomerRFC", nRow["CustomerRFC"].ToString(), FieldType.Text));
                    //Número Proveedor
                    Fields.Add(new CLS_FieldValues("VendorNumber", nRow["VendorNumber"].ToString(), FieldType.Text));
                    //Nombre Proveedor
                    Fields.Add(new CLS_FieldValues("VendorName", nRow["VendorName"].ToString(), FieldType.Text));
                    //RFC Proveedor
                    Fields.Add(new CLS_FieldValues("VendorRFC", nRow["VendorRFC"].ToString(), FieldType.Text));
                    //Tipo de Documento CFDI
                    Fields.Add(new CLS_FieldValues("CfdiDocumentType", nRow["CfdiDocumentType"].ToString(), FieldType.Text));
                    //UUID CFDI
                    Fields.Add(new CLS_FieldValues("CfdiUUID", nRow["CfdiUUID"].ToString(), FieldType.Text));
                    //Monto Total CFDI
                    Fields.Add(new CLS_FieldValues("CfdiMontoTotal", nRow["CfdiMontoTotal"].ToString().ToString(), FieldType.Numeric));
                    //Moneda CFDI
                    Fields.Add(new CLS_FieldValues("CfdiMoneda", nRow["CfdiMoneda"].ToString(), FieldType.Text));
                    //Tipo de Cambio CFDI
                    Fields.Add(new CLS_FieldValues("CfdiTipodecambio", nRow["CfdiTipodecambio"].ToString().ToString(), FieldType.Numeric));
                    //Tax Code CFDI
                    Fields.Add(new CLS_FieldValues("fdiTaxCode", nRow["fdiTaxCode"].ToString(), FieldType.Numeric));
                    //Payment Terms CFDI
                    Fields.Add(new CLS_FieldValues("CfdiPaymentTerms", nRow["CfdiPaymentTerms"].ToString(), FieldType.Text));
                    //Número Registro SAP CFDI
                    Fields.Add(new CLS_FieldValues("CfdiNumRegistroSAP", nRow["CfdiNumRegistroSAP"].ToString(), FieldType.Text));
                    //Fecha Registro SAP CFDI
                    Fields.Add(new CLS_FieldValues("CfdiFechaRegistroSAP", nRow["CfdiFechaRegistroSAP"].ToString(), FieldType.Date));
                    //Nombre Banco Payment
                    Fields.Add(new CLS_FieldValues("PaymentBanckName", nRow["PaymentBanckName"].ToString(), FieldType.Text));
                    //UUID Payment
                    Fields.Add(new CLS_FieldValues("PaymentUUID", nRow["PaymentUUID"].ToString(), FieldType.Text));
                    //Monto Total Payment
                    Fields.Add(new CLS_FieldValues("PaymentMontoTotal", nRow["PaymentMontoTotal"].ToString(), FieldType.Numeric));
                    //Moneda Payment
                    Fields.Add(new CLS_FieldValues("PaymentMoneda", nRow["PaymentMoneda"].ToString(), FieldType.Text));
                    //Tipo de Cambio Payment
                    Fields.Add(new CLS_FieldValues("PaymentTipodeCambio", nRow["PaymentTipodeCambio"].ToString(), FieldType.Numeric));
                    //Número Registor SAP Payment
                    Fields.Add(new CLS_FieldValues("PaymentNumRegistroSAP", nRow["PaymentNumRegistroSAP"].ToString(), FieldType.Text));
                    //Fecha de Registro SAP Payment
                    Fields.Add(new CLS_FieldValues("PaymentFechaRegistroSAP", nRow["PaymentFechaRegistroSAP"].ToString(), FieldType.Date));
                    //Factura
                    Fields.Add(new CLS_FieldValues("Factura", nRow["Factura"].ToString(), FieldType.Text));

                    CLS_MAESTRA oMaestra = new CLS_MAESTRA();
                    oMaestra.ConnectionString = ConnectionString;
                    // As in the other Insert overload, this lookup only gates the call and
                    // refreshes HeaderTableName; InsertinBook still receives BookName.
                    this.HeaderTableName = oMaestra.GetHeaderTableName(BookName);

                    //Inserta el Registro en la base de datos.
                    if (!string.IsNullOrEmpty(this.HeaderTableName))
                        return Functions.InsertinBook(BookName, Fields, null, this.ConnectionString);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }

            // This returns 0 for a null row or an unresolved table, which matches the entity
            // overload of Insert.
            return 0;
        }

        /// <summary>
        /// Actualiza un registro en la tabla MaestraB2B.
        /// </summary>
        /// <param name="PaperInfo">Objeto de PaperB2BInfo.</param>
        /// <returns>Si se actualizo o no el objeto.</returns>
        public int Update(CLS_PaperB2B_Info PaperInfo)
        {
            // Update sends the same field list as Insert, plus PaperInfo.Id as the key of the row
            // to change. It returns UpdateinBook's result, or int.MinValue when PaperInfo is null
            // or the table name is empty.
            try
            {
                if (PaperInfo != null)
                {
                    // The field keys and FieldType tags must match those used in Insert and read
                    // in GetEntityObject(DataRow); a mismatch sends the value to a different
                    // column or makes the read fail.
                    List<CLS_FieldValues> Fields = new List<CLS_FieldValues>();
                    //Código Documento
                    Fields.Add(new CLS_FieldValues("DocumentCode", PaperInfo.DocumentCode, FieldType.Text));
                    //Fecha Recepción
                    Fields.Add(new CLS_FieldValues("ReceptionDate", PaperInfo.ReceptionDate.ToString(), FieldType.Date));
                    //Numero de Lote
                    Fields.Add(new CLS_FieldValues("BatchNumber", PaperInfo.BatchNumber.ToString(), FieldType.Numeric));
                    //Código Empresa
                    Fields.Add(new CLS_FieldValues("CompanyCode", PaperInfo.CompanyCode, FieldType.Text));
                    //Nombre Empresa
                    Fields.Add(new CLS_FieldValues("CompanyName", PaperInfo.CompanyName, FieldType.Text));
                    //RFC Empresa
                    Fields.Add(new CLS_FieldValues("CompanyRFC", PaperInfo.CompanyRFC, FieldType.Text));
                    //Número Cliente
                    Fields.Add(new CLS_FieldValues("CustomerNumber", PaperInfo.CustomerNumber, FieldType.Text));
                    //Nombre Cliente
                    Fields.Add(new CLS_FieldValues("CustomerName", PaperInfo.CustomerName, FieldType.Text));
                    //RFC Cliente
                    Fields.Add(new CLS_FieldValues("CustomerRFC", PaperInfo.CustomerRFC, FieldType.Text));
                    //Número Proveedor
                    Fields.Add(new CLS_FieldValues("VendorNumber", PaperInfo.VendorNumber, FieldType.Text));
                    //Nombre Proveedor
                    Fields.Add(new CLS_FieldValues("VendorName", PaperInfo.VendorName, FieldType.Text));
                    //RFC Proveedor
                    Fields.Add(new CLS_FieldValues("VendorRFC", PaperInfo.VendorRFC, FieldType.Text));
                    //Tipo de Documento CFDI
                    Fields.Add(new CLS_FieldValues("CfdiDocumentType", PaperInfo.CfdiDocumentType, FieldType.Text));
                    //UUID CFDI
                    Fields.Add(new CLS_FieldValues("CfdiUUID", PaperInfo.CfdiUUID, FieldType.Text));
                    //Monto Total CFDI
                    Fields.Add(new CLS_FieldValues("CfdiMontoTotal", PaperInfo.CfdiMontoTotal.ToString(), FieldType.Numeric));
                    //Moneda CFDI
                    Fields.Add(new CLS_FieldValues("CfdiMoneda", PaperInfo.CfdiMoneda, FieldType.Text));
                    //Tipo de Cambio CFDI
                    Fields.Add(new CLS_FieldValues("CfdiTipodecambio", PaperInfo.CfdiTipodeCambio.ToString(), FieldType.Numeric));
                    //Tax Code CFDI
                    Fields.Add(new CLS_FieldValues("fdiTaxCode", PaperInfo.CfdiTaxCode.ToString(), FieldType.Numeric));
                    //Payment Terms CFDI
                    Fields.Add(new CLS_FieldValues("CfdiPaymentTerms", PaperInfo.CfdiPaymentTerms, FieldType.Text));
                    //Número Registro SAP CFDI
                    Fields.Add(new CLS_FieldValues("CfdiNumRegistroSAP", PaperInfo.CfdiNumRegistroSAP, FieldType.Text));
                    //Fecha Registro SAP CFDI
                    Fields.Add(new CLS_FieldValues("CfdiFechaRegistroSAP", PaperInfo.CfdiFechaRegistroSAP.ToString(), FieldType.Date));
                    //Nombre Banco Payment
                    Fields.Add(new CLS_FieldValues("PaymentBanckName", PaperInfo.PaymentBanckName, FieldType.Text));
                    //UUID Payment
                    Fields.Add(new CLS_FieldValues("PaymentUUID", PaperInfo.PaymentUUID, FieldType.Text));
                    //Monto Total Payment
                    Fields.Add(new CLS_FieldValues("PaymentMontoTotal", PaperInfo.PaymentMontoTotal.ToString(), FieldType.Numeric));
                    //Moneda Payment
                    Fields.Add(new CLS_FieldValues("PaymentMoneda", PaperInfo.PaymentMoneda, FieldType.Text));
                    //Tipo de Cambio Payment
                    Fields.Add(new CLS_FieldValues("PaymentTipodeCambio", PaperInfo.PaymentTipodeCambio.ToString(), FieldType.Numeric));
                    //Número Registor SAP Payment
                    Fields.Add(new CLS_FieldValues("PaymentNumRegistroSAP", PaperInfo.PaymentNumRegistroSAP, FieldType.Text));
                    //Fecha de registro SAP Payment
                    Fields.Add(new CLS_FieldValues("PaymentFechaRegistroSAP", PaperInfo.PaymentFechaRegistroSAP.ToString(), FieldType.Date));
                    //Factura
                    Fields.Add(new CLS_FieldValues("Factura", PaperInfo.Factura.ToString(), FieldType.Text));

                    CLS_MAESTRA oMaestra = new CLS_MAESTRA();
                    oMaestra.ConnectionString = ConnectionString;
                    this.HeaderTableName = oMaestra.GetHeaderTableName(BookName);
                    if (!string.IsNullOrEmpty(this.HeaderTableName))
                    {
                        // PaperInfo.Id must hold the NUM_DOC of an existing row, normally taken
                        // from GetEntityObject. The fields do not carry NUM_DOC themselves.
                        return Functions.UpdateinBook(BookName, Fields, null, PaperInfo.Id, this.ConnectionString);
                    }
                }
                // int.MinValue is the sentinel here, unlike Insert, which returns 0 in the same
                // situations.
                return int.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Borra o puede borrar un registro en base de datos
        /// </summary>
        /// <param name="id">Número de documento.</param>
        /// <returns>Si borro o no en la base de datos el Papel de Trabajo.</returns>
        public int Delete(int id)
        {
            try
            {

                // Delete keeps the row and flips the sign of its NUM_DOC, which hides it from
                // GetEntityObject(int) because that query requires num_doc >0.
                CLS_MAESTRA oMaestra = new CLS_MAESTRA();
                oMaestra.ConnectionString = ConnectionString;
                this.HeaderTableName = oMaestra.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(this.HeaderTableName))
                {
                    // For an id of 42 the statement sets NUM_DOC to -42 where NUM_DOC = 42. A
                    // second call with 42 then matches nothing. A call with -42 matches the
                    // negated row and turns its NUM_DOC back to 42.
                    string qry = string.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC = {1};", this.HeaderTableName,
                         id);
                    // The value returned by SqlHelper.ExecuteScalar is passed through
                    // Convert.ToInt32, and that integer is what the caller receives.
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(qry, this.ConnectionString));
                }
                // int.MinValue means the book's table name could not be resolved, so no statement
                // was run.
                return int.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Vacia la tabla Temporal 
        /// </summary>
        /// <returns>Si se elimino los elementos de la tabla.</returns>
        public int VaciarTemp()
        {
            try
            {

                CLS_MAESTRA oMaestra = new CLS_MAESTRA();
                oMaestra.ConnectionString = ConnectionString;
                // The table cleared here is the same header table that every other method in the
                // class reads and writes.
                this.HeaderTableName = oMaestra.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(this.HeaderTableName))
                {
                    // The DELETE has no WHERE clause, so it removes every row, including rows
                    // already negated by Delete.
                    string qry = string.Format("DELETE FROM {0};", this.HeaderTableName);
                    // The scalar result is converted with Convert.ToInt32, and a null result
                    // converts to 0.
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(qry, this.ConnectionString));
                }
                return int.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// This looks for rows whose CFDIUUID and PAYMENTUUID both equal the given values, and
        /// returns the Int32 conversion of the scalar that SqlHelper.ExecuteScalar yields for that
        /// SELECT. It returns int.MinValue when the table name cannot be resolved.
        /// </summary>
        public int VerificarUUID(string CFDIUUID, string PAYMENTUUID)
        {
            try
            {
                CLS_MAESTRA oMaestra = new CLS_MAESTRA();
                oMaestra.ConnectionString = ConnectionString;
                this.HeaderTableName = oMaestra.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(this.HeaderTableName))
                {
                    // A null argument is treated as an empty string. Each single quote is doubled
                    // so the value stays inside its SQL string literal; for example, a'b is sent
                    // as a''b.
                    string cfdiUuid = (CFDIUUID ?? string.Empty).Replace("'", "''");
                    string paymentUuid = (PAYMENTUUID ?? string.Empty).Replace("'", "''");
                    // isnull(...,'') makes a NULL column equal to an empty argument. So passing
                    // null or "" for PAYMENTUUID matches rows where PAYMENTUUID is NULL or empty.
                    string qry = string.Format("SELECT * FROM {0} WHERE isnull(CFDIUUID,'')='{1}' AND isnull(PAYMENTUUID,'')='{2}';", this.HeaderTableName, cfdiUuid, paymentUuid);
                    // Convert.ToInt32 turns a null scalar into 0, and any other scalar is
                    // converted as it is.
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(qry, this.ConnectionString));
                }
                return int.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Crea un Indice en la Tabla Maestra B2B
        /// </summary>
        /// <returns>El indice en la Maestra B2B</returns>
        public int CreateMaestraB2BIndex()
        {
            // Unlike the other methods, this one has no try/catch. Errors from the lookup or the
            // SQL reach the caller unwrapped.
            CLS_MAESTRA oMaestra = new CLS_MAESTRA();
            oMaestra.ConnectionString = ConnectionString;
            this.HeaderTableName = oMaestra.GetHeaderTableName(BookName);
            if (!string.IsNullOrEmpty(this.HeaderTableName))
            {
                StringBuilder qry = new StringBuilder();
               
                // The two appended lines form one batch in which the IF guards the CREATE. For a
                // table named T, it checks sysindexes for idx_T_ReceptionDate and, only when that
                // name is absent, creates it on [dbo].[T]([ReceptionDate]), so repeated calls do
                // not try to create the index again.
                qry.AppendLine(string.Format("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = 'idx_{0}_{1}')", this.HeaderTableName, "ReceptionDate"));
                qry.AppendLine(string.Format("create index [idx_{0}_{1}] ON [dbo].[{0}] ([{1}])", this.HeaderTableName, "ReceptionDate"));

                // The value returned by ExecuteNonQuery is passed back unchanged as the method's
                // result.
                int result = SqlHelper.ExecuteNonQuery(qry.ToString(), this.ConnectionString);
                return result;
            }
            else
            {
                // An unresolved table name raises an exception that names BookName, instead of
                // returning int.MinValue as the other methods do.
                throw new Exception(string.Format("No fue posible encontrar la tabla del book [{0}].", BookName));
            }
        }
        #endregion
    }
}
