/*
 * Loads, inserts and updates rows of one header table. The table's physical name is looked up at
 * call time from the book key "ResultSATProcessENC" through CLS_MAESTRA. The two public lookups
 * select by Num_doc or by SessionId and pass the first row to the private DataRow mapper, which
 * copies each column into a CLS_ResultSATProcess_Info; a DBNull leaves the property untouched,
 * except the four date/time fields, which get DateTime.MinValue. Insert and Update build the same
 * ordered column/value/type list from the entity and hand it to the book helpers in Functions, and
 * Update also passes the entity Id. Each instance method that queries writes the resolved name
 * into the shared _tableName field before using it. The static UpdateAmounts rewrites five counter
 * columns on every row of one session with sums taken over that session.
 */
using System;


namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess
{


    /// <summary>
    /// Holds no state besides the connection string and the table name resolved by the most recent
    /// call, so one instance can serve repeated calls in any order.
    /// </summary>
    public class CLS_ResultSATProcess_DAL
    {
        
        /// <summary>
        /// The methods below pass the literal "ResultSATProcessENC" rather than this constant, so
        /// changing BookName alone does not change which book they resolve.
        /// </summary>
        public  const string BookName = "ResultSATProcessENC";
        
        /// <summary>
        /// Used for the CLS_MAESTRA table-name lookups and for the Functions insert/update calls;
        /// the two public read queries run against CONFIG.SystemConnectionString directly instead.
        /// </summary>
        private string _connectionString;
        
        /// <summary>
        /// Empty until the first lookup, then overwritten by every instance method that resolves
        /// the table; an empty value after resolution makes the readers return null and the writers
        /// return 0.
        /// </summary>
        private string _tableName = string.Empty; //NomTable: Nombre de la tabla de la MAESTRA donde se grabará los datos
		
        #region Constructs

        
        /// <summary>
        /// Only the default constructor exists, so any other target database has to be set through
        /// ConnectionString after construction.
        /// </summary>
        public CLS_ResultSATProcess_DAL() 
        {
            // The global value is copied only when it is non-empty; otherwise ConnectionString
            // stays unassigned (null) until a caller sets it.
            if (!string.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
            {
                this.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString;
            }
        }

        #endregion

        #region Properties

        
        /// <summary>
        /// Plain wrapper over _connectionString; assigning it after construction redirects the
        /// table-name lookups and the insert/update helpers, but not the read queries.
        /// </summary>
        public string ConnectionString
        {
            get { return this._connectionString; }
            set { this._connectionString = value; }
        }

        #endregion
        #region Methods

        
        /// <summary>
        /// Regresa un Objeto de la Clase CLS_ResultSATProcess
        /// </summary>
        /// <param name="num_doc">Identificador único de la Clase</param>
        /// <returns>Objeto CLS_ResultSATProcess</returns>
        public LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess.CLS_ResultSATProcess_Info GetEntityObject(int num_doc) {
            // A new CLS_MAESTRA is created on each call with this instance's connection string, so
            // nothing about the lookup is cached between calls.
            LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA objBook = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = this.ConnectionString };
            // If the book key resolves to an empty name, the query is skipped and the method falls
            // through to return null.
            this._tableName = objBook.GetHeaderTableName("ResultSATProcessENC");
            if (!string.IsNullOrEmpty(_tableName)) {
                // The table name is bracketed and num_doc is an int formatted straight into the
                // text; for example, table T and num_doc 42 give "SELECT * FROM [T] WHERE Num_doc
                // = 42".
                System.Data.DataTable dt = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM [{0}] WHERE Num_doc = {1}", _tableName, num_doc), LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString);
                // A null table or zero rows falls through to null; when several rows match, only
                // the first in DataTable order is mapped.
                if (dt != null && dt.Rows.Count > 0) {
                    return this.GetEntityObject(dt.Rows[0]);
                }
            }
            // Null covers both an unresolved table name and a document number with no matching
            // row.
            return null;
        } //GetEntityObject

        
        /// <summary>
        /// Regresa un Objeto de la Clase CLS_ResultSATProcess
        /// </summary>
        /// <param name="SessionId">Identificador de la sesión</param>
        /// <returns>Objeto CLS_ResultSATProcess</returns>
        public LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess.CLS_ResultSATProcess_Info GetEntityObjectBySessionId(int SessionId) {
            // Same resolution step as the Num_doc lookup, repeated here because nothing is cached.
            LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA objBook = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = this.ConnectionString };
            this._tableName = objBook.GetHeaderTableName("ResultSATProcessENC");
            if (!string.IsNullOrEmpty(_tableName)) {
                // The column name is supplied as the second format argument, so the text becomes,
                // for example, "SELECT * FROM [T] WHERE [SessionId] = 7" for session 7.
                System.Data.DataTable dt = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM [{0}] WHERE [{1}] = {2}", _tableName, "SessionId", SessionId), LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString);
                if (dt != null && dt.Rows.Count > 0) {
                    // A session can have several rows, as UpdateAmounts assumes, yet only
                    // dt.Rows[0] is returned here.
                    return this.GetEntityObject(dt.Rows[0]);
                }
            }
            // Null means either that the table name did not resolve or that no row carries this
            // SessionId.
            return null;
        } //GetEntityObjectBySessionId



        /// <summary>
        /// Regresa un Objeto a partir de un objeto de tipo DataRow
        /// </summary>
        /// <param name="dr">DataRow</param>
        /// <returns>Objeto CLS_ResultSATProcess</returns>
        private LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess.CLS_ResultSATProcess_Info GetEntityObject(System.Data.DataRow dr)
        {
            // The public lookups pass only an existing first row, so the null branch is reached
            // only through a direct call with null.
            if (dr != null)
            {
                // Each column is read by name, so a row lacking any of the names below makes the
                // DataRow indexer throw ArgumentException before the entity is returned.
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess.CLS_ResultSATProcess_Info entityObject = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess.CLS_ResultSATProcess_Info();
                if (dr["Num_doc"] != DBNull.Value)
                {
                    // Num_doc becomes Id, and Update later passes Id back to UpdateinBook to pick
                    // the row to change.
                    entityObject.Id = System.Convert.ToInt32(dr["Num_doc"]);
                } //if (dr["Num_doc"] != DBNull.Value)
                // String columns are copied with ToString; on DBNull the property keeps whatever
                // default the entity class gives it.
                if (dr["Usuario"] != DBNull.Value)
                {
                    entityObject.ProcessUser = dr["Usuario"].ToString();
                } //if (dr["Usuario"] != DBNull.Value)
                // Date columns differ from the others: DBNull sets DateTime.MinValue explicitly
                // instead of leaving the property alone, so a saved null reads back as MinValue.
                if (dr["FechaInicial"] != DBNull.Value)
                {
                    entityObject.InitialDate = System.Convert.ToDateTime(dr["FechaInicial"]);
                }
                else
                {
                    entityObject.InitialDate = DateTime.MinValue;
                }
                if (dr["FechaFinal"] != DBNull.Value)
                {
                    entityObject.FinalDate = System.Convert.ToDateTime(dr["FechaFinal"]);
                }
                else
                {
                    entityObject.FinalDate = DateTime.MinValue;
                }
                if (dr["GuardarZIPFacturas"] != DBNull.Value)
                {
                    // Convert.ToBoolean accepts a stored bool, a numeric value (0 is false,
                    // anything else true) or the strings "True"/"False"; other text throws
                    // FormatException.
                    entityObject.SaveInvoice = System.Convert.ToBoolean(dr["GuardarZIPFacturas"]);
                } //if (dr["GuardarZIPFacturas"] != DBNull.Value)
                if (dr["GuardarZIPRecibos"] != DBNull.Value)
                {
                    entityObject.SaveReceived = System.Convert.ToBoolean(dr["GuardarZIPRecibos"]);
                } //if (dr["GuardarZIPRecibos"] != DBNull.Value)
                if (dr["Complemento"] != DBNull.Value)
                {
                    entityObject.Complement = dr["Complemento"].ToString();
                } //if (dr["Complemento"] != DBNull.Value)
                // HoraInicio and HoraFin are read as full DateTime values, like FechaInicial and
                // FechaFinal, with the same MinValue default for DBNull.
                if (dr["HoraInicio"] != DBNull.Value)
                {
                    entityObject.StartOn = System.Convert.ToDateTime(dr["HoraInicio"]);
                }
                else
                {
                    entityObject.StartOn = DateTime.MinValue;
                }
                if (dr["HoraFin"] != DBNull.Value)
                {
                    entityObject.EndOn = System.Convert.ToDateTime(dr["HoraFin"]);
                }
                else
                {
                    entityObject.EndOn = DateTime.MinValue;
                }
                if (dr["TerminaConsulta"] != DBNull.Value)
                {
                    entityObject.SearchFinished = System.Convert.ToBoolean(dr["TerminaConsulta"]);
                } //if (dr["TerminaConsulta"] != DBNull.Value)
                if (dr["TerminaDescarga"] != DBNull.Value)
                {
                    entityObject.DownloadFinished = System.Convert.ToBoolean(dr["TerminaDescarga"]);
                } //if (dr["TerminaDescarga"] != DBNull.Value)
                if (dr["TerminaImportacion"] != DBNull.Value)
                {
                    entityObject.ImportFinished = System.Convert.ToBoolean(dr["TerminaImportacion"]);
                } //if (dr["TerminaImportacion"] != DBNull.Value)
                // Convert.ToInt32 throws OverflowException if the stored number is outside the
                // Int32 range, and it rounds a fractional value to the nearest integer, with
                // halves going to even.
                if (dr["NumConsultas"] != DBNull.Value)
                {
                    entityObject.AmountFind = System.Convert.ToInt32(dr["NumConsultas"]);
                } //if (dr["NumConsultas"] != DBNull.Value)
                if (dr["NumDescargas"] != DBNull.Value)
                {
                    entityObject.AmountDownload = System.Convert.ToInt32(dr["NumDescargas"]);
                } //if (dr["NumDescargas"] != DBNull.Value)
                if (dr["NumImportados"] != DBNull.Value)
                {
                    entityObject.AmountImport = System.Convert.ToInt32(dr["NumImportados"]);
                } //if (dr["NumImportados"] != DBNull.Value)
                if (dr["SobreEscribir"] != DBNull.Value)
                {
                    entityObject.Overwrite = System.Convert.ToBoolean(dr["SobreEscribir"]);
                } //if (dr["SobreEscribir"] != DBNull.Value)
                if (dr["ImportClients"] != DBNull.Value)
                {
                    entityObject.ImportClients = System.Convert.ToBoolean(dr["ImportClients"]);
                } //if (dr["ImportClients"] != DBNull.Value)
                if (dr["ImportSuppliers"] != DBNull.Value)
                {
                    entityObject.ImportSuppliers = System.Convert.ToBoolean(dr["ImportSuppliers"]);
                } //if (dr["ImportSuppliers"] != DBNull.Value)
                if (dr["ImportProducts"] != DBNull.Value)
                {
                    entityObject.ImportProducts = System.Convert.ToBoolean(dr["ImportProducts"]);
                } //if (dr["ImportProducts"] != DBNull.Value)
                if (dr["ImportEmployes"] != DBNull.Value)
                {
                    entityObject.ImportEmployes = System.Convert.ToBoolean(dr["ImportEmployes"]);
                } //if (dr["ImportEmployes"] != DBNull.Value)
                if (dr["ImportSuplierProduct"] != DBNull.Value)
                {
                    entityObject.ImportSuplierProduct = System.Convert.ToBoolean(dr["ImportSuplierProduct"]);
                } //if (dr["ImportSuplierProduct"] != DBNull.Value)
                if (dr["ImportEmployesProduct"] != DBNull.Value)
                {
                    entityObject.ImportEmployesProduct = System.Convert.ToBoolean(dr["ImportEmployesProduct"]);
                } //if (dr["ImportEmployesProduct"] != DBNull.Value)
                // The remaining string columns follow the same pattern, stored and returned as
                // text without any parsing.
                if (dr["Cookie"] != DBNull.Value)
                {
                    entityObject.Cookie = dr["Cookie"].ToString();
                } //if (dr["Cookie"] != DBNull.Value)
                if (dr["Comments"] != DBNull.Value)
                {
                    entityObject.Comments = dr["Comments"].ToString();
                } //if (dr["Comments"] != DBNull.Value)
                if (dr["ImportFinished2"] != DBNull.Value)
                {
                    entityObject.ImportFinished2 = System.Convert.ToBoolean(dr["ImportFinished2"]);
                } //if (dr["ImportFinished2"] != DBNull.Value)
                // CancIssued and CancReceived are two of the five counters that UpdateAmounts
                // recomputes from per-session sums.
                if (dr["CancIssued"] != DBNull.Value)
                {
                    entityObject.CancIssued = System.Convert.ToInt32(dr["CancIssued"]);
                } //if (dr["CancIssued"] != DBNull.Value)
                if (dr["CancReceived"] != DBNull.Value)
                {
                    entityObject.CancReceived = System.Convert.ToInt32(dr["CancReceived"]);
                } //if (dr["CancReceived"] != DBNull.Value)
                // Duracion and the three Aprox columns are kept as strings, exactly as ToString
                // renders the stored value.
                if (dr["Duracion"] != DBNull.Value)
                {
                    entityObject.Duracion = dr["Duracion"].ToString();
                } //if (dr["Duracion"] != DBNull.Value)
                if (dr["AproxD"] != DBNull.Value)
                {
                    entityObject.AproxD = dr["AproxD"].ToString();
                } //if (dr["AproxD"] != DBNull.Value)
                if (dr["AproxH"] != DBNull.Value)
                {
                    entityObject.AproxH = dr["AproxH"].ToString();
                } //if (dr["AproxH"] != DBNull.Value)
                if (dr["AproxM"] != DBNull.Value)
                {
                    entityObject.AproxM = dr["AproxM"].ToString();
                } //if (dr["AproxM"] != DBNull.Value)
                if (dr["KeepFiles"] != DBNull.Value)
                {
                    entityObject.KeepFiles = System.Convert.ToBoolean(dr["KeepFiles"]);
                } //if (dr["KeepFiles"] != DBNull.Value)
                if (dr["RetryImport"] != DBNull.Value)
                {
                    entityObject.RetryImport = System.Convert.ToInt32(dr["RetryImport"]);
                } //if (dr["RetryImport"] != DBNull.Value)
                if (dr["RetryImportReceived"] != DBNull.Value)
                {
                    entityObject.RetryImportReceived = System.Convert.ToInt32(dr["RetryImportReceived"]);
                } //if (dr["RetryImportReceived"] != DBNull.Value)
                // SessionId is the key that GetEntityObjectBySessionId and UpdateAmounts match on.
                if (dr["SessionId"] != DBNull.Value)
                {
                    entityObject.SessionId = System.Convert.ToInt32(dr["SessionId"]);
                } //if (dr["SessionId"] != DBNull.Value)
                return entityObject;
            }
            else
            {
                // The literal text is passed as the parameter name of ArgumentNullException, so it
                // appears in the exception as the argument name.
                throw new ArgumentNullException("DataRow_does_not_have_data");
            }
        } //GetEntityObject

        /// <summary>
        /// Inserta el Objeto en la Base de Datos
        /// </summary>
        /// <param name="EntityObject">Objeto CLS_ResultSATProcess</param>
        /// <returns>Identificador de la tabla</returns>
        public int Insert(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess.CLS_ResultSATProcess_Info EntityObject)
        {
            // Every exception inside the block, including one from the table lookup or the insert
            // helper, is rewrapped in the catch below.
            try
            {
                // A null entity skips all work and the method returns 0.
                if (EntityObject != null)
                {
                    // The list covers every mapped column except Num_doc, and each entry pairs a
                    // column with a string value and a FieldType tag (Cadena, Fecha, Lógico,
                    // Entero) telling the book helper how to treat that text. Non-string values go
                    // through ToString, which uses the current culture for DateTime. When adding a
                    // column, keep this list, the one in Update and the DataRow mapper in step.
                    System.Collections.Generic.List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues> fields = new System.Collections.Generic.List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues>
{
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Usuario", EntityObject.ProcessUser, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Cadena),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaInicial", EntityObject.InitialDate.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaFinal", EntityObject.FinalDate.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("GuardarZIPFacturas", EntityObject.SaveInvoice.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Lógico),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("GuardarZIPRecibos", EntityObject.SaveReceived.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Lógico),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Complemento", EntityObject.Complement, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Cadena),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("HoraInicio", EntityObject.StartOn.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("HoraFin", EntityObject.EndOn.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TerminaConsulta", EntityObject.SearchFinished.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Lógico),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TerminaDescarga", EntityObject.DownloadFinished.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Lógico),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TerminaImportacion", EntityObject.ImportFinished.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Lógico),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NumConsultas", EntityObject.AmountFind.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NumDescargas", EntityObject.AmountDownload.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NumImportados", EntityObject.AmountImport.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("SobreEscribir", EntityObject.Overwrite.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Lógico),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ImportClients", EntityObject.ImportClients.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Lógico),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ImportSuppliers", EntityObject.ImportSuppliers.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Lógico),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ImportProducts", EntityObject.ImportProducts.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Lógico),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ImportEmployes", EntityObject.ImportEmployes.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Lógico),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ImportSuplierProduct", EntityObject.ImportSuplierProduct.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Lógico),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ImportEmployesProduct", EntityObject.ImportEmployesProduct.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Lógico),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Cookie", EntityObject.Cookie, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Cadena),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Comments", EntityObject.Comments, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Cadena),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ImportFinished2", EntityObject.ImportFinished2.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Lógico),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CancIssued", EntityObject.CancIssued.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CancReceived", EntityObject.CancReceived.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Duracion", EntityObject.Duracion, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Cadena),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("AproxD", EntityObject.AproxD, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Cadena),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("AproxH", EntityObject.AproxH, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Cadena),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("AproxM", EntityObject.AproxM, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Cadena),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("KeepFiles", EntityObject.KeepFiles.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Lógico),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("RetryImport", EntityObject.RetryImport.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("RetryImportReceived", EntityObject.RetryImportReceived.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("SessionId", EntityObject.SessionId.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero)
    };
                     
                    // The table name is resolved here only as a gate: InsertinBook receives the
                    // book key, not the resolved name.
                    LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA objBook = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = this.ConnectionString };
                    this._tableName = objBook.GetHeaderTableName("ResultSATProcessENC");
                    // An unresolved table name skips the insert, and the method returns 0.
                    if (!string.IsNullOrEmpty(_tableName))
                    {
                        // Whatever InsertinBook returns is passed straight back as the method's
                        // result.
                        return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook("ResultSATProcessENC", fields, null, this.ConnectionString);
                    }
                }
            }
            catch (Exception ex)
            {
                // Callers receive a plain System.Exception carrying only the original message; the
                // original exception object is not attached.
                throw new Exception(ex.Message);
            }
            // Zero is returned for a null entity or an unresolved table name, and is also returned
            // if the helper itself yields 0.
            return 0;
        } //Insert


        /// <summary>
        /// Actualiza el Objeto en la Base de Datos
        /// </summary>
        /// <param name="EntityObject">Objeto CLS_ResultSATProcess</param>
        /// <returns>Retorna el Id de la Tabla</returns>
        public int Update(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess.CLS_ResultSATProcess_Info EntityObject)
        {
            // The structure mirrors Insert: the same null check, field list, table gate and
            // rewrapping catch.
            try
            {
                // A null entity returns 0 without touching the database.
                if (EntityObject != null)
                {
                    // The list matches Insert entry for entry, so an update rewrites every mapped
                    // column, including those left at their defaults or MinValue dates on the
                    // entity.
                    System.Collections.Generic.List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues> fields = new System.Collections.Generic.List<LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues>
{
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Usuario", EntityObject.ProcessUser, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Cadena),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaInicial", EntityObject.InitialDate.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaFinal", EntityObject.FinalDate.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("GuardarZIPFacturas", EntityObject.SaveInvoice.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Lógico),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("GuardarZIPRecibos", EntityObject.SaveReceived.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Lógico),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Complemento", EntityObject.Complement, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Cadena),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("HoraInicio", EntityObject.StartOn.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("HoraFin", EntityObject.EndOn.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TerminaConsulta", EntityObject.SearchFinished.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Lógico),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TerminaDescarga", EntityObject.DownloadFinished.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Lógico),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TerminaImportacion", EntityObject.ImportFinished.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Lógico),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NumConsultas", EntityObject.AmountFind.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NumDescargas", EntityObject.AmountDownload.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NumImportados", EntityObject.AmountImport.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("SobreEscribir", EntityObject.Overwrite.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Lógico),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ImportClients", EntityObject.ImportClients.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Lógico),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ImportSuppliers", EntityObject.ImportSuppliers.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Lógico),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ImportProducts", EntityObject.ImportProducts.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Lógico),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ImportEmployes", EntityObject.ImportEmployes.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Lógico),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ImportSuplierProduct", EntityObject.ImportSuplierProduct.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Lógico),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ImportEmployesProduct", EntityObject.ImportEmployesProduct.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Lógico),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Cookie", EntityObject.Cookie, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Cadena),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Comments", EntityObject.Comments, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Cadena),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ImportFinished2", EntityObject.ImportFinished2.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Lógico),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CancIssued", EntityObject.CancIssued.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CancReceived", EntityObject.CancReceived.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Duracion", EntityObject.Duracion, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Cadena),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("AproxD", EntityObject.AproxD, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Cadena),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("AproxH", EntityObject.AproxH, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Cadena),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("AproxM", EntityObject.AproxM, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Cadena),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("KeepFiles", EntityObject.KeepFiles.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Lógico),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("RetryImport", EntityObject.RetryImport.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("RetryImportReceived", EntityObject.RetryImportReceived.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero),
	new LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("SessionId", EntityObject.SessionId.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Entero)
    };
                    // As in Insert, the resolved table name is used only to decide whether to call
                    // the helper.
                    LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA objBook = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = this.ConnectionString };
                    this._tableName = objBook.GetHeaderTableName("ResultSATProcessENC");

                    // An unresolved table name skips the update, and the method returns 0.
                    if (!string.IsNullOrEmpty(_tableName))
                    {
                        // EntityObject.Id, which the mapper fills from Num_doc, selects the row;
                        // the helper's return value becomes the result.
                        return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook("ResultSATProcessENC", fields, null, EntityObject.Id, this.ConnectionString);
                    }
                }
            }
            catch (Exception ex)
            {
                // Rewrapping keeps only the message, as in Insert.
                throw new Exception(ex.Message);
            }
            // Zero is returned for a null entity or an unresolved table name.
            return 0;
        } //Update

        
        /// <summary>
        /// Static, so it ignores any instance ConnectionString; both the table-name lookup and the
        /// batch use CONFIG.CONN_STRING_BOOK.
        /// </summary>
        public static void UpdateAmounts(int SessionId) {
            try {
                LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA objBook = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK };
                // ENC is a local, so this method neither reads nor changes any instance's
                // _tableName.
                string ENC = objBook.GetHeaderTableName("ResultSATProcessENC");
                // Five UPDATE ... FROM statements are concatenated into one batch; each one
                // aliases the table as pc, limits the update to the given session, and computes
                // its value with a correlated subquery (alias p) over the same table.
                string query = string.Empty;
                // For example, if session 7 has two rows with NumConsultas 3 and 5, the statement
                // sets NumConsultas to 8 on both rows. Each fragment ends with a space so the
                // appended pieces join into valid SQL.
                query += string.Format("UPDATE [{0}] SET pc.[NumConsultas] = (SELECT SUM(p.[NumConsultas]) FROM [{1}] AS p WHERE pc.[SessionId] = p.[SessionId]) ", ENC, ENC);
                query += string.Format("FROM [{0}] AS pc ", ENC);
                // SessionId is an int formatted straight into the WHERE clause, which limits the
                // statement to that session's rows.
                query += string.Format("WHERE pc.[SessionId] = {0} ", SessionId, ENC);

                // Same pattern for NumDescargas: rows 2 and 4 in one session both become 6.
                query += string.Format("UPDATE [{0}] SET pc.[NumDescargas] = (SELECT SUM(p.[NumDescargas]) FROM [{1}] AS p WHERE pc.[SessionId] = p.[SessionId]) ", ENC, ENC);
                query += string.Format("FROM [{0}] AS pc ", ENC);
                query += string.Format("WHERE pc.[SessionId] = {0} ", SessionId, ENC);

                query += string.Format("UPDATE [{0}] SET pc.[NumImportados] = (SELECT Case when pc.NumImportados is null then SUM(p.[NumImportados]) else SUM(p.[NumImportados]) + isnull(pc.NumImportados,0) End FROM [{1}] AS p WHERE pc.[SessionId] = p.[SessionId]) ", ENC, ENC);
                query += string.Format("FROM [{0}] AS pc ", ENC);
                query += string.Format("WHERE pc.[SessionId] = {0} ", SessionId, ENC);

                // Same pattern for CancIssued, summed over all rows of the session.
                query += string.Format("UPDATE [{0}] SET pc.[CancIssued] = (SELECT SUM(p.[CancIssued]) FROM [{1}] AS p WHERE pc.[SessionId] = p.[SessionId]) ", ENC, ENC);
                query += string.Format("FROM [{0}] AS pc ", ENC);
                query += string.Format("WHERE pc.[SessionId] = {0} ", SessionId, ENC);

                // Same pattern for CancReceived; this is the last statement in the batch.
                query += string.Format("UPDATE [{0}] SET pc.[CancReceived] = (SELECT SUM(p.[CancReceived]) FROM [{1}] AS p WHERE pc.[SessionId] = p.[SessionId]) ", ENC, ENC);
                query += string.Format("FROM [{0}] AS pc ", ENC);
                query += string.Format("WHERE pc.[SessionId] = {0} ", SessionId, ENC);

                // The whole batch runs in one call through ExecuteDatatable, and the returned
                // table is not used.
                LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(query, LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK);
            } catch (Exception) {

            }
        }

        #endregion

    }

}
