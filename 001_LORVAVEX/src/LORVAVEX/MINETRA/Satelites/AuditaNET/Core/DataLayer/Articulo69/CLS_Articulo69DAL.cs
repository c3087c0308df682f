using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69;
using LORVAVEX.PROCNASA.BackgroundTask;
using LORVAVEX.PROCNASA;
using ClientInfo = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Articulo69
{
    /// <summary>
    /// Acceso a datos de la lista de RFC en el artículo 69 / 69-B (book RFCArticulo69) y de los comprobantes
    /// de la maestra del SAT (book gMaestraSAT) que se relacionan con ellos.
    /// </summary>
    public class CLS_Articulo69DAL
    {
        #region Constructores

        public const string BookName = "RFCArticulo69";
        public const string BookMaestra = "gMaestraSAT";
        public const string OrigenProveedor = "Proveedor";
        public const string OrigenCliente = "Cliente";

        public CLS_Articulo69DAL()
        {
            if (!string.IsNullOrEmpty(GLOBAL.CONFIG.SystemConnectionString))
            {
                ConnectionString = GLOBAL.CONFIG.SystemConnectionString;
            }
        }

        #endregion

        #region Propiedades

        public string ConnectionString { get; set; }

        private string TableName
        {
            get { return GetTable(BookName); }
        }

        private string TableMaestra
        {
            get { return GetTable(BookMaestra); }
        }

        #endregion

        #region Entidad

        public CLS_Articulo69Info GetEntityObject(DataRow row)
        {
            if (row == null)
            {
                return null;
            }

            return new CLS_Articulo69Info
            {
                Id = ToInt(row, CLS_Articulo69Info.FielNames.Id),
                RFC = ToText(row, CLS_Articulo69Info.FielNames.RFC),
                RazonSocial = ToText(row, CLS_Articulo69Info.FielNames.RazonSocial),
                IsArticulo69 = ToText(row, CLS_Articulo69Info.FielNames.IsArticulo69) == "1" || ToText(row, CLS_Articulo69Info.FielNames.IsArticulo69).Equals("true", StringComparison.OrdinalIgnoreCase),
                Tipo = ToText(row, CLS_Articulo69Info.FielNames.Tipo),
                Message = ToText(row, CLS_Articulo69Info.FielNames.Message),
                Persona = ToText(row, CLS_Articulo69Info.FielNames.Persona),
                FechaInicial = ToDate(row, CLS_Articulo69Info.FielNames.FechaInicial),
                FechaPublicacion = ToDate(row, CLS_Articulo69Info.FielNames.FechaPublicacion),
                FechaListaSAT = ToDate(row, CLS_Articulo69Info.FielNames.FechaListaSAT),
                FechaActualizacionLista = ToDate(row, CLS_Articulo69Info.FielNames.FechaActualizacionLista),
                FechaValidacionRFC = ToDate(row, CLS_Articulo69Info.FielNames.FechaValidacionRFC),
                EstatusInvestigacion = ToText(row, CLS_Articulo69Info.FielNames.EstatusInvestigacion),
                Origen = ToText(row, CLS_Articulo69Info.FielNames.Origen)
            };
        }

        public CLS_Articulo69Info GetEntityObject(int id)
        {
            DataTable dt = Query(string.Format("SELECT * FROM {0} WHERE {1} = @id", TableName, CLS_Articulo69Info.FielNames.Id), new SqlParameter("@id", id));
            return dt.Rows.Count > 0 ? GetEntityObject(dt.Rows[0]) : null;
        }

        public int Insert(CLS_Articulo69Info Articulo69Info)
        {
            return Functions.InsertinBook(BookName, GetFieldValues(Articulo69Info), null, ConnectionString);
        }

        public int Insert(DataRow Dr)
        {
            return Insert(GetEntityObject(Dr));
        }

        public int Update(CLS_Articulo69Info Articulo69Info)
        {
            return Functions.UpdateinBook(BookName, GetFieldValues(Articulo69Info), null, Articulo69Info.Id, ConnectionString);
        }

        public int Update(DataRow nRow)
        {
            return Update(GetEntityObject(nRow));
        }

        private List<CLS_FieldValues> GetFieldValues(CLS_Articulo69Info Info)
        {
            return new List<CLS_FieldValues>
            {
                new CLS_FieldValues(CLS_Articulo69Info.FielNames.RFC, Info.RFC, ModEnums.FieldType.Text),
                new CLS_FieldValues(CLS_Articulo69Info.FielNames.RazonSocial, Info.RazonSocial, ModEnums.FieldType.Text),
                new CLS_FieldValues(CLS_Articulo69Info.FielNames.IsArticulo69, Info.IsArticulo69 ? "1" : "0", ModEnums.FieldType.Decimal),
                new CLS_FieldValues(CLS_Articulo69Info.FielNames.Tipo, Info.Tipo, ModEnums.FieldType.Text),
                new CLS_FieldValues(CLS_Articulo69Info.FielNames.Message, Info.Message, ModEnums.FieldType.Text),
                new CLS_FieldValues(CLS_Articulo69Info.FielNames.Persona, Info.Persona, ModEnums.FieldType.Text),
                new CLS_FieldValues(CLS_Articulo69Info.FielNames.FechaInicial, Info.FechaInicial.ToString("yyyy-MM-dd"), ModEnums.FieldType.Date),
                new CLS_FieldValues(CLS_Articulo69Info.FielNames.FechaPublicacion, Info.FechaPublicacion.ToString("yyyy-MM-dd"), ModEnums.FieldType.Date),
                new CLS_FieldValues(CLS_Articulo69Info.FielNames.FechaListaSAT, Info.FechaListaSAT.ToString("yyyy-MM-dd"), ModEnums.FieldType.Date),
                new CLS_FieldValues(CLS_Articulo69Info.FielNames.FechaActualizacionLista, Info.FechaActualizacionLista.ToString("yyyy-MM-dd"), ModEnums.FieldType.Date),
                new CLS_FieldValues(CLS_Articulo69Info.FielNames.FechaValidacionRFC, Info.FechaValidacionRFC.ToString("yyyy-MM-dd"), ModEnums.FieldType.Date),
                new CLS_FieldValues(CLS_Articulo69Info.FielNames.EstatusInvestigacion, Info.EstatusInvestigacion, ModEnums.FieldType.Text),
                new CLS_FieldValues(CLS_Articulo69Info.FielNames.Origen, Info.Origen, ModEnums.FieldType.Text)
            };
        }

        #endregion

        #region Proveedores y clientes

        /// <summary>
        /// Proveedores: emisores de los comprobantes recibidos por la empresa.
        /// </summary>
        public List<CLS_SupplierInfo> GetSuppliers()
        {
            int id = 0;
            return Query(string.Format("SELECT RFCEmisorSAT AS RFC, MAX(RazonSocialEmisorSAT) AS RazonSocial FROM {0} WHERE RFCReceptorSAT = @rfc GROUP BY RFCEmisorSAT ORDER BY RFCEmisorSAT", TableMaestra), new SqlParameter("@rfc", GetCompanyRFC()))
                .Rows.Cast<DataRow>().Select(r => new CLS_SupplierInfo { Id = ++id, RFC = r["RFC"].ToString(), RazonSocial = r["RazonSocial"].ToString() }).ToList();
        }

        /// <summary>
        /// Clientes: receptores de los comprobantes emitidos por la empresa.
        /// </summary>
        public List<ClientInfo> GetClients()
        {
            int id = 0;
            return Query(string.Format("SELECT RFCReceptorSAT AS RFC, MAX(RazonSocialReceptorSAT) AS RazonSocial FROM {0} WHERE RFCEmisorSAT = @rfc GROUP BY RFCReceptorSAT ORDER BY RFCReceptorSAT", TableMaestra), new SqlParameter("@rfc", GetCompanyRFC()))
                .Rows.Cast<DataRow>().Select(r => new ClientInfo { Id = ++id, RFC = r["RFC"].ToString(), RazonSocial = r["RazonSocial"].ToString() }).ToList();
        }

        /// <summary>
        /// Indica si el RFC es proveedor, cliente o ambos de la empresa.
        /// </summary>
        public string ValidarOrigenRFC(string RFC)
        {
            string rfcEmpresa = GetCompanyRFC();
            DataTable dt = Query(string.Format("SELECT SUM(CASE WHEN RFCEmisorSAT = @rfc AND RFCReceptorSAT = @empresa THEN 1 ELSE 0 END) AS Proveedor, SUM(CASE WHEN RFCReceptorSAT = @rfc AND RFCEmisorSAT = @empresa THEN 1 ELSE 0 END) AS Cliente FROM {0}", TableMaestra),
                new SqlParameter("@rfc", RFC ?? string.Empty), new SqlParameter("@empresa", rfcEmpresa));
            bool proveedor = dt.Rows.Count > 0 && ToInt(dt.Rows[0], "Proveedor") > 0;
            bool cliente = dt.Rows.Count > 0 && ToInt(dt.Rows[0], "Cliente") > 0;
            return proveedor && cliente ? OrigenProveedor + "/" + OrigenCliente : proveedor ? OrigenProveedor : cliente ? OrigenCliente : string.Empty;
        }

        #endregion

        #region Comprobantes relacionados

        public DataTable GetRelatedInvoices()
        {
            return Query(string.Format("SELECT M.* FROM {0} M INNER JOIN {1} A ON A.RFC IN (M.RFCEmisorSAT, M.RFCReceptorSAT) WHERE A.{2} = 1", TableMaestra, TableName, CLS_Articulo69Info.FielNames.IsArticulo69));
        }

        public DataTable GetRelatedInvoicesByRFC(string RFC)
        {
            return Query(string.Format("SELECT M.* FROM {0} M WHERE @rfc IN (M.RFCEmisorSAT, M.RFCReceptorSAT)", TableMaestra), new SqlParameter("@rfc", RFC ?? string.Empty));
        }

        /// <summary>
        /// Comprobantes relacionados con los RFC de la lista; con Origin distinto de 0 sólo los de ese origen
        /// (1 proveedores, 2 clientes), con CurrentArticle distinto de 0 sólo ese registro, y con JustNew sólo los validados hoy.
        /// </summary>
        public DataTable GetRelatedInvoicesCallBack(int CurrentArticle, int Origin, bool JustNew)
        {
            string rfcEmpresa = GetCompanyRFC();
            string join = Origin == 1 ? "A.RFC = M.RFCEmisorSAT AND M.RFCReceptorSAT = @empresa" : Origin == 2 ? "A.RFC = M.RFCReceptorSAT AND M.RFCEmisorSAT = @empresa" : "A.RFC IN (M.RFCEmisorSAT, M.RFCReceptorSAT)";
            return Query(string.Format("SELECT A.{2} AS IdRFC, A.RFC AS RFCLista, A.{3}, M.* FROM {0} M INNER JOIN {1} A ON {4} WHERE A.{5} = 1 AND (@id = 0 OR A.{2} = @id) AND (@nuevos = 0 OR CAST(A.{6} AS DATE) = CAST(GETDATE() AS DATE))",
                TableMaestra, TableName, CLS_Articulo69Info.FielNames.Id, CLS_Articulo69Info.FielNames.Tipo, join, CLS_Articulo69Info.FielNames.IsArticulo69, CLS_Articulo69Info.FielNames.FechaValidacionRFC),
                new SqlParameter("@empresa", rfcEmpresa), new SqlParameter("@id", CurrentArticle), new SqlParameter("@nuevos", JustNew ? 1 : 0));
        }

        #endregion

        #region Lista de RFC

        public DataTable GetListaRFC()
        {
            return Query(string.Format("SELECT * FROM {0} WHERE {1} = 1 ORDER BY RFC", TableName, CLS_Articulo69Info.FielNames.IsArticulo69));
        }

        public DataTable GetLista_RFC()
        {
            return Query(string.Format("SELECT * FROM {0} ORDER BY RFC", TableName));
        }

        public DataTable GetListaRFC2(bool JustNew)
        {
            return Query(string.Format("SELECT * FROM {0} WHERE {1} = 1 AND (@nuevos = 0 OR CAST({2} AS DATE) = CAST(GETDATE() AS DATE)) ORDER BY RFC", TableName, CLS_Articulo69Info.FielNames.IsArticulo69, CLS_Articulo69Info.FielNames.FechaValidacionRFC),
                new SqlParameter("@nuevos", JustNew ? 1 : 0));
        }

        public DataTable GetListaRFC(string FHAINI, string FHAFIN, string Campo, string Origen)
        {
            return GetListaRFC(FHAINI, FHAFIN, Campo, Origen, string.Empty);
        }

        /// <summary>
        /// Lista de RFC cuya fecha (Campo) cae en el periodo, del origen dado (vacío: todos) y, si se dan, de los RFC de la lista (separados por coma).
        /// </summary>
        public DataTable GetListaRFC(string FHAINI, string FHAFIN, string Campo, string Origen, string ListaRFCs)
        {
            string[] campos = { CLS_Articulo69Info.FielNames.FechaInicial, CLS_Articulo69Info.FielNames.FechaPublicacion, CLS_Articulo69Info.FielNames.FechaListaSAT,
                                CLS_Articulo69Info.FielNames.FechaActualizacionLista, CLS_Articulo69Info.FielNames.FechaValidacionRFC };
            string campo = campos.FirstOrDefault(c => c.Equals(Campo, StringComparison.OrdinalIgnoreCase)) ?? CLS_Articulo69Info.FielNames.FechaValidacionRFC;
            List<SqlParameter> parameters = new List<SqlParameter> { new SqlParameter("@ini", FHAINI ?? string.Empty), new SqlParameter("@fin", FHAFIN ?? string.Empty), new SqlParameter("@origen", Origen ?? string.Empty) };
            string filtroRFC = InList("RFC", ListaRFCs, "@rfc", parameters);
            return Query(string.Format("SELECT * FROM {0} WHERE CAST({1} AS DATE) BETWEEN @ini AND @fin AND (@origen = '' OR {2} LIKE '%' + @origen + '%'){3} ORDER BY RFC",
                TableName, campo, CLS_Articulo69Info.FielNames.Origen, filtroRFC.Length > 0 ? " AND " + filtroRFC : string.Empty), parameters.ToArray());
        }

        public DataTable GetListaRFC(string ListaRFCs)
        {
            List<SqlParameter> parameters = new List<SqlParameter>();
            string filtro = InList("RFC", ListaRFCs, "@rfc", parameters);
            return filtro.Length == 0 ? Query(string.Format("SELECT * FROM {0} WHERE 1 = 0", TableName)) : Query(string.Format("SELECT * FROM {0} WHERE {1} ORDER BY RFC", TableName, filtro), parameters.ToArray());
        }

        public DataTable GetListaRFCById(string ListaRFCs)
        {
            List<SqlParameter> parameters = new List<SqlParameter>();
            string filtro = InList(CLS_Articulo69Info.FielNames.Id, ListaRFCs, "@id", parameters);
            return filtro.Length == 0 ? Query(string.Format("SELECT * FROM {0} WHERE 1 = 0", TableName)) : Query(string.Format("SELECT * FROM {0} WHERE {1} ORDER BY RFC", TableName, filtro), parameters.ToArray());
        }

        public DataTable GetLista_RFCHistorialEstatus()
        {
            return Query(string.Format("SELECT RFC, {1} AS Estado, {2} AS Tipo, {3} AS Fecha, {4} AS Origen FROM {0} WHERE {5} = 1",
                TableName, CLS_Articulo69Info.FielNames.EstatusInvestigacion, CLS_Articulo69Info.FielNames.Tipo, CLS_Articulo69Info.FielNames.FechaValidacionRFC,
                CLS_Articulo69Info.FielNames.Origen, CLS_Articulo69Info.FielNames.IsArticulo69));
        }

        /// <summary>
        /// Lista negra de las sucursales: los RFC de la lista que son proveedores o clientes en la base de la sucursal.
        /// </summary>
        public DataTable GetRFCSListaNegra(string ConexionSucursales, string Empresa, string Division)
        {
            DataTable dt = GetRFCSListaNegraDetallado(ConexionSucursales, Empresa, Division);
            return dt.DefaultView.ToTable(true, "Empresa", "Division", "RFC", "RazonSocial", "Tipo");
        }

        public DataTable GetRFCSListaNegraDetallado(string ConexionSucursales, string Empresa, string Division)
        {
            DataTable lista = GetListaRFC();
            DataTable result = new DataTable();
            foreach (string column in new[] { "Empresa", "Division", "RFC", "RazonSocial", "Tipo", "UUID", "Fecha", "Total" })
            {
                result.Columns.Add(column);
            }

            string maestra = GetTable(BookMaestra, ConexionSucursales);
            if (string.IsNullOrEmpty(maestra))
            {
                return result;
            }

            foreach (DataRow rfc in lista.Rows)
            {
                foreach (DataRow cfdi in Query(string.Format("SELECT UUIDSAT AS UUID, FechaFacturacionSAT AS Fecha, TotalSAT AS Total FROM {0} WHERE @rfc IN (RFCEmisorSAT, RFCReceptorSAT)", maestra), ConexionSucursales, new SqlParameter("@rfc", rfc["RFC"].ToString())).Rows)
                {
                    result.Rows.Add(Empresa, Division, rfc["RFC"], rfc[CLS_Articulo69Info.FielNames.RazonSocial], rfc[CLS_Articulo69Info.FielNames.Tipo], cfdi["UUID"], cfdi["Fecha"], cfdi["Total"]);
                }
            }

            return result;
        }

        public DataTable GetBoletinados(int tipo)
        {
            return Query(string.Format("SELECT * FROM {0} WHERE {1} = 1 AND (@tipo = 0 OR {2} = @origen) ORDER BY RFC", TableName, CLS_Articulo69Info.FielNames.IsArticulo69, CLS_Articulo69Info.FielNames.Origen),
                new SqlParameter("@tipo", tipo), new SqlParameter("@origen", tipo == 2 ? OrigenCliente : OrigenProveedor));
        }

        public DataTable GetBoletinadosRFC(string RFCS)
        {
            List<SqlParameter> parameters = new List<SqlParameter>();
            string filtro = InList("RFC", RFCS, "@rfc", parameters);
            return Query(string.Format("SELECT * FROM {0} WHERE {1} = 1{2} ORDER BY RFC", TableName, CLS_Articulo69Info.FielNames.IsArticulo69, filtro.Length > 0 ? " AND " + filtro : " AND 1 = 0"), parameters.ToArray());
        }

        #endregion

        #region Validación y estatus

        /// <summary>
        /// Registra el RFC encontrado en la lista (o actualiza su fecha de validación) y devuelve su identificador.
        /// </summary>
        public int ValidarRFC(string RFC, string Tipo)
        {
            return ValidarRFC(RFC, Tipo, DateTime.MinValue);
        }

        public int ValidarRFC(string RFC, string Tipo, DateTime FechaInicial)
        {
            DataTable dt = Query(string.Format("SELECT * FROM {0} WHERE RFC = @rfc", TableName), new SqlParameter("@rfc", RFC ?? string.Empty));
            CLS_Articulo69Info info = dt.Rows.Count > 0 ? GetEntityObject(dt.Rows[0]) : new CLS_Articulo69Info { RFC = RFC, Origen = ValidarOrigenRFC(RFC) };
            info.Tipo = Tipo;
            info.IsArticulo69 = true;
            info.FechaValidacionRFC = DateTime.Now;
            if (FechaInicial > DateTime.MinValue)
            {
                info.FechaInicial = FechaInicial;
            }

            if (info.Id > 0)
            {
                Update(info);
                return info.Id;
            }

            return Insert(info);
        }

        public int CambiarEstatusInvestigacion(String ListaID, String Estatus)
        {
            List<SqlParameter> parameters = new List<SqlParameter> { new SqlParameter("@estatus", Estatus ?? string.Empty) };
            string filtro = InList(CLS_Articulo69Info.FielNames.Id, ListaID, "@id", parameters);
            return filtro.Length == 0 ? 0 : Execute(string.Format("UPDATE {0} SET {1} = @estatus WHERE {2}", TableName, CLS_Articulo69Info.FielNames.EstatusInvestigacion, filtro), parameters.ToArray());
        }

        public DataTable ValidarEstatusRFC(string RFC)
        {
            return Query(string.Format("SELECT * FROM {0} WHERE RFC = @rfc", TableName), new SqlParameter("@rfc", RFC ?? string.Empty));
        }

        public DataTable ValidarEstatusRFC(string RFC, int Origen)
        {
            return Query(string.Format("SELECT * FROM {0} WHERE RFC = @rfc AND {1} LIKE '%' + @origen + '%'", TableName, CLS_Articulo69Info.FielNames.Origen),
                new SqlParameter("@rfc", RFC ?? string.Empty), new SqlParameter("@origen", Origen == 2 ? OrigenCliente : OrigenProveedor));
        }

        public int DeleteByRFC(string RFC)
        {
            return Execute(string.Format("DELETE FROM {0} WHERE RFC = @rfc", TableName), new SqlParameter("@rfc", RFC ?? string.Empty));
        }

        public int DeleteRFC()
        {
            return Execute(string.Format("DELETE FROM {0}", TableName));
        }

        public bool isVerifiedToday()
        {
            return Convert.ToInt32(Query(string.Format("SELECT COUNT(*) FROM {0} WHERE CAST({1} AS DATE) = CAST(GETDATE() AS DATE)", TableName, CLS_Articulo69Info.FielNames.FechaValidacionRFC)).Rows[0][0]) > 0;
        }

        public DateTime FechaActualizacion()
        {
            object fecha = Query(string.Format("SELECT MAX({1}) FROM {0}", TableName, CLS_Articulo69Info.FielNames.FechaActualizacionLista)).Rows[0][0];
            return fecha == DBNull.Value ? DateTime.MinValue : Convert.ToDateTime(fecha);
        }

        /// <summary>
        /// Marca la fecha de actualización de la lista y deja en "Nuevo" el estatus de investigación de los RFC que no lo tienen.
        /// </summary>
        public void ActualizacionNuevosEstatus()
        {
            Execute(string.Format("UPDATE {0} SET {1} = GETDATE(), {2} = CASE WHEN ISNULL({2}, '') = '' THEN 'Nuevo' ELSE {2} END WHERE {3} = 1",
                TableName, CLS_Articulo69Info.FielNames.FechaActualizacionLista, CLS_Articulo69Info.FielNames.EstatusInvestigacion, CLS_Articulo69Info.FielNames.IsArticulo69));
        }

        /// <summary>
        /// Carga la lista negra de los proveedores y clientes, uno por uno: avisa al proceso en segundo plano con la tabla de RFC a validar.
        /// </summary>
        public void LoadBlacklistIndividual(CLS_BackgroundCallBack CallBack)
        {
            DataTable rfcs = new DataTable();
            rfcs.Columns.Add("RFC");
            rfcs.Columns.Add("RazonSocial");
            rfcs.Columns.Add("Origen");
            foreach (var supplier in GetSuppliers())
            {
                rfcs.Rows.Add(supplier.RFC, supplier.RazonSocial, OrigenProveedor);
            }
            foreach (var client in GetClients())
            {
                rfcs.Rows.Add(client.RFC, client.RazonSocial, OrigenCliente);
            }
            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "GridData", TableValue = rfcs });
        }

        #endregion

        #region Utilerías

        private string GetTable(string Book)
        {
            return GetTable(Book, ConnectionString);
        }

        private static string GetTable(string Book, string Connection)
        {
            string table = new CLS_MAESTRA { ConnectionString = Connection }.GetHeaderTableName(Book);
            if (string.IsNullOrEmpty(table))
            {
                throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", Book));
            }
            return table;
        }

        private string GetCompanyRFC()
        {
            CLS_CompaniaInfo compania = new CLS_CompaniaBAL().GetCompaniaInfo();
            return compania == null ? string.Empty : compania.Rfc;
        }

        private static string InList(string Column, string Values, string Prefix, List<SqlParameter> Parameters)
        {
            List<string> names = new List<string>();
            foreach (string value in (Values ?? string.Empty).Split(',').Select(v => v.Trim().Trim('\'')).Where(v => v.Length > 0))
            {
                string name = Prefix + names.Count;
                names.Add(name);
                Parameters.Add(new SqlParameter(name, value));
            }
            return names.Count == 0 ? string.Empty : string.Format("{0} IN ({1})", Column, string.Join(",", names));
        }

        private DataTable Query(string Sql, params SqlParameter[] Parameters)
        {
            return Query(Sql, ConnectionString, Parameters);
        }

        private static DataTable Query(string Sql, string Connection, params SqlParameter[] Parameters)
        {
            DataTable dt = new DataTable();
            using (SqlConnection connection = new SqlConnection(Connection))
            using (SqlCommand command = new SqlCommand(Sql, connection))
            {
                command.Parameters.AddRange(Parameters);
                new SqlDataAdapter(command).Fill(dt);
            }
            return dt;
        }

        private int Execute(string Sql, params SqlParameter[] Parameters)
        {
            using (SqlConnection connection = new SqlConnection(ConnectionString))
            using (SqlCommand command = new SqlCommand(Sql, connection))
            {
                command.Parameters.AddRange(Parameters);
                connection.Open();
                return command.ExecuteNonQuery();
            }
        }

        private static string ToText(DataRow Row, string Column)
        {
            return Row.Table.Columns.Contains(Column) && Row[Column] != DBNull.Value ? Row[Column].ToString() : string.Empty;
        }

        private static int ToInt(DataRow Row, string Column)
        {
            int value;
            return int.TryParse(ToText(Row, Column), out value) ? value : 0;
        }

        private static DateTime ToDate(DataRow Row, string Column)
        {
            DateTime value;
            return DateTime.TryParse(ToText(Row, Column), out value) ? value : DateTime.MinValue;
        }

        #endregion
    }
}
