/*
 * Checks RFCs against a remote Articulo 69 / 69-B lookup service, passes listed and unlisted RFCs
 * to CLS_Articulo69DAL, and turns the matches into text e-mail bodies, SpreadsheetGear workbooks
 * and a book template. ValidateRFCProveedor handles one RFC per call: it fills dtListaRFCsPdfMail
 * and RelatedInvoices, then stacks both into the ListaNegraFull DataSet. SendEmailResult walks the
 * branches listed in an XML file and gathers each branch's listed RFCs and related invoices into
 * two DataSets whose tables share the branch company RFC as name. It then writes one workbook from
 * them and mails it. Most other public methods forward straight to the DAL. Instance fields carry
 * tables from one call to the next, so results depend on earlier calls on the same object.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Text;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Articulo69;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69;
using LORVAVEX.PROCNASA;
using LORVAVEX.PROCNASA.BackgroundTask;
using LORVAVEX.PROCNASA.BusinessLayer;
using SpreadsheetGear;
using SpreadsheetGear.Data;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69
{
    public class CLS_Articulo69BAL
    {
        public const string BookName = "RFCArticulo69";
        public const string TemplateVersion = "4.2.1.8";
        /// <summary>
        /// Default data-access object, read and written by ConnectionString. GetSuppliers,
        /// GetSuppliersAndClient and GetSuppliersOrClient replace it with a fresh instance. After
        /// that, a connection string set earlier through the property is no longer on the DAL in
        /// use.
        /// </summary>
        private CLS_Articulo69DAL objArticulo69DAL = new CLS_Articulo69DAL();
        /// <summary>
        /// Filled by SendEmailResult with the current company. A null value there stops the send
        /// before any report is built.
        /// </summary>
        private CLS_CompaniaInfo objCompania = null;
        /// <summary>
        /// Rebuilt empty on each branch scan, then given one row per matched branch connection.
        /// </summary>
        private DataTable dtSucursales = new DataTable();
        /// <summary>
        /// Collects the RFC rows of every branch. It starts with no columns and takes them from the
        /// first Merge in the branch scan.
        /// </summary>
        private DataTable dtListaRFCsSucursales = new DataTable();
        /// <summary>
        /// Replaced on every ValidateRFCProveedor call with a new Articulo 69 table that ends up
        /// with at most one row.
        /// </summary>
        DataTable dtListaRFCsPdfMail;
        /// <summary>
        /// Each branch scan adds one table per branch here and one to the next DataSet, both named
        /// after the branch company RFC. The detail report pairs them by that shared name.
        /// </summary>
        DataSet dsListaRFCxlsMail = new DataSet();
        DataSet dsListaRFCs2019XLSMail = new DataSet();
        public const string PlantillaArticulo69 = "Notificacion De Estatus Articulo69";
        public const string PlantillaArticulo69Incidencias = "Notificacion de Incidencias De Estatus Articulo69";
        /// <summary>
        /// Used by ValidateRFCProveedor, by the branch scan and by the history insert, so its
        /// content is whatever the last of these left in it.
        /// </summary>
        DataTable RelatedInvoices = new DataTable();
        /// <summary>
        /// Holds the tables added by ValidateRFCProveedor under fixed names. Its own name is the
        /// same fixed value used as the name of the Articulo 69 result tables.
        /// </summary>
        DataSet ListaNegraFull = new DataSet(StringLookup.wk(996434718));
        /// <summary>
        /// False until the first ValidateRFCProveedor call has added its tables. From then on, each
        /// call removes the previous tables before adding new ones.
        /// </summary>
        bool IsCallBackFist = false;
        /// <summary>
        /// Read by InsertHistorialVerificacion for the supplier and client counts, so it must hold
        /// a table before that method runs.
        /// </summary>
        DataTable dtArticulosEHistorial;
        private string sListaArtSend = String.Empty;
        private string _AlgunoEnvisoLista = String.Empty;


        #region [ Properties ]

        /// <summary>
        /// Obtiene o Establece la cadena de conexión.
        /// </summary>
        /// <value>The connection string.</value>
        public string ConnectionString
        {
            // Both accessors go to whichever objArticulo69DAL is current, so the value lives on
            // that instance and not on this class.
            get
            {
                return objArticulo69DAL.ConnectionString;
            }
            set
            {
                objArticulo69DAL.ConnectionString = value;
            }
        }

        #endregion [ Properties ]


        #region [ Methods ]

        /// <summary>
        /// Retorna un Objeto Entidad de acuerdo a los datos instanciados en el renglón, pa3sado como parámetro.
        /// </summary>
        /// <param name="row">Objeto DataRow.</param>
        /// <returns>Objeto Entidad con la información del RFC.</returns>
        public CLS_Articulo69Info GetEntityObject(DataRow row)
        {
            try
            {
                return objArticulo69DAL.GetEntityObject(row);
            }
            catch (Exception ex)
            {
                // Only the message of the DAL's exception is kept. Callers receive a plain
                // Exception without the original type or an inner exception.
                throw new Exception(ex.Message);
            }
        }


        /// <summary>
        /// A non-null row goes to the DAL and its result is returned. A null row returns 0, the
        /// same value callers may see for other outcomes.
        /// </summary>
        public int Insertar(DataRow Dr)
        {
            if (Dr != null)
            {
                return objArticulo69DAL.Insert(Dr);
            }
            else { return 0; }
        }

        /// <summary>
        ///  Retorna un Objeto Entidad CLS_Articulo69Info de acuerdo a los datos instanciados en el id pasado como parámetro.
        /// </summary>
        /// <param name="id">Id o identificador entero del registro en base de datos.</param>
        /// <returns>Objeto Entidad con la información del RFC.</returns>
        public CLS_Articulo69Info GetEntityObject(int id)
        {
            try
            {
                return objArticulo69DAL.GetEntityObject(id);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Guarda un objeto entidad. Si el Id de la entidad es mayor a 0 actualiza en base de datos, si el Id es 0 inserta.
        /// </summary>
        /// <param name="Articulo69Info">Objeto que contiene la información del RFC</param>
        /// <returns>Regresa el Id de base de datos si se guarda correctamente. Regresa 0 si no se almacena correctamente</returns>
        public int Save(CLS_Articulo69Info Articulo69Info)
        {
            try
            {
                if (Articulo69Info != null)
                {
                    // An Id above 0 counts as an existing record and is updated. An Id of 0 or
                    // below goes to Insert. Example: Id 15 calls Update, Id -1 calls Insert.
                    if (Articulo69Info.Id > 0)

                        return objArticulo69DAL.Update(Articulo69Info);
                    else
                        return objArticulo69DAL.Insert(Articulo69Info);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            // Reached only when Articulo69Info is null, because both DAL branches return directly.
            return 0;
        }

        /// <summary>
        /// Obtiene la lista de proveedores.
        /// </summary>
        /// <returns> DataTable con la lista de proveedores/clientes.</returns>
        public DataTable GetSuppliers()
        {
            try
            {
                DataRow row;
                DataTable dtResult = CreateDefaultResultTableStructureArticulo69();
                // A fresh DAL replaces the field before the query, so a connection string set
                // earlier through ConnectionString is not on the instance that runs it.
                this.objArticulo69DAL = new CLS_Articulo69DAL();
                List<CLS_SupplierInfo> Suppliers = objArticulo69DAL.GetSuppliers();

                // A null or empty supplier list still returns the empty table with its full column
                // set, never null.
                if (Suppliers != null && Suppliers.Count > 0)
                {
                    foreach (CLS_SupplierInfo supplier in Suppliers)
                    {
                        row = dtResult.NewRow();
                        // Only three columns are filled per supplier: Id, RFC and name. The other
                        // Articulo 69 columns stay DBNull.
                        row[StringLookup.wk(996434701)] = supplier.Id;
                        row[StringLookup.wk(996434692)] = supplier.RFC;
                        row[StringLookup.wk(996434746)] = supplier.RazonSocial;
                        dtResult.Rows.Add(row);
                    }
                }
                return dtResult;
            }
            catch (Exception ex)
            {
                // The DAL error text is placed into a fixed message format, and only its message
                // survives.
                throw new Exception(String.Format(StringLookup.wk(996434728), ex.Message));
            }
        }

        /// <summary>
        /// Valida si se encuentran en la lista Articulo 69 o 69b los RFC de Proveedor
        /// </summary>
        /// <param name="DtProveedores">Tabla que contiene los RFC de los proveedores a validar</param>
        public void ValidateArticulo69B(DataTable DtProveedores)
        {
            // A null table is ignored. Otherwise each row is checked and updated in place, with
            // one remote call per row.
            if (DtProveedores != null)
            {
                foreach (DataRow row in DtProveedores.Rows)
                {
                    ValidateArticulo69B(row);
                }
            }
        }

        /// <summary>
        /// Valida un solo si se encuenta en la lista Articulo 69 o 69b el RFC de Proveedor
        /// </summary>
        /// <param name="row">Renglón de datos que contiene el RFC del proveedor a validar</param>
        public void ValidateArticulo69B(DataRow row)
        {
            if (row != null)
            {
                // A new service proxy is built for every row, and the RFC column is sent as text.
                mx.com.facturak.www.FacturakService facturakService = new mx.com.facturak.www.FacturakService();
                mx.com.facturak.www.Articulo69Bresponse response = facturakService.ValidateArticulo69BEx(row[StringLookup.wk(996434692)].ToString());
                // The flag column receives the inverse of IsArticulo69: false when the service
                // reports the RFC as listed, true otherwise, and a null response also gives true.
                if (response != null && response.IsArticulo69)
                {
                    row[StringLookup.wk(996437246)] = false;
                }
                else
                {
                    row[StringLookup.wk(996437246)] = true;
                }
            }
        }

        /// <summary>
        /// Obtiene la lista de facturas/documentos relacionados a Proveedores o Clientes
        /// </summary>
        /// <returns> DataTable con la lista de Facturas/Documentos relacionados a Proveedores o Clientes.</returns>
        public DataTable GetRelatedInvoices()
        {
            DataTable Dt = objArticulo69DAL.GetRelatedInvoices();
            return Dt;
        }
        public DataTable GetRelatedInvoicesByRFC(string RFC)
        {
            DataTable Dt = objArticulo69DAL.GetRelatedInvoicesByRFC(RFC);
            return Dt;
        }
        /// <summary>
        /// ValidateRFCProveedor and the branch scan call this with CurrentArticle 0, Origin 0 and
        /// JustNew false. All three values reach the DAL unchanged.
        /// </summary>
        public DataTable GetRelatedInvoicesCallBack(int CurrentArticle, int Origin, bool JustNew = false)
        {
            DataTable Dt = objArticulo69DAL.GetRelatedInvoicesCallBack(CurrentArticle, Origin, JustNew);
            return Dt;
        }
        public DataTable GetListaRFC()
        {
            DataTable dt = objArticulo69DAL.GetListaRFC();
            return dt;
        }
        public DataTable GetLista_RFC()
        {
            DataTable dt = objArticulo69DAL.GetLista_RFC();
            return dt;
        }
        public DataTable GetListaRFC2(bool JustNew = false)
        {
            DataTable dt = objArticulo69DAL.GetListaRFC2(JustNew);
            return dt;
        }
        /// <summary>
        /// The GetListaRFC overloads differ only in the filters they hand to the DAL: none, a text
        /// list of RFCs, a date range with field and origin, or all of these together. The filter
        /// strings are not checked here.
        /// </summary>
        public DataTable GetListaRFC(string FHAINI, string FHAFIN, string Campo, string Origen)
        {
            DataTable dt = objArticulo69DAL.GetListaRFC(FHAINI, FHAFIN, Campo, Origen);
            return dt;
        }
        public DataTable GetListaRFC(string ListaRFCs)
        {
            DataTable dt = objArticulo69DAL.GetListaRFC(ListaRFCs);
            return dt;
        }
        /// <summary>
        /// Takes the same kind of text list as GetListaRFC(string) but sends it to the DAL's
        /// Id-based lookup.
        /// </summary>
        public DataTable GetListaRFCById(string ListaRFCs)
        {
            DataTable dt = objArticulo69DAL.GetListaRFCById(ListaRFCs);
            return dt;
        }
        /// <summary>
        /// Valida un RFC en la tabla de RFCs
        /// </summary>
        /// <param name="RFC">RFC a consultar</param>
        public int ValidarRFC(string RFC, string Tipo)
        {
            // The integer comes straight from the DAL. ValidateRFCProveedor uses the
            // three-argument overload and writes its result into the Id column of the result row.
            return objArticulo69DAL.ValidarRFC(RFC, Tipo);
        }

        public int ValidarRFC(string RFC, string Tipo, DateTime FechaInicial)
        {
            return objArticulo69DAL.ValidarRFC(RFC, Tipo, FechaInicial);
        }

        /// <summary>
        /// Actualiza la información un RFC en la tabla de RFCs
        /// </summary>
        /// <param name="nRow">nRow que representa la fila a actualizar</param>
        public int Update(DataRow nRow)
        {
            return objArticulo69DAL.Update(nRow);
        }

        /// <summary>
        /// Actualiza estatus de investigación en una Lista de RFCs
        /// </summary>
        /// <param name="ListaID">Lista de Id´s de RFC es formato string</param>
        /// <param name="Estatus">Nuevo estatus de investigación</param>
        /// <returns> retorna numero de filas afectadas </returns>
        public int CambiarEstatusInvestigacion(String ListaID, String Estatus)
        {
            // Both the Id list and the new status are passed as text. The return value is the
            // DAL's affected-row count.
            return objArticulo69DAL.CambiarEstatusInvestigacion(ListaID, Estatus);
        }


        public DataTable ValidarEstatusRFC(string RFC)
        {
            // ValidateRFCProveedor reads the status column from the first row of this result, and
            // writes an empty string when the table is null or empty.
            return objArticulo69DAL.ValidarEstatusRFC(RFC);
        }
        public DataTable ValidarEstatusRFC(string RFC, int Origen)
        {
            return objArticulo69DAL.ValidarEstatusRFC(RFC, Origen);
        }

        #region Plantilla

        /// <summary>
        /// Obtiene la plantilla para envio de correo
        /// </summary>
        public string GetPlantillaArticulo69(DataTable dt)
        {
            // Builds plain text: an opening text, a blank line, a line holding the row count, a
            // fixed block of header lines, then one block per row. dt must not be null, because
            // Rows.Count is read before any check.
            StringBuilder InvoicesList = new StringBuilder(StringLookup.wk(996437226));

            InvoicesList.AppendLine();

            InvoicesList.AppendLine(String.Format(StringLookup.wk(996437082), dt.Rows.Count));
            InvoicesList.AppendLine(StringLookup.wk(996437096));
            InvoicesList.AppendLine(StringLookup.wk(996437027));
            InvoicesList.AppendLine(StringLookup.wk(996437444));
            InvoicesList.AppendLine(StringLookup.wk(996437392));
            InvoicesList.AppendLine(StringLookup.wk(996437414));
            InvoicesList.AppendLine(StringLookup.wk(996437363));
            InvoicesList.AppendLine(StringLookup.wk(996437256));
            InvoicesList.AppendLine(StringLookup.wk(996437724));
            InvoicesList.AppendLine(StringLookup.wk(996437742));
            InvoicesList.AppendLine(StringLookup.wk(996437689));
            InvoicesList.AppendLine(StringLookup.wk(996437573));
            InvoicesList.AppendLine(StringLookup.wk(996437517));
            InvoicesList.AppendLine(StringLookup.wk(996437970));

            // Each row block reads the columns that ValidateRFCProveedor fills: Id, RFC, name, the
            // Tipo column, the IsArticulo69 flag, Message, Persona, both dates and status. dt
            // needs all of these columns, or the indexer throws.
            foreach (DataRow row in dt.Rows)
            {
                InvoicesList.AppendLine(StringLookup.wk(996437956));
                InvoicesList.AppendLine(String.Format(StringLookup.wk(996438007), row[StringLookup.wk(996434701)].ToString()));
                InvoicesList.AppendLine(String.Format(StringLookup.wk(996437897), row[StringLookup.wk(996434692)].ToString()));
                InvoicesList.AppendLine(String.Format(StringLookup.wk(996437926), row[StringLookup.wk(996434746)].ToString()));
                InvoicesList.AppendLine(String.Format(StringLookup.wk(996437827), row[StringLookup.wk(996437856)].ToString()));
                // The flag column is compared by its text form with a fixed value to choose
                // between two fixed labels. For a bool column the text form is True or False.
                InvoicesList.AppendLine(String.Format(StringLookup.wk(996437781), (row[StringLookup.wk(996437811)].ToString() == StringLookup.wk(996437792) ? StringLookup.wk(996436173) : StringLookup.wk(996436181))));
                InvoicesList.AppendLine(String.Format(StringLookup.wk(996436222), row[StringLookup.wk(996436123)].ToString()));
                InvoicesList.AppendLine(String.Format(StringLookup.wk(996436222), row[StringLookup.wk(996436109)].ToString()));
                // An empty date cell prints as empty. Any other value goes through
                // Convert.ToDateTime under the current culture and is reprinted with a fixed
                // format, so text that does not parse raises a FormatException out of the method.
                InvoicesList.AppendLine(String.Format(StringLookup.wk(996436222), (String.IsNullOrEmpty(row[StringLookup.wk(996434924)].ToString()) ? String.Empty : Convert.ToDateTime(row[StringLookup.wk(996434924)]).ToString(StringLookup.wk(996436159)))));
                InvoicesList.AppendLine(String.Format(StringLookup.wk(996436142), (String.IsNullOrEmpty(row[StringLookup.wk(996436043)].ToString()) ? String.Empty : Convert.ToDateTime(row[StringLookup.wk(996436043)]).ToString(StringLookup.wk(996436159)))));
                InvoicesList.AppendLine(String.Format(StringLookup.wk(996436084), row[StringLookup.wk(996435985)].ToString()));
                InvoicesList.AppendLine(StringLookup.wk(996437970));
            }
            // Two fixed closing lines end the text whether or not dt had rows.
            InvoicesList.AppendLine(StringLookup.wk(996436022));
            InvoicesList.AppendLine(StringLookup.wk(996436007));
            return InvoicesList.ToString();
        }
        #endregion

        #region [Plantilla Pdf/Xls]

        /// <summary>
        /// Obtiene la lista de RFCs en lista negra y sus comprobantes relacionados de cada sucursal registrada
        /// </summary>
        /// <returns>DataTable con la lista de RFCs de todas las sucursales</returns>
        private DataTable GetRelatedInvoicesFromSucursales__()
        {
            DataSet dsSucursalesPrevias;
            DataTable dtListaRFCs = new DataTable();
            DataRow rSucursalConexion;
            string sConexion;
            CLS_ProjectInfo objProject;
            int curConnection;
            string xmlpath = String.Empty;

            // State from any earlier scan is wiped first: the branch table is rebuilt empty, both
            // per-branch DataSets lose their tables, and the collected list loses its rows. Each
            // call therefore reflects only the current XML file.
            dtListaRFCs = CreateListaRFCsSucursalesTableStructure();
            CreateSucursalesTableStructure();
            dsListaRFCxlsMail.Tables.Clear();
            dsListaRFCs2019XLSMail.Tables.Clear();
            dtListaRFCsSucursales.Clear();
            try
            {
                //Read Previus Secondary company 
                xmlpath = StringLookup.wk(996436439);
                dsSucursalesPrevias = new DataSet();
                // The branch list comes from an XML file at a fixed path. A missing or unreadable
                // file throws, the outer catch swallows the error, and the method returns the
                // collected table with no rows.
                dsSucursalesPrevias.ReadXml(xmlpath);

                // curConnection counts connections already added for the current branch, and is
                // reset to 1 after each branch.
                curConnection = 1;
                if (dsSucursalesPrevias != null && dsSucursalesPrevias.Tables.Count > 0)
                {
                    // Without the branch table nothing reaches dtSucursales, so the processing
                    // loop further down has no rows to work on.
                    if (dsSucursalesPrevias.Tables.Contains(StringLookup.wk(996436469)))
                    {
                        foreach (DataRow rSucursal in dsSucursalesPrevias.Tables[StringLookup.wk(996436469)].Rows)
                        {
                            //bring sucursal
                            rSucursalConexion = dtSucursales.NewRow();
                            // The row prepared for the branch takes the value later passed as
                            // Empresa, when that column exists. The row is only added to
                            // dtSucursales inside the connection loop, so a branch with no
                            // matching connection row, or no connection table at all, contributes
                            // nothing.
                            if (dsSucursalesPrevias.Tables[StringLookup.wk(996436469)].Columns.Contains(StringLookup.wk(996436455)))
                            {
                                rSucursalConexion[StringLookup.wk(996436469)] = rSucursal[StringLookup.wk(996436455)];
                            }

                            //Verify if has more than one DB per company, bring connections
                            if (dsSucursalesPrevias.Tables.Contains(StringLookup.wk(996436373)) && dsSucursalesPrevias.Tables[StringLookup.wk(996436373)].Rows.Count > 0)
                            {
                                // The sub-key is unboxed as Int32, so the XML must carry a schema
                                // that types this column as an integer. With inferred string
                                // columns the cast throws, and the outer catch ends the whole
                                // scan.
                                Int32 IdSubKey = (Int32)rSucursal[StringLookup.wk(996436358)];
                                foreach (DataRow rConnection in dsSucursalesPrevias.Tables[StringLookup.wk(996436373)].Rows)
                                {
                                    // After the first match, every pass starts a fresh row, so a
                                    // branch with two matching connections becomes two rows.
                                    // Example: connections with sub-keys 1, 1 and 2 for a branch
                                    // with sub-key 1 give two rows, and the row started on the
                                    // third pass is never added.
                                    if (curConnection > 1)
                                    {
                                        rSucursalConexion = dtSucursales.NewRow();
                                        rSucursalConexion[StringLookup.wk(996436469)] = rSucursal[StringLookup.wk(996436455)];
                                    }
                                    // Only connections whose sub-key equals the branch's are
                                    // copied. Each source column is checked for existence first,
                                    // so a missing one leaves that cell DBNull.
                                    if ((Int32)rConnection[StringLookup.wk(996436358)] == IdSubKey)
                                    {
                                        if (dsSucursalesPrevias.Tables[StringLookup.wk(996436373)].Columns.Contains(StringLookup.wk(996436455)))
                                        {
                                            rSucursalConexion[StringLookup.wk(996436373)] = rConnection[StringLookup.wk(996436455)];
                                        }
                                        if (dsSucursalesPrevias.Tables[StringLookup.wk(996436373)].Columns.Contains(StringLookup.wk(996436405)))
                                        {
                                            rSucursalConexion[StringLookup.wk(996436390)] = rConnection[StringLookup.wk(996436405)];
                                        }
                                        if (dsSucursalesPrevias.Tables[StringLookup.wk(996436373)].Columns.Contains(StringLookup.wk(996436310)))
                                        {
                                            rSucursalConexion[StringLookup.wk(996436310)] = rConnection[StringLookup.wk(996436310)];
                                        }
                                        dtSucursales.Rows.Add(rSucursalConexion);
                                        curConnection++;
                                    }
                                }
                                curConnection = 1;
                            }
                        }
                    }

                    //Operations by sucursal and relationated Invoices 
                    sConexion = String.Empty;
                    if (dtSucursales != null && dtSucursales.Rows.Count > 0)
                    {
                        foreach (DataRow rSucursal in dtSucursales.Rows)
                        {
                            sConexion = String.Empty;
                            // These steps run outside the inner try. A license-service failure, a
                            // null project or a DBNull project id throws to the outer catch and
                            // stops all remaining branches. Errors inside the inner try skip only
                            // the current branch.
                            CLS_LicenseServiceProxy licenseServiceProxy = new CLS_LicenseServiceProxy();
                            licenseServiceProxy.LicenseServiceActive();
                            int idProject = (int)rSucursal[StringLookup.wk(996436390)];
                            objProject = licenseServiceProxy.GetProject(idProject);
                            // The branch connection string is built from the project's server,
                            // database, user and password with a fixed format.
                            sConexion = String.Format(StringLookup.wk(996436295), objProject.EbookServer, objProject.EbookDatabase, objProject.EbookUser, objProject.EbookPassword);
                            // Any failure in this block drops the current branch and the loop
                            // moves on. Tables that were already added to the DataSets before the
                            // failure stay there.
                            try
                            {
                                CLS_CompaniaInfo companiaSucursal = new CLS_CompaniaBAL() { ConnectionString = sConexion }.GetCompaniaInfo();
                                dtListaRFCs = GetListaRFCSucursales(sConexion, rSucursal[StringLookup.wk(996436469)].ToString(), rSucursal[StringLookup.wk(996436310)].ToString());
                                // Both tables of a branch take its company RFC as name: the RFC
                                // list in dsListaRFCxlsMail and the invoices in
                                // dsListaRFCs2019XLSMail. If two branches report the same company
                                // RFC, the second Add throws a duplicate-name error and that
                                // branch is skipped.
                                dtListaRFCs.TableName = companiaSucursal.Rfc;
                                dsListaRFCxlsMail.Tables.Add(dtListaRFCs);
                                // The merge copies the branch rows into dtListaRFCsSucursales. On
                                // the first branch it also gives that table its columns, which
                                // AddEmptySucursalRow depends on.
                                dtListaRFCsSucursales.Merge(dtListaRFCs);

                                CLS_Articulo69DAL sucursalDAL = new CLS_Articulo69DAL() { ConnectionString = sConexion };
                                // Invoices are read through a separate DAL bound to the branch
                                // connection. After the loop, RelatedInvoices holds the last
                                // branch's table.
                                RelatedInvoices = sucursalDAL.GetRelatedInvoicesCallBack(0, 0, false);
                                RelatedInvoices.TableName = companiaSucursal.Rfc;
                                dsListaRFCs2019XLSMail.Tables.Add(RelatedInvoices);

                                // A branch with no listed RFCs still gets a placeholder row
                                // carrying its company and division, so it appears in the returned
                                // table.
                                if (dtListaRFCs == null || dtListaRFCs.Rows.Count == 0)
                                {
                                    AddEmptySucursalRow(rSucursal[StringLookup.wk(996436469)].ToString(), rSucursal[StringLookup.wk(996436310)].ToString());
                                }
                            }
                            catch (Exception)
                            {
                            }
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
            // The field itself is returned, not a copy, so its content changes on the next scan.
            return dtListaRFCsSucursales;
        }

        /// <summary>
        /// Crea la tabla con las conexiones de las sucursales
        /// </summary>
        private void CreateSucursalesTableStructure()
        {
            // Four columns per branch connection: the value passed as Empresa, a value copied from
            // the connection row, the integer project id read later with an (int) cast, and the
            // value passed as Division.
            dtSucursales = new DataTable(StringLookup.wk(996436228));
            dtSucursales.Columns.Add(StringLookup.wk(996436469), typeof(String));
            dtSucursales.Columns.Add(StringLookup.wk(996436373), typeof(String));
            dtSucursales.Columns.Add(StringLookup.wk(996436390), typeof(int));
            dtSucursales.Columns.Add(StringLookup.wk(996436310), typeof(String));
        }

        /// <summary>
        /// Crea un DataTable vacío para la lista de RFCs de las sucursales
        /// </summary>
        private DataTable CreateListaRFCsSucursalesTableStructure()
        {
            // Ten columns: an int Id, one DateTime column and eight text columns, several of them
            // sharing names with the other result structures in this class.
            DataTable dtResult = new DataTable(StringLookup.wk(996436275));
            dtResult.Columns.Add(StringLookup.wk(996434701), typeof(int));
            dtResult.Columns.Add(StringLookup.wk(996434692), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996434746), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996437856), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996436257), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996436469), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996435985), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996436692), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996436678), typeof(DateTime));
            dtResult.Columns.Add(StringLookup.wk(996436310), typeof(String));
            return dtResult;
        }

        /// <summary>
        /// Agrega un renglón vacío para la sucursal que no tiene RFCs en lista negra
        /// </summary>
        private void AddEmptySucursalRow(string Empresa, string Division)
        {
            // Id and the DateTime column are left DBNull, and every other text column besides
            // company and division is set to an empty string. The target table must already have
            // these columns from an earlier Merge.
            DataRow row = dtListaRFCsSucursales.NewRow();
            row[StringLookup.wk(996434692)] = String.Empty;
            row[StringLookup.wk(996434746)] = String.Empty;
            row[StringLookup.wk(996437856)] = String.Empty;
            row[StringLookup.wk(996436257)] = String.Empty;
            row[StringLookup.wk(996436469)] = Empresa;
            row[StringLookup.wk(996435985)] = String.Empty;
            row[StringLookup.wk(996436692)] = String.Empty;
            row[StringLookup.wk(996436310)] = Division;
            dtListaRFCsSucursales.Rows.Add(row);
        }

        /// <summary>
        /// Envia email
        /// </summary>
        public void SendEmailResult(string WithDetails, string SendMail, string DeleteFile)
        {
            try
            {
                #region [ Send Email] 

                // The current company is read first. A null result aborts with a fixed message,
                // which the outer catch wraps again.
                CLS_CompaniaBAL cBAL = new CLS_CompaniaBAL();

                objCompania = cBAL.GetCompaniaInfo();

                if (objCompania == null)
                {
                    throw new Exception(StringLookup.wk(996436724));
                }

                //Default Configuration
                CLS_ClientConfiguration clientconfiguration = new CLS_ClientConfiguration();
                // The configuration must exist and its SmtpLogin must be a valid address, because
                // SmtpLogin is used in the send and is also the fallback recipient.
                CLS_EstuderConfigurationInfo objConfigInfo = clientconfiguration.GetConfig();

                if (objConfigInfo == null)
                    throw new Exception(StringLookup.wk(996436671));

                //Validate email address
                if (String.IsNullOrWhiteSpace(objConfigInfo.SmtpLogin) || !CLS_Email.IsValidEmailAddress(objConfigInfo.SmtpLogin))
                    throw new Exception(StringLookup.wk(996436544));

                // The branch scan runs before the template check. Because empty branches still get
                // placeholder rows, this early return only happens when no branch row was produced
                // at all, for example when the XML file is missing. In that case nothing is sent
                // and no error is raised.
                DataTable dtResult = GetRelatedInvoicesFromSucursales__();
                if (dtResult == null || dtResult.Rows.Count <= 0)
                {
                    return;
                }

                //Verify template exist
                CLS_EmailTemplateInfo objEmailInfo = new CLS_EmailTemplate().GetEmailTemplate(StringLookup.wk(996436491));

                // The template looked up here has the same name VerifyMailTemplate creates, so
                // VerifyMailTemplate must have run first or this throws.
                if (objEmailInfo == null)
                    throw new Exception(String.Format(StringLookup.wk(996436532), StringLookup.wk(996436491)));

                DataSet dsResult = new DataSet();
                dsResult.Tables.Add(dtResult.Copy());

                // Workbooks go to a subfolder of the process's current directory, which is created
                // on demand.
                String sTempPath = Path.Combine(Environment.CurrentDirectory, StringLookup.wk(996436931));
                if (!Directory.Exists(sTempPath))
                {
                    Directory.CreateDirectory(sTempPath);
                }

                /*Excel*/
                string DetailsS = WithDetails == StringLookup.wk(996436961) ? StringLookup.wk(996436881) : StringLookup.wk(996436889);
                // WithDetails, SendMail and DeleteFile are compared as text with fixed values, and
                // any other text counts as no. The detail flag picks one of two labels, which goes
                // into the file name together with a timestamp in a fixed format.
                String sFileName = String.Format(StringLookup.wk(996436984), DetailsS
                    , DateTime.Now.ToString(StringLookup.wk(996436873)));

                String sFSPath = Path.Combine(sTempPath, sFileName);

                try
                {
                    List<String> lstFilesToSend = new List<String>();

                    //Relationated Invoices in detail
                    if (WithDetails == StringLookup.wk(996436961))
                    {
                        // The detail report needs both per-branch DataSets from the scan, while
                        // the short report uses only the RFC lists. A report method returning
                        // false leaves the attachment list empty, and the mail still goes out
                        // without a file.
                        if (CreateExcelDetailReport(dsListaRFCxlsMail, dsListaRFCs2019XLSMail, sTempPath, Path.GetFileNameWithoutExtension(sFileName)))
                        {
                            lstFilesToSend.Add(sFSPath);
                        }
                    }
                    //Just RFC list
                    else
                    {
                        if (CreateExcelReport(dsListaRFCxlsMail, sTempPath, Path.GetFileNameWithoutExtension(sFileName)))
                        {
                            lstFilesToSend.Add(sFSPath);
                        }
                    }

                    // The attached path is built from the same sTempPath and sFileName that the
                    // report methods receive.
                    String saListadeCorreos = StringLookup.wk(996436913);
                    List<String> lstEmails = new List<String>();

                    //If exist Email file recipient list
                    if (File.Exists(saListadeCorreos) && !String.IsNullOrEmpty(File.ReadAllText(saListadeCorreos)))
                    {
                        // When the recipient file exists and is not empty, it is split on
                        // Environment.NewLine, invalid entries are dropped and the rest trimmed.
                        // If no entry survives, SmtpLogin becomes the only recipient.
                        foreach (String sEmail in File.ReadAllText(saListadeCorreos).Split(new string[] { Environment.NewLine }
                                            , StringSplitOptions.RemoveEmptyEntries))
                        {
                            if (!String.IsNullOrWhiteSpace(sEmail) && CLS_Email.IsValidEmailAddress(sEmail)) lstEmails.Add(sEmail.Trim());
                        }

                        if (lstEmails.Count == 0)
                            lstEmails.Add(objConfigInfo.SmtpLogin.ToString());
                    }
                    else if (!String.IsNullOrEmpty(objConfigInfo.AdministratorEmail.ToString()))
                    {
                        // Without the file, AdministratorEmail is split on a fixed separator and
                        // filtered the same way, and there is no SmtpLogin fallback if every entry
                        // fails. When AdministratorEmail is empty, SmtpLogin is the only
                        // recipient.
                        foreach (String sEmail in objConfigInfo.AdministratorEmail.ToString().Split(new string[] { StringLookup.wk(996436826) }
                                            , StringSplitOptions.RemoveEmptyEntries))
                        {
                            if (!String.IsNullOrWhiteSpace(sEmail) && CLS_Email.IsValidEmailAddress(sEmail)) lstEmails.Add(sEmail.Trim());
                        }
                    }
                    else
                        lstEmails.Add(objConfigInfo.SmtpLogin.ToString());

                    // The mail uses the template's subject and body and is sent only when SendMail
                    // matches the fixed value. The report file is built either way.
                    if (SendMail == StringLookup.wk(996436818))
                        CLS_Email.SendEmailMessage(objConfigInfo.SmtpServer, objConfigInfo.SmtpPort, objConfigInfo.SmtpLogin, objConfigInfo.SmtpPass, objConfigInfo.SmtpLogin
                                                    , objEmailInfo.Subject, lstEmails, objEmailInfo.Subject
                                                    , objEmailInfo.Body, false, true, lstFilesToSend, objConfigInfo.SmtpSSL);
                }

                finally
                {
                    try
                    {
                        // The workbook is removed only when DeleteFile matches the same fixed
                        // value. A failed delete is swallowed, so it does not replace the outcome
                        // of the send.
                        if (File.Exists(sFSPath) && DeleteFile == StringLookup.wk(996436818))
                            File.Delete(sFSPath);
                    }
                    catch
                    {
                        //Ignorar si no se pudo borrar el archivo
                    }
                }

                #endregion
            }
            catch (Exception ex)
            {
                // Every failure in this method, including the early configuration checks, reaches
                // callers as a new Exception that wraps the original message.
                throw new Exception(String.Format(StringLookup.wk(996436810), ex.Message));
            }
        }

        /// <summary>
        /// Método que permite verificar que la plantilla exista
        /// </summary>
        public void VerifyMailTemplate()
        {
            try
            {
                // Creates the template under the name SendEmailResult uses, but only when it is
                // missing, and leaves an existing one untouched. Sender, display name, subject and
                // body all come from fixed values.
                CLS_EmailTemplate objEmailBAL = new CLS_EmailTemplate();
                CLS_EmailTemplateInfo objEmailInfoArticulo69 = objEmailBAL.GetEmailTemplate(StringLookup.wk(996436491));

                //Si el correo no existe se crea la plantilla de correo
                if (objEmailInfoArticulo69 == null)
                {
                    objEmailInfoArticulo69 = new CLS_EmailTemplateInfo();

                    objEmailInfoArticulo69.Name = StringLookup.wk(996436491);
                    objEmailInfoArticulo69.EmailSender = StringLookup.wk(996436847);
                    objEmailInfoArticulo69.DisplayName = StringLookup.wk(996436756);
                    objEmailInfoArticulo69.Subject = StringLookup.wk(996436741);
                    objEmailInfoArticulo69.Body = StringLookup.wk(996439263);
                    objEmailBAL.Save(objEmailInfoArticulo69);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(StringLookup.wk(996439105), ex.Message));
            }
        }


        #endregion

        #region MultiEmpresa

        /// <summary>
        /// Valida un RFC de proveedor en la lista Articulo 69 y arma las tablas de RFCs y comprobantes relacionados
        /// </summary>
        /// <param name="RFCProveedor">RFC a consultar</param>
        public void ValidateRFCProveedor(string RFCProveedor)
        {
            mx.com.facturak.www.Articulo69response response;
            DataRow row;
            string sProveedorRFC = RFCProveedor;
            // Both text fields are reset at the start of each call.
            _AlgunoEnvisoLista = StringLookup.wk(996439139);
            DataTable dt;
            DateTime dt_fecha;
            sListaArtSend = String.Empty;

            // The proxy and an empty response object are created before the try, so a failure in
            // their constructors is not wrapped by the catch below.
            mx.com.facturak.www.FacturakService facturakService = new mx.com.facturak.www.FacturakService();
            response = new mx.com.facturak.www.Articulo69response();

            try
            {
                // RelatedInvoices keeps its columns but loses its rows, and dtListaRFCsPdfMail is
                // replaced by a new empty Articulo 69 table. Nothing from the previous RFC carries
                // into this one.
                if (RelatedInvoices != null) RelatedInvoices.Clear();
                dtListaRFCsPdfMail = this.CreateDefaultResultTableStructureArticulo69();
                if (dtListaRFCsPdfMail != null) dtListaRFCsPdfMail.Clear();
                // One remote call decides the branch: a listed RFC produces one result row, and an
                // unlisted one is deleted from the local list.
                response = facturakService.ValidateArticulo69Ex(sProveedorRFC);

                //Si fue encontrado en Art.69 o Art. 69-B
                if (response != null && response.IsArticulo69)
                {
                    // The DAL result for the RFC, type and start date becomes the row's Id. The
                    // status table is read before the row is built.
                    int Id = ValidarRFC(response.RFC, response.Tipo, response.FechaInicial);
                    dt = ValidarEstatusRFC(response.RFC);
                    row = dtListaRFCsPdfMail.NewRow();
                    row[StringLookup.wk(996434701)] = Id;
                    row[StringLookup.wk(996434692)] = response.RFC;
                    row[StringLookup.wk(996434746)] = response.RazonSocial;
                    row[StringLookup.wk(996437856)] = response.Tipo;
                    row[StringLookup.wk(996436123)] = response.Message;
                    row[StringLookup.wk(996436109)] = response.Persona;

                    dt_fecha = response.FechaInicial;
                    // Dates with a year of 2000 or earlier leave the column DBNull, which includes
                    // a default DateTime with year 1. Example: a start date in 2014 is written as
                    // text in a fixed format, while one in 1999 is skipped.
                    if (dt_fecha.Year > 2000)
                    {
                        row[StringLookup.wk(996434924)] = response.FechaInicial.ToString(StringLookup.wk(996439066));
                    }

                    dt_fecha = response.FechaPublicacion;
                    if (dt_fecha.Year > 2000)
                    {
                        row[StringLookup.wk(996436043)] = response.FechaPublicacion.ToString(StringLookup.wk(996439066));
                    }

                    row[StringLookup.wk(996437811)] = response.IsArticulo69;
                    // Status comes from the first status row, or is an empty string when the
                    // status table is null or empty.
                    row[StringLookup.wk(996435985)] = (dt != null && dt.Rows.Count > 0 ? dt.Rows[0][StringLookup.wk(996435985)].ToString() : String.Empty);
                    // The origin is looked up with the RFC as it was passed in, not with the RFC
                    // returned by the service.
                    row[StringLookup.wk(996436257)] = ValidarOrigenRFC(sProveedorRFC);
                    dtListaRFCsPdfMail.Rows.Add(row);
                }
                else // En caso de que no se encuentre entonces se elimina de la lista Articulo 69/69B
                {
                    // No row is added in this case, so the invoice query below is skipped.
                    DeleteByRFC(sProveedorRFC);
                }

                //Consultar las facturas/documentos relacionadas
                //SOLO SI COINCIDE CON ALGUNA EN LOS ARTICULOS 69 O 69B
                if (dtListaRFCsPdfMail != null && dtListaRFCsPdfMail.Rows.Count > 0)
                {
                    // Invoices are queried only when a row was added. Otherwise RelatedInvoices
                    // stays as cleared above: its old columns and no rows.
                    RelatedInvoices = GetRelatedInvoicesCallBack(0, 0, false);
                }

                //Esto es para que no se mezclen información de multiples llamadas
                //Creamos un Dataset para mezclar la información de los articulos 69 y 69b
                if (IsCallBackFist == true)
                {
                    // The first call adds the RFC table and the invoice table under two fixed
                    // names and sets IsCallBackFist. Later calls first remove a relation and up to
                    // three tables by name, then add the RFC table under the same name and the
                    // invoice table under a third name. The removals come first because a DataSet
                    // refuses two tables with one name.
                    if (ListaNegraFull.Relations.Contains(StringLookup.wk(996439041)))
                    {
                        // The relation goes before the tables, because a DataSet does not let a
                        // table that takes part in a relation be removed.
                        ListaNegraFull.Relations.Remove(StringLookup.wk(996439041));
                    }
                    if (ListaNegraFull.Tables.Contains(StringLookup.wk(996439090)))
                    {
                        ListaNegraFull.Tables.Remove(StringLookup.wk(996439090));
                    }
                    if (ListaNegraFull.Tables.Contains(StringLookup.wk(996439041)))
                    {
                        ListaNegraFull.Tables.Remove(StringLookup.wk(996439041));
                    }
                    if (ListaNegraFull.Tables.Contains(StringLookup.wk(996439072)))
                    {
                        ListaNegraFull.Tables.Remove(StringLookup.wk(996439072));
                    }

                    dtListaRFCsPdfMail.TableName = StringLookup.wk(996439090);
                    ListaNegraFull.Tables.Add(dtListaRFCsPdfMail);
                    RelatedInvoices.TableName = StringLookup.wk(996439041);
                    ListaNegraFull.Tables.Add(RelatedInvoices);
                }
                else
                {
                    dtListaRFCsPdfMail.TableName = StringLookup.wk(996439090);
                    ListaNegraFull.Tables.Add(dtListaRFCsPdfMail);
                    RelatedInvoices.TableName = StringLookup.wk(996439072);
                    ListaNegraFull.Tables.Add(RelatedInvoices);
                    IsCallBackFist = true;
                }
            }
            catch (Exception ex)
            {
                // The service or DAL error is wrapped in a fixed message format.
                throw new Exception(String.Format(StringLookup.wk(996439504), ex.Message));
            }
        }

        /// <summary>
        /// Método que busca los rfc's de clientes/provedores relacionados com RFC's en la lista negra
        ///  multiempresa, incluyendo el detalle de comprobantes de cada RFC
        /// </summary>
        /// <returns>regresa bool que indica si la operación se realizó correctamente</returns>
        private bool CreateExcelDetailReport(DataSet ds, DataSet ds2, String BookPath, string fileName)
        {
            // Both DataSets come from the branch scan, so the scan must run before this method.
            DataTable dtListCopy;
            int medio, j;
            IRange r;
            DataTable dtComprobantes;
            int booksheetIndex;
            IWorksheet worksheet;
            IWorkbook Workbook;
            char[] columnsletters;
            int iSaltos;
            DataRow[] comprobantesRows;
            try
            {
                // Both DataSets must be non-null and the file name non-blank, or the method
                // returns false without writing. Each DataSet also needs at least one table,
                // because table 0 of each is cloned for its columns.
                if (ds != null
                    && ds2 != null
                    && BookPath != null
                    && fileName != null
                    && fileName.Trim() != String.Empty
                    )
                {
                    // The workbook uses the current culture. Its first sheet takes the first
                    // table, and one sheet is added for each later table.
                    Workbook = Factory.GetWorkbook(CultureInfo.CurrentCulture);
                    booksheetIndex = 0;
                    j = 0;

                    //opendataset
                    columnsletters = StringLookup.wk(996439536).ToCharArray();
                    // medio and iSaltos are row offsets used inside the formatting addresses, and
                    // j is the sheet position of the next block.
                    medio = 0;
                    iSaltos = 0;

                    // dtListCopy and dtComprobantes are empty schema copies used as one-block
                    // buffers. Each holds one RFC row or one RFC's invoices, is written to the
                    // sheet, and is then cleared.
                    dtListCopy = ds.Tables[0].Clone();
                    dtListCopy.TableName = StringLookup.wk(996439439);
                    dtComprobantes = ds2.Tables[0].Clone();
                    dtComprobantes.TableName = StringLookup.wk(996439041);

                    #region [ DataTables Process ]
                    // One worksheet per branch table, named after the table, with j reset to 0 for
                    // each sheet.
                    foreach (DataTable dt in ds.Tables)
                    {
                        if (booksheetIndex != 0)
                        {
                            Workbook.Worksheets.Add();
                        }

                        worksheet = Workbook.Worksheets[booksheetIndex];
                        // An empty branch table still gets a named, empty sheet.
                        if (dt.Rows.Count <= 0)
                        {
                            worksheet.UsedRange.Columns.AutoFit();
                            worksheet.Name = dt.TableName;
                            j = 0;
                            booksheetIndex++;
                        }
                        else
                        {
                            string oldTable = dt.TableName;
                            foreach (DataRow drcopy in dt.Rows)
                            {
                                // ImportRow copies the row into the buffer, which was cleared
                                // after the previous row, so the buffer holds exactly one row
                                // here.
                                dtListCopy.ImportRow(drcopy);

                                // j rises by 1 before it places the RFC block, so the first block
                                // of a sheet lands at position 1.
                                r = worksheet.Cells[string.Format(StringLookup.wk(996439485), j = j + 1)];
                                r.CopyFromDataTable(dtListCopy, SetDataFlags.None);

                                // The header cells up to the character at index Columns.Count - 1
                                // of columnsletters are made bold with a light gray fill. A table
                                // with more columns than that array has characters throws, and the
                                // catch turns the error into false.
                                r[String.Format(StringLookup.wk(996439474), medio + 1, columnsletters[dtListCopy.Columns.Count - 1].ToString())].Font.Bold = true;
                                r[String.Format(StringLookup.wk(996439474), medio + 1, columnsletters[dtListCopy.Columns.Count - 1].ToString())].Interior.Color = System.Drawing.Color.LightGray;
                                // Five columns get a fixed number format. Their addresses use
                                // medio, which is 0 on every pass because it is always set from
                                // the one-row buffer.
                                r[String.Format(StringLookup.wk(996439456), medio + 2, dtListCopy.Rows.Count.ToString())].EntireColumn.NumberFormat = StringLookup.wk(996439376);
                                r[String.Format(StringLookup.wk(996439423), medio + 2, dtListCopy.Rows.Count.ToString())].EntireColumn.NumberFormat = StringLookup.wk(996439376);
                                r[String.Format(StringLookup.wk(996439407), medio + 2, dtListCopy.Rows.Count.ToString())].EntireColumn.NumberFormat = StringLookup.wk(996439376);
                                r[String.Format(StringLookup.wk(996439327), medio + 2, dtListCopy.Rows.Count.ToString())].EntireColumn.NumberFormat = StringLookup.wk(996439376);
                                r[String.Format(StringLookup.wk(996439311), medio + 2, dtListCopy.Rows.Count.ToString())].EntireColumn.NumberFormat = StringLookup.wk(996439376);

                                // iSaltos copies medio, so the invoice header uses the same offset
                                // as the RFC block.
                                iSaltos = medio;
                                // Invoices are found by name: the ds2 table named like the current
                                // branch table, filtered by the current row's RFC through a fixed
                                // filter format. If that table is absent, the lookup is null,
                                // Select throws, and the report returns false.
                                comprobantesRows = ds2.Tables[oldTable].Select(String.Format(StringLookup.wk(996439359), drcopy[StringLookup.wk(996434692)]));
                                if (comprobantesRows != null && comprobantesRows.Length != 0)
                                {
                                    // CopyToDataTable builds a new table from the matching rows,
                                    // and Merge moves them into the cleared invoice buffer.
                                    dtComprobantes.Merge(comprobantesRows.CopyToDataTable());

                                    // The invoice block goes at j raised by 2, and j then moves
                                    // past the invoice rows. Example from j 0: RFC block at 1,
                                    // three invoices at 3, j becomes 6, next RFC at 7.
                                    IRange rComprobantes = worksheet.Cells[string.Format(StringLookup.wk(996439341), j = j + 2)];
                                    rComprobantes.CopyFromDataTable(dtComprobantes, SetDataFlags.None);
                                    rComprobantes[String.Format(StringLookup.wk(996439474), iSaltos + 1, columnsletters[dtComprobantes.Columns.Count - 1].ToString())].Font.Bold = true;
                                    rComprobantes[String.Format(StringLookup.wk(996439474), iSaltos + 1, columnsletters[dtComprobantes.Columns.Count - 1].ToString())].Interior.Color = System.Drawing.Color.LightGray;
                                    // Two more columns get the same number format, but only for
                                    // RFCs that have invoices.
                                    r[String.Format(StringLookup.wk(996439330), medio + 2, dtListCopy.Rows.Count.ToString())].EntireColumn.NumberFormat = StringLookup.wk(996439376);
                                    r[String.Format(StringLookup.wk(996439762), medio + 2, dtListCopy.Rows.Count.ToString())].EntireColumn.NumberFormat = StringLookup.wk(996439376);

                                    j += dtComprobantes.Rows.Count;
                                    medio = dtListCopy.Rows.Count - 1;
                                    dtListCopy.Clear();
                                    dtComprobantes.Clear();
                                }
                                else
                                {
                                    // Without invoices, j gains only 1. Example from j 0: RFC at
                                    // 1, j becomes 2, next RFC at 3.
                                    j++;
                                    medio = dtListCopy.Rows.Count - 1;
                                    dtListCopy.Clear();
                                    dtComprobantes.Clear();
                                }
                            }
                            // AutoFit runs after all blocks are written, so column widths cover
                            // every block. The sheet then takes the table name, which is the
                            // branch company RFC.
                            worksheet.UsedRange.Columns.AutoFit();
                            worksheet.Name = oldTable;
                            j = 0;
                            booksheetIndex++;
                        }
                    }
                    #endregion

                    // The path joins the folder passed through Funciones.mod_path_, the base name
                    // and a fixed extension. The file is saved in the Excel8 format and the
                    // workbook is closed.
                    string saveAs = String.Concat(Funciones.mod_path_(BookPath), fileName, StringLookup.wk(996439746));
                    Workbook.SaveAs(saveAs, SpreadsheetGear.FileFormat.Excel8);
                    Workbook.Close();
                    return true;
                }
                return false;
            }
            catch (Exception)
            {
                // Any exception, from a missing table to a failed save, becomes false, and
                // SendEmailResult then mails without this attachment.
                return false;
            }
        }

        /// <summary>
        /// Método que busca los rfc's de clientes/provedores relacionados com RFC's en la lista negra
        ///  consulta principal o sucursal actual
        /// </summary>
        /// <returns>regresa bool que indica si la operación se realizó correctamente</returns>
        private bool CreateExcelReport(DataSet ds, String BookPath, string fileName)
        {
            try
            {
                // Same guards as the detail report, minus the second DataSet. Each table is
                // written whole instead of in per-RFC blocks.
                if (ds != null
                    && BookPath != null
                    && fileName != null
                    && fileName.Trim() != String.Empty
                    )
                {
                    int booksheetIndex = 0;

                    // The new workbook's first sheet takes the first table, and one sheet is added
                    // for each later table.
                    IWorkbook Workbook = Factory.GetWorkbook(CultureInfo.CurrentCulture);

                    //opendataset
                    char[] columnsletters = StringLookup.wk(996439536).ToCharArray();

                    #region [ DataTables Process ]

                    // An empty table still produces a sheet named after it.
                    foreach (DataTable dt in ds.Tables)
                    {
                        if (booksheetIndex != 0)
                        {
                            Workbook.Worksheets.Add();
                        }
                        IWorksheet worksheet = Workbook.Worksheets[booksheetIndex];
                        if (dt.Rows.Count <= 0)
                        {
                            worksheet.UsedRange.Columns.AutoFit();
                            worksheet.Name = dt.TableName;
                            booksheetIndex++;
                        }
                        else
                        {
                            // Each non-empty table, with its columns, is copied starting at one
                            // fixed cell.
                            var r = worksheet.Cells[StringLookup.wk(996439799)];
                            r.CopyFromDataTable(dt, SetDataFlags.None);
                            // The header cells up to the character at index Columns.Count - 1 of
                            // columnsletters are bolded with a light gray fill. Too many columns
                            // throws, and the catch returns false.
                            r[String.Format(StringLookup.wk(996439790), columnsletters[dt.Columns.Count - 1].ToString())].Font.Bold = true;
                            r[String.Format(StringLookup.wk(996439790), columnsletters[dt.Columns.Count - 1].ToString())].Interior.Color = System.Drawing.Color.LightGray;
                            // Five columns take a fixed number format, with the table's row count
                            // placed in their address.
                            r[String.Format(StringLookup.wk(996439776), dt.Rows.Count.ToString())].EntireColumn.NumberFormat = StringLookup.wk(996439376);
                            r[String.Format(StringLookup.wk(996439698), dt.Rows.Count.ToString())].EntireColumn.NumberFormat = StringLookup.wk(996439376);
                            r[String.Format(StringLookup.wk(996439684), dt.Rows.Count.ToString())].EntireColumn.NumberFormat = StringLookup.wk(996439376);
                            r[String.Format(StringLookup.wk(996439734), dt.Rows.Count.ToString())].EntireColumn.NumberFormat = StringLookup.wk(996439376);
                            r[String.Format(StringLookup.wk(996439720), dt.Rows.Count.ToString())].EntireColumn.NumberFormat = StringLookup.wk(996439376);
                            worksheet.UsedRange.Columns.AutoFit();
                            worksheet.Name = dt.TableName;
                            booksheetIndex++;
                        }
                    }
                    #endregion
                    // Saved the same way as the detail report: the folder through
                    // Funciones.mod_path_, a fixed extension and the Excel8 format.
                    string saveAs = String.Concat(Funciones.mod_path_(BookPath), fileName, StringLookup.wk(996439746));
                    Workbook.SaveAs(saveAs, SpreadsheetGear.FileFormat.Excel8);
                    Workbook.Close();
                    return true;
                }
                return false;
            }
            catch (Exception)
            {
                // Any exception returns false, and SendEmailResult then sends without an
                // attachment.
                return false;
            }
        }

        /// <summary>
        /// Inserta un registro en el historial de verificación con los totales de RFCs y comprobantes encontrados
        /// </summary>
        /// <param name="TotalVericacion">Total de RFCs verificados</param>
        /// <param name="CantidadEncontrados">Cantidad de RFCs encontrados</param>
        /// <param name="Articulo">Artículo usado para filtrar</param>
        /// <param name="Message">Mensaje</param>
        /// <param name="Accion">Acción</param>
        private void InsertHistorialVerificacion(int TotalVericacion, int CantidadEncontrados, String Articulo, String Message, string Accion)
        {
            try
            {
                CLS_HistorialVerificacionArticulo69Info info = new CLS_HistorialVerificacionArticulo69Info();

                // The current time is formatted with a fixed format and parsed back under the
                // current culture, so any part of the time that format leaves out is dropped from
                // FechaVerificacion.
                string NowDateTime = System.DateTime.Now.ToString(StringLookup.wk(996439066));


                info.FechaVerificacion = Convert.ToDateTime(NowDateTime);
                info.CantidadEncontrados = CantidadEncontrados; //cantidad de RFC
                info.TotalVericacion = TotalVericacion;
                info.Message = Message;
                info.Accion = Accion;

                // A null or empty Articulo is replaced by a fixed value before it goes into the
                // filter expressions.
                if (string.IsNullOrEmpty(Articulo))
                    Articulo = StringLookup.wk(996439642);

                // The stored Articulo is a fixed value. The parameter only shapes the filters.
                info.Articulo = StringLookup.wk(996439633);

                //Obtener la cantidad de RFC del proveedor
                var CountProv = dtArticulosEHistorial.Compute(StringLookup.wk(996439624), String.Format(StringLookup.wk(996439671), Articulo));
                // Compute runs an aggregate over the rows that match a filter built from Articulo.
                // A null or DBNull result, which an aggregate over no matching rows can give,
                // counts as 0.
                if (CountProv != null && CountProv != DBNull.Value)
                    info.CantidadRFCProveedores = Convert.ToInt32(CountProv);
                else
                    info.CantidadRFCProveedores = 0;

                //Obtener la cantidad de RFC del cliente
                var CountCli = dtArticulosEHistorial.Compute(StringLookup.wk(996439624), String.Format(StringLookup.wk(996439561), Articulo));
                if (CountCli != null && CountCli != DBNull.Value)
                    info.CantidadRFCClientes = Convert.ToInt32(CountCli);
                else
                    info.CantidadRFCClientes = 0;


                //total de comprobantes del proveedor
                var CountRCProv = RelatedInvoices.Compute(StringLookup.wk(996440030), String.Format(StringLookup.wk(996439671), Articulo));
                // The same pattern over RelatedInvoices gives invoice counts and amounts for the
                // supplier filter, the client filter and a combined filter. Sums are read as
                // double and counts as int.
                if (CountRCProv != null && CountRCProv != DBNull.Value)
                    info.TotalComprobantesProveedores = Convert.ToInt32(CountRCProv);
                else
                    info.TotalComprobantesProveedores = 0;

                //Suma del monto de los comprobantes del proveedor
                var AmountRCProv = RelatedInvoices.Compute(StringLookup.wk(996440009), String.Format(StringLookup.wk(996439671), Articulo));
                if (AmountRCProv != null && AmountRCProv != DBNull.Value)
                    info.MontoTotalProveedores = Convert.ToDouble(AmountRCProv);
                else
                    info.MontoTotalProveedores = 0;

                //total de comprobantes del cliente
                var CountRCCli = RelatedInvoices.Compute(StringLookup.wk(996440030), String.Format(StringLookup.wk(996439561), Articulo));
                if (CountRCCli != null && CountRCCli != DBNull.Value)
                    info.TotalComprobantesClientes = Convert.ToInt32(CountRCCli);
                else
                    info.TotalComprobantesClientes = 0;

                //Suma del monto de los comprobantes del cliente
                var AmountRCCli = RelatedInvoices.Compute(StringLookup.wk(996440009), String.Format(StringLookup.wk(996439561), Articulo));
                if (AmountRCCli != null && AmountRCCli != DBNull.Value)
                    info.MontoTotalClientes = Convert.ToDouble(AmountRCCli);
                else
                    info.MontoTotalClientes = 0;

                //La suma del total de comprobantes relacionados del proveedor y de clientes
                var CountRTotal = RelatedInvoices.Compute(StringLookup.wk(996440030), String.Format(StringLookup.wk(996440053), Articulo));
                if (CountRTotal != null && CountRTotal != DBNull.Value)
                    info.TotalComprobantes = Convert.ToInt32(CountRTotal);
                else
                    info.TotalComprobantes = 0;


                //La suma del monto de los comprobantes relacionados del proveedor y de clientes
                var AmountRTotal = RelatedInvoices.Compute(StringLookup.wk(996440009), String.Format(StringLookup.wk(996440053), Articulo));
                if (AmountRTotal != null && AmountRTotal != DBNull.Value)
                    info.MontoTotalFacturas = Convert.ToDouble(AmountRTotal);
                else
                    info.MontoTotalFacturas = 0;

                // The filled record is saved through its own business object.
                CLS_HistorialVerificacionArticulo69BAL bal = new CLS_HistorialVerificacionArticulo69BAL();

                bal.Save(info);
            }
            catch (Exception ex)
            {
                // Any failure, including a null dtArticulosEHistorial or RelatedInvoices, is
                // wrapped in a fixed message format.
                throw new Exception(String.Format(StringLookup.wk(996440034), ex.Message));
            }
        }

        /// <summary>
        /// Obtiene la lista de RFCs en lista negra de una sucursal
        /// </summary>
        /// <param name="ConexionSucursales">cadená de conexión</param>
        /// <param name="Empresa">Razón social </param>
        /// <param name="Division">clave razón social </param>
        /// <returns>
        /// regresa tabla con la lista de RFCS encontrados
        /// </returns>
        public DataTable GetListaRFCSucursales(string ConexionSucursales, string Empresa, string Division)
        {
            // The query runs through the default DAL but uses the connection string passed in.
            // This is how the branch scan reaches each branch database.
            DataTable dt = objArticulo69DAL.GetRFCSListaNegra(ConexionSucursales, Empresa, Division);
            return dt;
        }

        /// <summary>
        /// Obtiene la lista detallada de RFCs en lista negra de una sucursal
        /// </summary>
        /// <param name="ConexionSucursales">cadená de conexión</param>
        /// <param name="Empresa">Razón social </param>
        /// <param name="Division">clave razón social </param>
        /// <returns>
        /// regresa tabla con la lista detallada de RFCS encontrados
        /// </returns>
        public DataTable GetListaRFCSucursalesDetallado(string ConexionSucursales, string Empresa, string Division)
        {
            DataTable dt = objArticulo69DAL.GetRFCSListaNegraDetallado(ConexionSucursales, Empresa, Division);
            return dt;
        }

        #endregion


        #region ", Boletinados"

        /// <summary>
        /// Obtiene la lista de proveedores y clientes
        /// </summary>
        /// <returns>DataTable con la lista de proveedores y clientes.</returns>
        public DataTable GetSuppliersAndClient()
        {
            try
            {
                // Suppliers and clients share one 69-B structure table, suppliers first, then
                // clients, and the DAL is replaced by a fresh instance before the queries.
                DataTable dtResult = CreateDefaultResultTableStructureArticulo69B();
                this.objArticulo69DAL = new CLS_Articulo69DAL();
                DataRow row;
                List<CLS_SupplierInfo> Suppliers = objArticulo69DAL.GetSuppliers();
                List<LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo> Clients = objArticulo69DAL.GetClients();

                if (Suppliers != null && Suppliers.Count > 0)
                {
                    foreach (CLS_SupplierInfo supplier in Suppliers)
                    {
                        row = dtResult.NewRow();
                        row[StringLookup.wk(996434701)] = supplier.Id;
                        row[StringLookup.wk(996434692)] = supplier.RFC;
                        row[StringLookup.wk(996434746)] = supplier.RazonSocial;
                        // Each row is tagged in the origin column with one of two fixed values,
                        // which GetSuppliersOrClient accepts as Origen.
                        row[StringLookup.wk(996436257)] = StringLookup.wk(996439439);
                        dtResult.Rows.Add(row);
                    }
                }

                if (Clients != null && Clients.Count > 0)
                {
                    foreach (LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo client in Clients)
                    {
                        row = dtResult.NewRow();
                        row[StringLookup.wk(996434701)] = client.Id;
                        row[StringLookup.wk(996434692)] = client.RFC;
                        row[StringLookup.wk(996434746)] = client.RazonSocial;
                        row[StringLookup.wk(996436257)] = StringLookup.wk(996439995);
                        dtResult.Rows.Add(row);
                    }
                }

                return dtResult;
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format(StringLookup.wk(996434728), ex.Message));
            }
        }

        /// <summary>
        /// Obtiene la lista de proveedores o de clientes según el origen
        /// </summary>
        /// <returns>DataTable con la lista de proveedores o clientes.</returns>
        public DataTable GetSuppliersOrClient(string Origen)
        {
            try
            {
                DataTable dtResult = CreateDefaultResultTableStructureArticulo69B();
                this.objArticulo69DAL = new CLS_Articulo69DAL();
                DataRow row;

                // Origen selects which list is loaded. A value that matches neither fixed origin
                // leaves both lists null and returns the empty structure.
                List<CLS_SupplierInfo> Suppliers = Origen == StringLookup.wk(996439439) ? objArticulo69DAL.GetSuppliers() : null;
                List<LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo> Clients = Origen == StringLookup.wk(996439995) ? objArticulo69DAL.GetClients() : null;

                if (Suppliers != null && Suppliers.Count > 0)
                {
                    foreach (CLS_SupplierInfo supplier in Suppliers)
                    {
                        row = dtResult.NewRow();
                        row[StringLookup.wk(996434701)] = supplier.Id;
                        row[StringLookup.wk(996434692)] = supplier.RFC;
                        row[StringLookup.wk(996434746)] = supplier.RazonSocial;
                        row[StringLookup.wk(996436257)] = StringLookup.wk(996439439);
                        dtResult.Rows.Add(row);
                    }
                }

                if (Clients != null && Clients.Count > 0)
                {
                    foreach (LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo client in Clients)
                    {
                        row = dtResult.NewRow();
                        row[StringLookup.wk(996434701)] = client.Id;
                        row[StringLookup.wk(996434692)] = client.RFC;
                        row[StringLookup.wk(996434746)] = client.RazonSocial;
                        row[StringLookup.wk(996436257)] = StringLookup.wk(996439995);
                        dtResult.Rows.Add(row);
                    }
                }

                return dtResult;
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format(StringLookup.wk(996434728), ex.Message));
            }
        }

        /// <summary>
        /// Valida en que lista aparece el RFC
        /// </summary>
        /// <param name="RFC">RFC a validar</param>
        /// <returns>nombre de entorno en el que aparece el RFC</returns>
        public string ValidarOrigenRFC(string RFC)
        {
            // ValidateRFCProveedor stores this DAL result in the origin column of its result row.
            return objArticulo69DAL.ValidarOrigenRFC(RFC);
        }
        #endregion

        /// <summary>
        /// Obtiene la lista de RFCs
        /// </summary>
        /// <param name="FHAINI">Fecha inicial para la validación</param>
        /// <param name="FHAFIN">Fecha final para la validación</param>
        /// <param name="Campo">Campo para filtrar</param>
        /// <param name="Origen">Origen del RFC para filtrar</param>
        /// <param name="ListaRFCs">Lista de RFCs para filtrar</param>
        /// <returns>DataTable con la lista de RFCs</returns>
        public DataTable GetListaRFC(string FHAINI, string FHAFIN, string Campo, string Origen, string ListaRFCs)
        {
            DataTable dt = objArticulo69DAL.GetListaRFC(FHAINI, FHAFIN, Campo, Origen, ListaRFCs);
            return dt;
        }


        /// <summary>
        /// Elimina un RFC de la lista
        /// </summary>
        /// <param name="RFC">RFC a eliminar</param>
        /// <returns>Número de registros afectados</returns>
        public int DeleteByRFC(string RFC)
        {
            // ValidateRFCProveedor calls this for RFCs the service does not report as listed.
            return objArticulo69DAL.DeleteByRFC(RFC);
        }


        #region "ListaNegra2019" 
        /// <summary>
        /// Carga información de la lista negra usando el metodo individual
        /// </summary>
        /// <param name="CallBack">call back exclusivo de la logica backgroundtask</param>
        public void LoadBlacklistIndividual(CLS_BackgroundCallBack CallBack)
        {
            // The background-task callback is passed through to the DAL unchanged.
            objArticulo69DAL.LoadBlacklistIndividual(CallBack);
        }

        #endregion


        /// <summary>
        /// Obtiene la lista de clientes y proveedores/boletinados 
        /// </summary>
        public DataTable GetBoletinados(int tipo)
        {
            try
            {
                // The tipo value goes to the DAL as given, and errors are wrapped in a fixed
                // message format.
                return objArticulo69DAL.GetBoletinados(tipo);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format(StringLookup.wk(996439980), ex.Message));
            }
        }

        /// <summary>
        /// Obtiene la lista de clientes y proveedores/boletinados 
        /// </summary>
        public DataTable GetBoletinadosRFC(string RFCS)
        {
            try
            {
                return objArticulo69DAL.GetBoletinadosRFC(RFCS);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format(StringLookup.wk(996439890), ex.Message));
            }
        }

        /// <summary>
        /// Verifica que la fecha de verificación sea distinta al día
        /// </summary>
        public bool isVerifiedToday()
        {
            try
            {
                // The DAL's answer is returned as is, and errors are wrapped in a fixed message
                // format.
                return objArticulo69DAL.isVerifiedToday();
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format(StringLookup.wk(996439925), ex.Message));
            }

        }

        public DateTime FechaActualizacion()
        {
            // Unlike the methods around it, this forwards without wrapping errors.
            return objArticulo69DAL.FechaActualizacion();
        }

        /// <summary>
        /// Elimina la lista de rfc's de la lista negra
        /// </summary>
        public int DeleteRFC()
        {
            try
            {
                // The DAL's count is returned, and errors are wrapped in a fixed message format.
                return objArticulo69DAL.DeleteRFC();
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(StringLookup.wk(996439834), ex.Message));
            }
        }

        /// <summary>
        /// Actualiza la información de la lista de RFCs, sólo nuevos estatus se marcan como verificados
        /// </summary>
        public void ActualizacionNuevosEstatus()
        {
            // Forwards to the DAL without wrapping errors.
            objArticulo69DAL.ActualizacionNuevosEstatus();
        }
        #endregion [ Methods ]

        #region Data Table Structures

        public DataTable CreateDefaultResultTableStructureRelatedInvoices()
        {
            // Twelve columns: Id, five text columns, five decimal columns and a final Boolean. Id
            // here is Int16, so it holds values from -32768 to 32767, while the Articulo 69
            // structures use Int64.
            DataTable dtResult = new DataTable(StringLookup.wk(996439813));
            dtResult.Columns.Add(StringLookup.wk(996434701), typeof(Int16));
            dtResult.Columns.Add(StringLookup.wk(996434692), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996434746), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996439853), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996439841), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996438229), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996438218), typeof(decimal));
            dtResult.Columns.Add(StringLookup.wk(996438270), typeof(decimal));
            dtResult.Columns.Add(StringLookup.wk(996438255), typeof(decimal));
            dtResult.Columns.Add(StringLookup.wk(996438175), typeof(decimal));
            dtResult.Columns.Add(StringLookup.wk(996438165), typeof(decimal));
            dtResult.Columns.Add(StringLookup.wk(996438153), typeof(Boolean));
            return dtResult;
        }

        /// <summary>
        /// Este Método crea un DataTable vacío con los campos requeridos para almacenar
        /// la lista de RFCs.
        /// </summary>
        /// <returns> Regresa un Objeto DataTable Vacío con los campos necesarios para 
        /// el proceso de validación de RFCs.</returns>
        public DataTable CreateDefaultResultTableStructureArticulo69()
        {
            // Fifteen columns. GetFieldCollectionStructure describes thirteen of them: every
            // column except the first bool column and Id.
            DataTable dtResult = new DataTable(StringLookup.wk(996434718));
            dtResult.Columns.Add(StringLookup.wk(996438199), typeof(bool));
            dtResult.Columns.Add(StringLookup.wk(996434701), typeof(Int64));
            dtResult.Columns.Add(StringLookup.wk(996434692), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996434746), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996437856), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996437811), typeof(bool));
            dtResult.Columns.Add(StringLookup.wk(996435985), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996436123), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996436109), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996434924), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996436043), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996438186), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996438102), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996438136), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996436257), typeof(String));
            return dtResult;
        }

        /// <summary>
        /// Este Método crea un DataTable vacío con los campos requeridos para almacenar
        /// la lista de RFCs.
        /// </summary>
        /// <returns> Regresa un Objeto DataTable Vacío con los campos necesarios para 
        /// el proceso de validación de RFCs.</returns>
        public DataTable CreateDefaultResultTableStructureArticulo69B()
        {
            // Twenty-one columns: the Articulo 69 columns without Message, Persona and the two
            // dates that ValidateRFCProveedor writes, plus ten other text columns.
            DataTable dtResult = new DataTable(StringLookup.wk(996434718));
            dtResult.Columns.Add(StringLookup.wk(996438199), typeof(bool));
            dtResult.Columns.Add(StringLookup.wk(996434701), typeof(Int64));
            dtResult.Columns.Add(StringLookup.wk(996434692), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996434746), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996437856), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996438047), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996438025), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996438067), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996438492), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996438471), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996438512), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996438425), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996438462), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996438435), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996438346), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996438186), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996438102), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996438136), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996437811), typeof(bool));
            dtResult.Columns.Add(StringLookup.wk(996435985), typeof(String));
            dtResult.Columns.Add(StringLookup.wk(996436257), typeof(String));
            return dtResult;
        }

        #endregion

        #region [Template Configuration]

        public LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection GetFieldCollectionStructure()
        {
            // Builds thirteen field descriptions laid out in one column: X stays 5, Y steps by 20
            // from 20 to 260, each field is 112 wide and sits in section 'E'.
            LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection fieldCollection = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection();
            CLS_Template_Fields item = new CLS_Template_Fields();

            item = new CLS_Template_Fields();
            item.Coord_X = 5;
            item.Coord_Y = 20;
            item.Description = StringLookup.wk(996434692);
            item.Documentation = String.Empty;
            item.FieldName = StringLookup.wk(996434692);
            // Three fixed type values are used: one for text fields, one only for the IsArticulo69
            // flag, and one shared by the two date columns and the three columns that follow them.
            item.FieldType = StringLookup.wk(996438385);
            // Length values: 50 for RFC and type, 1000 for the name, 2 for the flag and Persona,
            // 500 for status, 8000 for Message, and 100 for the rest.
            item.Length = 50;
            item.Width = 112;
            item.SectionType = 'E';
            item.TabIndex = 1;
            fieldCollection.Add(item);

            item = new CLS_Template_Fields();
            item.Coord_X = 5;
            item.Coord_Y = 40;
            item.Description = StringLookup.wk(996434746);
            item.Documentation = String.Empty;
            item.FieldName = StringLookup.wk(996434746);
            item.FieldType = StringLookup.wk(996438385);
            item.Length = 1000;
            item.Width = 112;
            item.SectionType = 'E';
            item.TabIndex = 2;
            fieldCollection.Add(item);

            item = new CLS_Template_Fields();
            item.Coord_X = 5;
            item.Coord_Y = 60;
            item.Description = StringLookup.wk(996437811);
            item.Documentation = String.Empty;
            item.FieldName = StringLookup.wk(996437811);
            item.FieldType = StringLookup.wk(996438373);
            item.Length = 2;
            item.Width = 112;
            item.SectionType = 'E';
            item.TabIndex = 3;
            fieldCollection.Add(item);

            item = new CLS_Template_Fields();
            item.Coord_X = 5;
            item.Coord_Y = 80;
            item.Description = StringLookup.wk(996437856);
            item.Documentation = String.Empty;
            item.FieldName = StringLookup.wk(996437856);
            item.FieldType = StringLookup.wk(996438385);
            item.Length = 50;
            item.Width = 112;
            item.SectionType = 'E';
            item.TabIndex = 4;
            fieldCollection.Add(item);

            item = new CLS_Template_Fields();
            item.Coord_X = 5;
            item.Coord_Y = 100;
            item.Description = StringLookup.wk(996435985);
            item.Documentation = String.Empty;
            item.FieldName = StringLookup.wk(996435985);
            item.FieldType = StringLookup.wk(996438385);
            item.Length = 500;
            item.Width = 112;
            item.SectionType = 'E';
            // TabIndex runs 1, 2, 3, 4 and then 15 to 20, with four fields sharing 19.
            item.TabIndex = 15;
            fieldCollection.Add(item);


            item = new CLS_Template_Fields();
            item.Coord_X = 5;
            item.Coord_Y = 120;
            item.Description = StringLookup.wk(996436123);
            item.Documentation = String.Empty;
            item.FieldName = StringLookup.wk(996436123);
            item.FieldType = StringLookup.wk(996438385);
            item.Length = 8000;
            item.Width = 112;
            item.SectionType = 'E';
            item.TabIndex = 16;
            fieldCollection.Add(item);

            item = new CLS_Template_Fields();
            item.Coord_X = 5;
            item.Coord_Y = 140;
            item.Description = StringLookup.wk(996436109);
            item.Documentation = String.Empty;
            item.FieldName = StringLookup.wk(996436109);
            item.FieldType = StringLookup.wk(996438385);
            item.Length = 2;
            item.Width = 112;
            item.SectionType = 'E';
            item.TabIndex = 17;
            fieldCollection.Add(item);

            item = new CLS_Template_Fields();
            item.Coord_X = 5;
            item.Coord_Y = 160;
            item.Description = StringLookup.wk(996434924);
            item.Documentation = String.Empty;
            item.FieldName = StringLookup.wk(996434924);
            item.FieldType = StringLookup.wk(996438298);
            item.Length = 100;
            item.Width = 112;
            item.SectionType = 'E';
            item.TabIndex = 18;
            fieldCollection.Add(item);

            item = new CLS_Template_Fields();
            item.Coord_X = 5;
            item.Coord_Y = 180;
            item.Description = StringLookup.wk(996436043);
            item.Documentation = String.Empty;
            item.FieldName = StringLookup.wk(996436043);
            item.FieldType = StringLookup.wk(996438298);
            item.Length = 100;
            item.Width = 112;
            item.SectionType = 'E';
            item.TabIndex = 19;
            fieldCollection.Add(item);


            item = new CLS_Template_Fields();
            item.Coord_X = 5;
            item.Coord_Y = 200;
            item.Description = StringLookup.wk(996438186);
            item.Documentation = String.Empty;
            item.FieldName = StringLookup.wk(996438186);
            item.FieldType = StringLookup.wk(996438298);
            item.Length = 100;
            item.Width = 112;
            item.SectionType = 'E';
            item.TabIndex = 19;
            fieldCollection.Add(item);

            item = new CLS_Template_Fields();
            item.Coord_X = 5;
            item.Coord_Y = 220;
            item.Description = StringLookup.wk(996438102);
            item.Documentation = String.Empty;
            item.FieldName = StringLookup.wk(996438102);
            item.FieldType = StringLookup.wk(996438298);
            item.Length = 100;
            item.Width = 112;
            item.SectionType = 'E';
            item.TabIndex = 19;
            fieldCollection.Add(item);


            item = new CLS_Template_Fields();
            item.Coord_X = 5;
            item.Coord_Y = 240;
            item.Description = StringLookup.wk(996438136);
            item.Documentation = String.Empty;
            item.FieldName = StringLookup.wk(996438136);
            item.FieldType = StringLookup.wk(996438298);
            item.Length = 100;
            item.Width = 112;
            item.SectionType = 'E';
            item.TabIndex = 19;
            fieldCollection.Add(item);


            item = new CLS_Template_Fields();
            item.Coord_X = 5;
            item.Coord_Y = 260;
            item.Description = StringLookup.wk(996436257);
            item.Documentation = String.Empty;
            item.FieldName = StringLookup.wk(996436257);
            item.FieldType = StringLookup.wk(996438385);
            item.Length = 100;
            item.Width = 112;
            item.SectionType = 'E';
            item.TabIndex = 20;
            fieldCollection.Add(item);

            return fieldCollection;
        }

        public CLS_BookStructure GetBookStructure(String AssemblyName)
        {
            // Book name, description, header table name and template description come from fixed
            // values. Folios start at 1, and the book starts in Borrador status.
            String ActualTemplateVersion = StringLookup.wk(996438286);

            CLS_BookInfo objBook = new CLS_BookInfo();
            objBook.ActualFolio = 1;
            objBook.InitialFolio = 1;
            // GLOBAL.gUsuario must be set before this call, because its Login becomes LastUser.
            objBook.LastUser = GLOBAL.gUsuario.Login;
            objBook.Name = StringLookup.wk(996438741);
            objBook.Description = StringLookup.wk(996438721);
            objBook.HeaderTableName = StringLookup.wk(996438741);
            objBook.Status = CLS_BookInfo.eStatus.Borrador;

            CLS_Template objTemplate = new CLS_Template();
            objTemplate.Description = StringLookup.wk(996438741);
            objTemplate.Version = StringLookup.wk(996438673);
            objTemplate.Fields = GetFieldCollectionStructure();

            // The structure bundles the assembly name, the book, the version and the template
            // carrying the fields above.
            return new CLS_BookStructure(AssemblyName, objBook, ActualTemplateVersion, objTemplate);
        }
        #endregion [ Template Configuration ]


        #region " Email Template2 "
        /// <summary>
        /// Nested only to hold the template-name constant.
        /// </summary>
        public struct EmailTemplateNames
        {
            public const String EnvioCorreoListaNegra = "EnvioCorreoArt69";
        }

        /// <summary>
        /// Obtiene el cuerpo del correo de notificación de la lista negra
        /// </summary>
        public string GetBodyArticulo69()
        {
            // The opening text is the same one GetPlantillaArticulo69 uses, followed by a blank
            // line and two fixed lines, with no per-RFC data. Both template methods store this as
            // their body.
            StringBuilder InvoicesList = new StringBuilder(StringLookup.wk(996437226));

            InvoicesList.AppendLine();

            InvoicesList.AppendLine(StringLookup.wk(996438659));
            InvoicesList.AppendLine(StringLookup.wk(996438605));

            return InvoicesList.ToString();
        }

        /// <summary>
        /// Obtiene la plantilla para envio de correo
        /// </summary>
        public string GetBodyPlantillaArticulo69(DataTable dt)
        {
            try
            {
                StringBuilder InvoicesList = new StringBuilder();
                // A null or empty table gives a single fixed line. Otherwise the header block and
                // one block per row are produced as in GetPlantillaArticulo69, without the opening
                // text and the count line.
                if (dt != null && dt.Rows.Count > 0)
                {
                    InvoicesList.AppendLine(StringLookup.wk(996437096));
                    InvoicesList.AppendLine(StringLookup.wk(996437027));
                    InvoicesList.AppendLine(StringLookup.wk(996437444));
                    InvoicesList.AppendLine(StringLookup.wk(996437392));
                    InvoicesList.AppendLine(StringLookup.wk(996437414));
                    InvoicesList.AppendLine(StringLookup.wk(996437363));
                    InvoicesList.AppendLine(StringLookup.wk(996437256));
                    InvoicesList.AppendLine(StringLookup.wk(996437724));
                    InvoicesList.AppendLine(StringLookup.wk(996437742));
                    InvoicesList.AppendLine(StringLookup.wk(996437689));
                    InvoicesList.AppendLine(StringLookup.wk(996437573));
                    InvoicesList.AppendLine(StringLookup.wk(996437517));
                    InvoicesList.AppendLine(StringLookup.wk(996437970));

                    foreach (DataRow row in dt.Rows)
                    {
                        InvoicesList.AppendLine(StringLookup.wk(996437956));
                        InvoicesList.AppendLine(String.Format(StringLookup.wk(996438007), row[StringLookup.wk(996434701)].ToString()));
                        InvoicesList.AppendLine(String.Format(StringLookup.wk(996437897), row[StringLookup.wk(996434692)].ToString()));
                        InvoicesList.AppendLine(String.Format(StringLookup.wk(996437926), row[StringLookup.wk(996434746)].ToString()));
                        InvoicesList.AppendLine(String.Format(StringLookup.wk(996437827), row[StringLookup.wk(996437856)].ToString()));
                        InvoicesList.AppendLine(String.Format(StringLookup.wk(996437781), (row[StringLookup.wk(996437811)].ToString() == StringLookup.wk(996437792) ? StringLookup.wk(996436173) : StringLookup.wk(996436181))));
                        InvoicesList.AppendLine(String.Format(StringLookup.wk(996436222), row[StringLookup.wk(996436123)].ToString()));
                        InvoicesList.AppendLine(String.Format(StringLookup.wk(996436222), row[StringLookup.wk(996436109)].ToString()));
                        InvoicesList.AppendLine(String.Format(StringLookup.wk(996436222), (String.IsNullOrEmpty(row[StringLookup.wk(996434924)].ToString()) ? String.Empty : Convert.ToDateTime(row[StringLookup.wk(996434924)]).ToString(StringLookup.wk(996436159)))));
                        InvoicesList.AppendLine(String.Format(StringLookup.wk(996436142), (String.IsNullOrEmpty(row[StringLookup.wk(996436043)].ToString()) ? String.Empty : Convert.ToDateTime(row[StringLookup.wk(996436043)]).ToString(StringLookup.wk(996436159)))));
                        InvoicesList.AppendLine(String.Format(StringLookup.wk(996436084), row[StringLookup.wk(996435985)].ToString()));
                        InvoicesList.AppendLine(StringLookup.wk(996437970));
                    }
                    InvoicesList.AppendLine(StringLookup.wk(996436022));
                    InvoicesList.AppendLine(StringLookup.wk(996436007));
                }
                else
                {
                    // This is the only text returned for a null or empty table.
                    InvoicesList.AppendLine(StringLookup.wk(996438649));
                }
                return InvoicesList.ToString();
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format(StringLookup.wk(996438580), ex.Message));
            }

        }

        /// <summary>
        /// Crea la plantilla parael envio de correo de la lista negra (articulo69)
        /// </summary>
        public int GetOrCreateTemplateArticulo69()
        {
            try
            {
                CLS_CompaniaBAL companiaBAL = new CLS_CompaniaBAL();

                // Returns 0 without touching templates when no company is found. Otherwise the
                // return value is whatever the template Save returns.
                if (companiaBAL.GetCompaniaInfo() == null)
                    return 0;

                CLS_ClientConfiguration clientConfiguration = new CLS_ClientConfiguration();
                CLS_EstuderConfigurationInfo objEstuderConfigInfo = clientConfiguration.GetConfig();

                CLS_EmailTemplate emailTemplateBAL = new CLS_EmailTemplate();
                CLS_EmailTemplateInfo CLS_EmailTemplateInfo = emailTemplateBAL.GetEmailTemplate(StringLookup.wk(996438998));

                //Si el correo no existe se crea la plantilla de correo
                if (CLS_EmailTemplateInfo == null)
                {
                    CLS_EmailTemplateInfo = new CLS_EmailTemplateInfo();

                    CLS_EmailTemplateInfo.Name = StringLookup.wk(996438998);

                    CLS_EmailTemplateInfo.DisplayName = StringLookup.wk(996439021);

                    CLS_EmailTemplateInfo.Body = GetBodyArticulo69();

                    CLS_EmailTemplateInfo.EmailSender = StringLookup.wk(996438939);
                    // The fixed sender is replaced by SmtpLogin when SmtpLogin is set and differs
                    // from it. A null configuration makes this line throw, and the error is
                    // wrapped below.
                    if (!String.IsNullOrEmpty(objEstuderConfigInfo.SmtpLogin) && objEstuderConfigInfo.SmtpLogin != StringLookup.wk(996438939))
                    {
                        CLS_EmailTemplateInfo.EmailSender = objEstuderConfigInfo.SmtpLogin;
                    }

                    CLS_EmailTemplateInfo.Subject = StringLookup.wk(996438912);
                }
                else
                {
                    // An existing template keeps its name, sender and subject, but its body is
                    // reset to GetBodyArticulo69 on every call, so edits to the body are
                    // overwritten.
                    CLS_EmailTemplateInfo.Body = GetBodyArticulo69();
                }

                return emailTemplateBAL.Save(CLS_EmailTemplateInfo);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(StringLookup.wk(996438859), ex.Message));
            }
        }
        /// <summary>
        /// Same steps as GetOrCreateTemplateArticulo69 with a different template name and subject.
        /// Display name, sender rule, body and error format are shared.
        /// </summary>
        public int GetOrCreateTemplateArticulo69Incidencias()
        {
            try
            {
                CLS_CompaniaBAL companiaBAL = new CLS_CompaniaBAL();

                if (companiaBAL.GetCompaniaInfo() == null)
                    return 0;

                CLS_ClientConfiguration clientConfiguration = new CLS_ClientConfiguration();
                CLS_EstuderConfigurationInfo objEstuderConfigInfo = clientConfiguration.GetConfig();

                CLS_EmailTemplate emailTemplateBAL = new CLS_EmailTemplate();
                CLS_EmailTemplateInfo CLS_EmailTemplateInfo = emailTemplateBAL.GetEmailTemplate(StringLookup.wk(996438893));

                //Si el correo no existe se crea la plantilla de correo
                if (CLS_EmailTemplateInfo == null)
                {
                    CLS_EmailTemplateInfo = new CLS_EmailTemplateInfo();

                    CLS_EmailTemplateInfo.Name = StringLookup.wk(996438893);

                    CLS_EmailTemplateInfo.DisplayName = StringLookup.wk(996439021);

                    CLS_EmailTemplateInfo.Body = GetBodyArticulo69();

                    CLS_EmailTemplateInfo.EmailSender = StringLookup.wk(996438939);
                    if (!String.IsNullOrEmpty(objEstuderConfigInfo.SmtpLogin) && objEstuderConfigInfo.SmtpLogin != StringLookup.wk(996438939))
                    {
                        CLS_EmailTemplateInfo.EmailSender = objEstuderConfigInfo.SmtpLogin;
                    }

                    CLS_EmailTemplateInfo.Subject = StringLookup.wk(996438837);
                }
                else
                {
                    CLS_EmailTemplateInfo.Body = GetBodyArticulo69();
                }

                return emailTemplateBAL.Save(CLS_EmailTemplateInfo);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(StringLookup.wk(996438859), ex.Message));
            }
        }
        #endregion

    }
}
