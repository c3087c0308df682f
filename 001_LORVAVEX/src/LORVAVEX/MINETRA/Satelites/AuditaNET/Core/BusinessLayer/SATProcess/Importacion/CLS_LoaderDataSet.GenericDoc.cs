/*
 * Clones a document already held in the shared dataSet into a new document with the next master
 * and voucher ids, along with its child and related rows. InsertGenericDOC copies the data table
 * by table, and each step calls CopyRowsWithValues, which filters rows, copies them, optionally
 * numbers a counter column and applies column overrides. The new parent ids are passed down, so
 * copied children point at the copied parents. The updated ids go back through ref parameters for
 * the next call. CLS_LoaderQuerys looks up a UUID in SQL Server, and the other types hold import
 * settings.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        /// <summary>
        /// Values are pinned to 0 and 1, so an integer cast to this enum maps onto these members.
        /// </summary>
        public enum ImportType
        {
            WebService = 0,
            Scrapping = 1
        }

        /// <summary>
        /// Being a struct, assignment or argument passing yields an independent copy, so setting a
        /// property on a copy leaves the caller's value unchanged; a default instance has every
        /// flag false, both strings null and TypeImport WebService.
        /// </summary>
        public struct ConfigImport
        {
            private bool clients;
            private bool suppliers;
            private bool employees;
            private bool products;
            private bool productSuppliers;
            private bool productEmployees;
            private bool keepFiles;
            private bool overwrite;
            private ImportType typeImport;
            private String folderErrorsDefault;
            private String idSolicitud;

            public bool Clients
            {
                get
                {
                    return this.clients;
                }
                set
                {
                    this.clients = value;
                }
            }

            public bool Suppliers
            {
                get
                {
                    return this.suppliers;
                }
                set
                {
                    this.suppliers = value;
                }
            }

            public bool Employees
            {
                get
                {
                    return this.employees;
                }
                set
                {
                    this.employees = value;
                }
            }

            public bool Products
            {
                get
                {
                    return this.products;
                }
                set
                {
                    this.products = value;
                }
            }

            public bool ProductSuppliers
            {
                get
                {
                    return this.productSuppliers;
                }
                set
                {
                    this.productSuppliers = value;
                }
            }

            public bool ProductEmployees
            {
                get
                {
                    return this.productEmployees;
                }
                set
                {
                    this.productEmployees = value;
                }
            }

            public bool KeepFiles
            {
                get
                {
                    return this.keepFiles;
                }
                set
                {
                    this.keepFiles = value;
                }
            }

            public bool Overwrite
            {
                get
                {
                    return this.overwrite;
                }
                set
                {
                    this.overwrite = value;
                }
            }

            public ImportType TypeImport
            {
                get
                {
                    return this.typeImport;
                }
                set
                {
                    this.typeImport = value;
                }
            }

            public String FolderErrorsDefault
            {
                get
                {
                    return this.folderErrorsDefault;
                }
                set
                {
                    this.folderErrorsDefault = value;
                }
            }

            public String IdSolicitud
            {
                get
                {
                    return this.idSolicitud;
                }
                set
                {
                    this.idSolicitud = value;
                }
            }
        }

        /// <summary>
        /// Builds one override dictionary per target table, then copies the rows of document
        /// IdMaestra and voucher IdComprobante under ids one higher. Copies are appended to
        /// this.dataSet and never removed, so an exception partway leaves the earlier copies in
        /// place while the ref ids stay unchanged.
        /// </summary>
        public void InsertGenericDOC(
            ref int IdMaestra,
            ref int IdComprobante,
            string UUID,
            string UUIDGeneric,
            bool Nomina,
            Double subtotalNomina,
            Double totalNomina,
            Double descuentoNomina,
            string ClaveNomina,
            string TipoNomina,
            bool Pago,
            DateTime FechaPago,
            decimal MontoPago,
            string VersionPago,
            string Periodicidad,
            string sFechaPago
            )
        {
            try
            {
                Dictionary<string, string> dataControlDoct = new Dictionary<string, string>();
                Dictionary<string, string> IGCM_CADMNT = new Dictionary<string, string>();
                Dictionary<string, string> dataControlCfdi = new Dictionary<string, string>();
                Dictionary<string, string> dataControlCCDI = new Dictionary<string, string>();
                Dictionary<string, string> IGCM_CRTCFD = new Dictionary<string, string>();


                Dictionary<string, string> IGCM_CCDI = new Dictionary<string, string>();
                Dictionary<string, string> IGCM_CMPRNMN = new Dictionary<string, string>();
                Dictionary<string, string> IGCM_CMNTRNMN = new Dictionary<string, string>();
                Dictionary<string, string> IGCM_CNTRCN = new Dictionary<string, string>();
                Dictionary<string, string> IGCM_CADMNTGEN = new Dictionary<string, string>();
                Dictionary<string, string> IGCM_TERIM = new Dictionary<string, string>();
                Dictionary<string, string> IGCM_CNTRDT = new Dictionary<string, string>();
                Dictionary<string, string> IGCM_CFDMNT = new Dictionary<string, string>();
                Dictionary<string, string> IGCM_DT = new Dictionary<string, string>();

                int iIdMaestra, iIdComprobante;

                // Local copies keep the incoming ids usable as filter values after the new ids are
                // computed; the ref parameters are written back only at the end.
                iIdMaestra = IdMaestra;
                iIdComprobante = IdComprobante;


                // New master id, for example 41 becomes 42; the source rows are still found with
                // 41.
                iIdMaestra = iIdMaestra + 1;


                #region Documento
                //DOCUMENTO
                if (Nomina)
                {
                    // Payroll totals go into the copied document's expression columns. ToString
                    // uses the current culture, so decimal separators follow the thread culture.
                    dataControlDoct.Add("D_EXPRSN01", subtotalNomina.ToString());
                    dataControlDoct.Add("D_EXPRSN02", totalNomina.ToString());
                    dataControlDoct.Add("D_EXPRSN03", descuentoNomina.ToString());
                    dataControlDoct.Add("D_EXPRSN04", ClaveNomina.ToString());
                    dataControlDoct.Add("D_EXPRSN05", TipoNomina.ToString());
                    dataControlDoct.Add("D_EXPRSN06", Periodicidad.ToString());
                    dataControlDoct.Add("D_EXPRSN07", sFechaPago.ToString());
                    dataControlDoct.Add("D_EXPRSN08", string.Empty);
                }
               
              
                // If Nomina is also true, these Add calls hit keys already added above and throw
                // ArgumentException, which the outer catch rewraps.
                if (Pago) //COMPLEMENTOS DE PAGO
                {
                    if (VersionPago == "1.0")
                    {
                        // The current row count seeds the D_IDDOC counter, so with 10 rows, two
                        // copies get D_IDDOC 10 and 11.
                        int PCP_CNT = this.dataSet.Tables["GCM_CNTRNMN"].Rows.Count;
                        IGCM_CRTCFD.Add("D_IDCNTRNMN", iIdMaestra.ToString());
                        // Copies the rows whose D_IDCNTRNMN equals the old master id and points
                        // them at the new one.
                        CopyRowsWithValues("GCM_CNTRNMN", PCP_CNT, "D_IDDOC", IGCM_CRTCFD, "D_IDCNTRNMN", IdMaestra.ToString(), "=");
                    }
                    dataControlDoct.Add("D_EXPRSN07", FechaPago.ToString());
                    dataControlDoct.Add("D_EXPRSN02", MontoPago.ToString());
                    dataControlDoct.Add("D_EXPRSN08", string.Empty);                 
                }


                // The indexer is used because in the Nomina branch D_EXPRSN05 already holds
                // TipoNomina, which Add would reject; here it is overwritten with UUIDGeneric.
                dataControlDoct["D_EXPRSN05"] = UUIDGeneric;
                // The following GEN_DOC copy counts D_IDDOC from IdMaestra, but this override is
                // applied after the counter, so every copy ends with the new id, for example 42.
                dataControlDoct.Add("D_IDDOC", iIdMaestra.ToString());

                //DOCUMENTOS HEREDADOS DE MAESTRO
                CopyRowsWithValues("GEN_DOC", IdMaestra, "D_IDDOC", dataControlDoct, "D_IDDOC", IdMaestra.ToString(), "=");

                //COMPROBANTE
                iIdComprobante = iIdComprobante + 1;
                // The voucher copy gets its own id (old plus one) and, through NT_IDDOC, the new
                // master id. Source rows are those with D_IDDOC equal to the old voucher id.
                if (Nomina)
                {
                    IGCM_CADMNT.Add("D_EXPRSN01", subtotalNomina.ToString());
                    IGCM_CADMNT.Add("D_EXPRSN02", totalNomina.ToString());
                }
                IGCM_CADMNT.Add("D_EXPRSN05", UUIDGeneric);
                IGCM_CADMNT.Add("D_IDDOC", iIdComprobante.ToString());
                IGCM_CADMNT.Add("NT_IDDOC", iIdMaestra.ToString());


                //SE ACTUALIZA TABLA GEN_CMPRTNT (COMPROBANTE MADRE)
                CopyRowsWithValues("GEN_CMPRTNT", IdComprobante, "D_IDDOC", IGCM_CADMNT, "D_IDDOC", IdComprobante.ToString(), "=");



                //SE OBTIENEN LAS TABLAS HIJAS
                DataRow[] RelCdfi = this.dataSet.Tables["CFDcfdmxr"].Select(string.Format("{0}={1}", "D_IDDOC", IdComprobante));
                // Related records are selected by the old voucher id before the loop, so the
                // copies added inside it are not revisited.
                String UUIDREl;
                int C;
                if (RelCdfi != null && RelCdfi.Length > 0)
                {
                    foreach (DataRow Row in RelCdfi)
                    {
                        // A fresh GUID per related record becomes the copy's primary key, and the
                        // same GUID is written into its IGCO_CFDIRLCD children so parent and
                        // children stay linked.
                        Guid nCFD = System.Guid.NewGuid();
                        UUIDREl = Row["PK_IDCFDREL"].ToString();

                        dataControlCfdi["D_IDDOC"] = iIdComprobante.ToString();
                        dataControlCfdi["PK_IDCFDREL"] = nCFD.ToString();
                        // The "<>" operator makes CopyRowsWithValues quote the value, which the
                        // string key column needs. The counter is off here, so only D_IDDOC and
                        // the key change.
                        CopyRowsWithValues("CFDcfdmxr", 0, string.Empty, dataControlCfdi, "PK_IDCFDREL", UUIDREl, "<>");

                        // Recounted on each pass because the previous pass may have added rows to
                        // this table.
                        C = this.dataSet.Tables["IGCO_CFDIRLCD"].Rows.Count;

                        dataControlCCDI["PK_IDCFDREL"] = nCFD.ToString();
                        CopyRowsWithValues("IGCO_CFDIRLCD", C, "D_IDDOC", dataControlCCDI, "PK_IDCFDREL", UUIDREl, "<>");
                    }

                }

                // These copies find rows by FK_NDCMPTNT equal to the old master id, relink them to
                // the new master and number D_IDDOC from the table's current row count.
                int CCDL = this.dataSet.Tables["IGCO_CCDL"].Rows.Count;
                IGCM_CCDI.Add("FK_NDCMPTNT", iIdMaestra.ToString());
                CopyRowsWithValues("IGCO_CCDL", CCDL, "D_IDDOC", IGCM_CCDI, "FK_NDCMPTNT", IdMaestra.ToString(), "=");

                int CMP = this.dataSet.Tables["GCM_CMPRNMN"].Rows.Count;
                IGCM_CMPRNMN.Add("FK_NDCMPTNT", iIdMaestra.ToString());
                CopyRowsWithValues("GCM_CMPRNMN", CMP, "D_IDDOC", IGCM_CMPRNMN, "FK_NDCMPTNT", IdMaestra.ToString(), "=");

                // Rows are found by the quoted UUID in D_EXPRSN05 and their copies are tagged with
                // UUIDGeneric.
                int GCM = this.dataSet.Tables["GCM_CMNTRNMN"].Rows.Count;
                IGCM_CMNTRNMN.Add("D_EXPRSN05", UUIDGeneric);
                CopyRowsWithValues("GCM_CMNTRNMN", GCM, "D_IDDOC", IGCM_CMNTRNMN, "D_EXPRSN05", UUID, "<>");

                #endregion
                // Related masters are selected by the fixed FK_NIDTPDC value and the source UUID.
                // The filter text is built by concatenating the UUID.
                DataRow[] RelMaestroV;
                Int32 IdMaestroRelacionado;
                int d;
                //MAESTROS RELACIONADOS
                RelMaestroV = this.dataSet.Tables["GCM_CNTRCN"].Select("FK_NIDTPDC=7 AND D_EXPRSN05='" + UUID + "'");
                if (RelMaestroV != null && RelMaestroV.Length > 0)
                {
                    // Ids for the copies continue from the current row count: with 20 rows and two
                    // matches, the new ids are 21 and 22.
                    d = this.dataSet.Tables["GCM_CNTRCN"].Rows.Count;
                    foreach (DataRow Row in RelMaestroV)
                    {
                        d = d + 1;
                        IdMaestroRelacionado = System.Convert.ToInt32(Row["D_IDDOC"]);
                        IGCM_CNTRCN["D_IDDOC"] = d.ToString();
                        IGCM_CNTRCN["D_EXPRSN05"] = UUIDGeneric;
                        // Each matched row's D_IDDOC is used to copy its GCM_CNTRCN and
                        // GCM_CADMNTGEN rows, and both copies receive the same new id d.
                        CopyRowsWithValues("GCM_CNTRCN", 0, string.Empty, IGCM_CNTRCN, "D_IDDOC", IdMaestroRelacionado.ToString(), "=");

                        IGCM_CADMNTGEN["D_IDDOC"] = d.ToString();
                        CopyRowsWithValues("GCM_CADMNTGEN", 0, string.Empty, IGCM_CADMNTGEN, "D_IDDOC", IdMaestroRelacionado.ToString(), "=");
                    }
                }

                // Copies a three-level tree: GCM_TERIM rows under the old master, their GCM_CNTRDT
                // details and those details' GCM_CFDMNT rows. Each level is re-keyed and its
                // parent link set to the new id of the level above.
                DataRow[] TipoRel = this.dataSet.Tables["GCM_TERIM"].Select(string.Format("{0}={1}", "D_IDCNTRNMN", IdMaestra));
                DataRow[] Cmps;
                int Z;
                int CX;
                int IDC;
                int TR;
                if (TipoRel != null && TipoRel.Length > 0)
                {
                    // Read once before the loop and incremented per matched row, so the new ids
                    // are count+1, count+2 and so on.
                    CX = this.dataSet.Tables["GCM_TERIM"].Rows.Count;
                    foreach (DataRow Row in TipoRel)
                    {
                        CX = CX + 1;
                        Z = System.Convert.ToInt32(Row["D_IDDOC"]);
                        IGCM_TERIM["D_IDDOC"] = CX.ToString();
                        IGCM_TERIM["D_IDCNTRNMN"] = iIdMaestra.ToString();
                        CopyRowsWithValues("GCM_TERIM", 0, string.Empty, IGCM_TERIM, "D_IDDOC", Z.ToString(), "=");

                        // Details are found by the old GCM_TERIM id Z and re-parented to its new
                        // id CX.
                        Cmps = this.dataSet.Tables["GCM_CNTRDT"].Select(string.Format("{0}={1}", "D_IDCNTRNMN", Z));

                        if (Cmps != null && Cmps.Length > 0)
                        {
                            IDC = this.dataSet.Tables["GCM_CNTRDT"].Rows.Count;
                            foreach (DataRow RowDetalle in Cmps)
                            {
                                IDC = IDC + 1;
                                int IdDetalle = System.Convert.ToInt32(RowDetalle["D_IDDOC"]);
                                IGCM_CNTRDT["D_IDDOC"] = IDC.ToString();
                                IGCM_CNTRDT["D_IDCNTRNMN"] = CX.ToString();
                                CopyRowsWithValues("GCM_CNTRDT", 0, string.Empty, IGCM_CNTRDT, "D_IDDOC", IdDetalle.ToString(), "=");

                                // Recounted per detail because earlier passes add rows; the
                                // D_IDDOC counter starts at this count.
                                TR = this.dataSet.Tables["GCM_CFDMNT"].Rows.Count;
                                IGCM_CFDMNT["D_IDCNTRNMN"] = IDC.ToString();
                                CopyRowsWithValues("GCM_CFDMNT", TR, "D_IDDOC", IGCM_CFDMNT, "D_IDCNTRNMN", IdDetalle.ToString(), "=");
                            }
                        }
                    }
                }


                // Same UUID-based copy as GCM_CMNTRNMN, applied to GCM_DT.
                IGCM_DT.Add("D_EXPRSN05", UUIDGeneric);
                int DT = this.dataSet.Tables["GCM_DT"].Rows.Count;
                CopyRowsWithValues("GCM_DT", DT, "D_IDDOC", IGCM_DT, "D_EXPRSN05", UUID, "<>");

                // Reached only if every copy succeeded, so the next call starts from the ids just
                // used.
                IdMaestra = iIdMaestra;
                IdComprobante = iIdComprobante;
            }
            catch (System.Exception ex)
            {
                // Only the message is carried into the new exception, with a fixed prefix; the
                // inner exception and stack trace are not attached.
                throw new System.Exception("DESPUES DE CREADO AL AUDITAR: " + ex.Message);
            }
        }

        /// <summary>
        /// Appends one copy of each row matching campocondicion and valorcondicion. If inicio is
        /// positive and nombrecampocontador is not empty, the counter column gets inicio, inicio+1
        /// and so on; the overrides in parametros are applied after the counter, so an override of
        /// the same column wins.
        /// </summary>
        private void CopyRowsWithValues(string TableName, int inicio, string nombrecampocontador, Dictionary<string, string> parametros, string campocondicion, string valorcondicion, string operador)
        {
            try
            {
                DataRow dr;
                String where = String.Empty;

                // Both "<>" and "OR" produce an equality filter with the value in single quotes,
                // and "=" leaves it unquoted for numeric columns. For any other operator the
                // filter stays empty, and Select then returns every row.
                if (operador.ToUpper() == "<>" || operador.ToUpper() == "OR")
                {
                    where = campocondicion + " = '" + valorcondicion + "'";
                }
                else if (operador.ToUpper() == "=")
                {
                    where = campocondicion + " = " + valorcondicion;
                }

                // Select returns a snapshot array, so rows added below are not matched again by
                // this call.
                DataRow[] Rows = this.dataSet.Tables[TableName].Select(where);


                if (Rows != null && Rows.Length > 0)
                {
                    for (int i = 0; i < Rows.Length; i++)
                    {
                        dr = this.dataSet.Tables[TableName].NewRow();
                        // The copy takes every column value of the source, including its keys, and
                        // only the counter and the overrides change it.
                        dr.ItemArray = Rows[i].ItemArray;
                        if (inicio > 0 && !string.IsNullOrEmpty(nombrecampocontador))
                        {
                            // Post-increment: with inicio 5 and three matches, the copies get 5, 6
                            // and 7.
                            dr[nombrecampocontador] = inicio++;
                        }

                        foreach (KeyValuePair<string, string> element in parametros)
                        {
                            // Values are assigned as strings and converted to each column's type
                            // by DataRow; a value that cannot be converted throws.
                            dr[element.Key.ToString()] = element.Value.ToString();
                        }

                        this.dataSet.Tables[TableName].Rows.Add(dr);
                    }
                }

            }
            catch (System.Exception ex)
            {
                // Only the message survives the rethrow.
                throw new System.Exception(ex.Message);
            }
        }
    }

    /// <summary>
    /// Runs single-value SQL Server queries against one table and column fixed at construction.
    /// </summary>
    public class CLS_LoaderQuerys
    {
        String _gtable = string.Empty;
        String _gfield = string.Empty;
        String _gcn = string.Empty;

        /// <summary>
        /// The table and column names are later formatted straight into the SQL text; only the UUID
        /// is sent as a parameter.
        /// </summary>
        public CLS_LoaderQuerys(string _connectionString, string _TableName, string _FieldName)
        {
            this._gcn = _connectionString;
            this._gtable = _TableName;
            this._gfield = _FieldName;
        }

        public bool ExistByUUID(string _uuid)
        {
            try
            {
                // True when at least one row has the given value in the configured column.
                string strQuery = string.Format("select count(*) from {0} where {1} = @uuid", this._gtable, this._gfield);
                return System.Convert.ToInt32(this.ExecuteScalarSqlForInt(strQuery, _uuid, this._gcn, 30)) > 0;
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
        }

        public Int32 GetIdByUUID(string _uuid)
        {
            try
            {
                // ExecuteScalar returns the first row's D_IDDOC. If nothing matches, the result is
                // null and the unboxing cast throws; a column that is not a 32-bit int also fails
                // the cast.
                string strQuery = string.Format("select D_IDDOC from {0} where {1} = @uuid", this._gtable, this._gfield);
                return (Int32)this.ExecuteScalarSqlForInt(strQuery, _uuid, this._gcn, 30);
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
        }

        /// <summary>
        /// Opens a new connection per call and disposes it on exit. The result of ExecuteScalar is
        /// returned unchanged to the caller for conversion.
        /// </summary>
        private Object ExecuteScalarSqlForInt(string strSQL, string _uuid, string _connectionString, int _commandTimeout)
        {
            try
            {
                // With an empty query or connection string, the exception below is thrown inside
                // the try, so the catch adds the command text to its message as well.
                if (!string.IsNullOrEmpty(strSQL) && !string.IsNullOrEmpty(_connectionString))
                {
                    using (SqlConnection cn = new SqlConnection(_connectionString))
                    {
                        cn.Open();
                        using (SqlCommand cmd = new SqlCommand(strSQL))
                        {
                            cmd.Connection = cn;
                            cmd.CommandTimeout = _commandTimeout;
                            // A null UUID is sent as an empty string, because a parameter with a
                            // null value would not be sent.
                            cmd.Parameters.AddWithValue("@uuid", (object)_uuid ?? string.Empty);
                            Object i = cmd.ExecuteScalar();
                            cn.Close();
                            return i;
                        }
                    }
                }
                throw new System.Exception(@"No se tiene datos de la conexión a la base de datos");
            }
            catch (System.Exception ex)
            {
                // The SQL text and the inner message are written to the console and rethrown as a
                // new exception without the original as the inner exception.
                string ErrorMensaje = string.Format("Error al ejecutar el comando:{0}, el error es:{1}", strSQL, ex.Message);
                System.Console.WriteLine(ErrorMensaje);
                throw new System.Exception(ErrorMensaje);
            }

        }
    }

    /// <summary>
    /// Configuracion para proceso de importación 
    /// </summary>
    public class CLS_LoaderSettings
    {

        /// <summary>
        /// Import switches kept as separate fields. A new instance starts with every flag false,
        /// the strings null, SolicitudId zero and ImportType WebService.
        /// </summary>
        private bool _Clients, _Suppliers, _Employees, _Products, _ProductSuppliers, _ProductEmployees, _KeepFiles, _Overwrite;
        private String _folderErrors;
        private string _idSolicitud;
        /// <summary>
        /// The request is held in two forms, the string IdSolicitud and the int SolicitudId, which
        /// the class sets independently and never keeps in sync.
        /// </summary>
        private int _solicitudId;
        private string _rfcCompany;
        private string _tipoFecha;
        private CLS_LoaderDataSet.ImportType _typeimport;
        public CLS_LoaderSettings()
        {
        }
        public bool Clients
        {
            get
            {
                return this._Clients;
            }
            set
            {
                this._Clients = value;
            }
        }

        public bool Suppliers
        {
            get
            {
                return this._Suppliers;
            }
            set
            {
                this._Suppliers = value;
            }
        }

        public bool Employees
        {
            get
            {
                return this._Employees;
            }
            set
            {
                this._Employees = value;
            }
        }

        public bool Products
        {
            get
            {
                return this._Products;
            }
            set
            {
                this._Products = value;
            }
        }

        public bool ProductSuppliers
        {
            get
            {
                return this._ProductSuppliers;
            }
            set
            {
                this._ProductSuppliers = value;
            }
        }

        public bool ProductEmployees
        {
            get
            {
                return this._ProductEmployees;
            }
            set
            {
                this._ProductEmployees = value;
            }
        }

        public bool KeepFiles
        {
            get
            {
                return this._KeepFiles;
            }
            set
            {
                this._KeepFiles = value;
            }
        }

        public bool Overwrite
        {
            get
            {
                return this._Overwrite;
            }
            set
            {
                this._Overwrite = value;
            }
        }

        public String FolderErrorsDefault
        {
            get
            {
                return this._folderErrors;
            }
            set
            {
                this._folderErrors = value;
            }
        }

        public String IdSolicitud
        {
            get
            {
                return this._idSolicitud;
            }
            set
            {
                this._idSolicitud = value;
            }
        }

        public int SolicitudId
        {
            get
            {
                return this._solicitudId;
            }
            set
            {
                this._solicitudId = value;
            }
        }

        public string RFCCompany
        {
            get
            {
                return this._rfcCompany;
            }
            set
            {
                this._rfcCompany = value;
            }
        }

        public string TipoFecha
        {
            get
            {
                return this._tipoFecha;
            }
            set
            {
                this._tipoFecha = value;
            }
        }

        public CLS_LoaderDataSet.ImportType ImportType
        {
            get
            {
                return this._typeimport;
            }
            set
            {
                this._typeimport = value;
            }
        }
    }
}
