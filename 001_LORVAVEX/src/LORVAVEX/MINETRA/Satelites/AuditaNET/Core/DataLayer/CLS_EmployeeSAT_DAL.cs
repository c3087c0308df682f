using System;
using System.Data;
using System.Data.SqlClient;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.PROCNASA;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    /// <summary>
    /// Trabajadores de los recibos de nómina del SAT (book gRecibosSAT) y su catálogo de trabajadores (book eTrabajador),
    /// con las claves de empresa, sucursal y departamento/puesto de Espirit. Hereda las consultas de reporte de CLS_Trabajadores_DAL.
    /// </summary>
    internal class CLS_EmployeeSAT_DAL : CLS_Trabajadores_DAL
    {
        private const string Trabajadores = "SELECT R.NumEmpleadoSAT AS NumEmpleado, R.RFCSAT AS RFC, MAX(R.RazonSocialSAT) AS Nombre, MAX(R.CURPSAT) AS CURP, MAX(R.NumSeguridadSocialSAT) AS NSS, " +
            "MAX(R.RegistroPatronalSAT) AS RegistroPatronal, MAX(R.DepartamentoSAT) AS Departamento, MAX(R.PuestoSAT) AS Puesto, MAX(R.TipoContratoSAT) AS TipoContrato, " +
            "MAX(R.TipoJornadaSAT) AS TipoJornada, MAX(R.PeriodicidadPagoSAT) AS Periodicidad FROM {0} R {1} WHERE R.NUM_DOC > 0 {2} GROUP BY R.NumEmpleadoSAT, R.RFCSAT ORDER BY Nombre";

        public string ConnectionString { get; set; } = GLOBAL.CONFIG.SystemConnectionString;

        /// <summary>
        /// Trabajadores de los recibos que aún no están en el catálogo de trabajadores.
        /// </summary>
        public DataTable GetEmployees()
        {
            return Query(string.Format(Trabajadores, Table(BookName), string.Format("LEFT OUTER JOIN {0} T ON R.RFCSAT = T.RFC", Table(BookName2)), "AND T.NUM_DOC IS NULL"));
        }

        public DataTable GetEmployeesAll()
        {
            return Query(string.Format(Trabajadores, Table(BookName), string.Empty, string.Empty));
        }

        public DataTable GetTopEmployeesAll(int Registros)
        {
            return Query(string.Format(Trabajadores, Table(BookName), string.Empty, string.Empty).Replace("SELECT R.NumEmpleadoSAT", "SELECT TOP (@registros) R.NumEmpleadoSAT"),
                new SqlParameter("@registros", Registros));
        }

        public DataTable GetCountEmployees()
        {
            return Query(string.Format("SELECT COUNT(DISTINCT RFCSAT) AS Total FROM {0} WHERE NUM_DOC > 0", Table(BookName)));
        }

        /// <summary>
        /// Catálogos de los recibos: registros patronales (empresas y sucursales), departamentos y puestos.
        /// </summary>
        public DataTable GetCatalogos()
        {
            return Query(string.Format("SELECT DISTINCT RegistroPatronalSAT AS RegistroPatronal, DepartamentoSAT AS Departamento, PuestoSAT AS Puesto FROM {0} WHERE NUM_DOC > 0 ORDER BY 1, 2, 3", Table(BookName)));
        }

        /// <summary>
        /// Marca al trabajador como exportado a Espirit.
        /// </summary>
        public int MarcaEmployeeEspirit(string CveTrabajador)
        {
            return Execute(string.Format("UPDATE {0} SET Espirit = 1 WHERE NUM_DOC > 0 AND Clave = @clave", Table(BookName2)), new SqlParameter("@clave", CveTrabajador ?? string.Empty));
        }

        /// <summary>
        /// Asigna la clave de empresa de Espirit (columna Clave) a los trabajadores del registro patronal (columna RegistroPatronal).
        /// </summary>
        public int ImportaClaveEmpresa(DataRow row)
        {
            return Execute(string.Format("UPDATE {0} SET ClaveEmpresa = @clave WHERE NUM_DOC > 0 AND RegistroPatronal = @registro", Table(BookName2)),
                new SqlParameter("@clave", row["Clave"].ToString()), new SqlParameter("@registro", row["RegistroPatronal"].ToString()));
        }

        /// <summary>
        /// Asigna la clave de sucursal de Espirit (columna Clave) a los trabajadores del registro patronal (columna RegistroPatronal).
        /// </summary>
        public int ImportaClaveSucursal(DataRow row)
        {
            return Execute(string.Format("UPDATE {0} SET ClaveSucursal = @clave WHERE NUM_DOC > 0 AND RegistroPatronal = @registro", Table(BookName2)),
                new SqlParameter("@clave", row["Clave"].ToString()), new SqlParameter("@registro", row["RegistroPatronal"].ToString()));
        }

        /// <summary>
        /// Asigna la clave de departamento/puesto de Espirit (columna Clave) a los trabajadores de ese departamento y puesto.
        /// </summary>
        public int ImportaClaveDeptoPuesto(DataRow row)
        {
            return Execute(string.Format("UPDATE {0} SET ClaveDeptoPuesto = @clave WHERE NUM_DOC > 0 AND Departamento = @departamento AND Puesto = @puesto", Table(BookName2)),
                new SqlParameter("@clave", row["Clave"].ToString()), new SqlParameter("@departamento", row["Departamento"].ToString()), new SqlParameter("@puesto", row["Puesto"].ToString()));
        }

        /// <summary>
        /// RFC de los clientes (receptores de lo emitido), proveedores (emisores de lo recibido) y trabajadores (recibos de nómina).
        /// </summary>
        public DataTable GetRFCsFromBooks(bool GetClients, bool GetSuppliers, bool GetEmployees)
        {
            string maestra = Table("gMaestraSAT");
            string rfcEmpresa = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL().GetCompaniaInfo()?.Rfc ?? string.Empty;
            System.Collections.Generic.List<string> consultas = new System.Collections.Generic.List<string>();
            if (GetClients)
                consultas.Add(string.Format("SELECT RFCReceptorSAT AS RFC, MAX(RazonSocialReceptorSAT) AS RazonSocial, 'Cliente' AS Origen FROM {0} WHERE NUM_DOC > 0 AND RFCEmisorSAT = @rfc GROUP BY RFCReceptorSAT", maestra));
            if (GetSuppliers)
                consultas.Add(string.Format("SELECT RFCEmisorSAT AS RFC, MAX(RazonSocialEmisorSAT) AS RazonSocial, 'Proveedor' AS Origen FROM {0} WHERE NUM_DOC > 0 AND RFCReceptorSAT = @rfc GROUP BY RFCEmisorSAT", maestra));
            if (GetEmployees)
                consultas.Add(string.Format("SELECT RFCSAT AS RFC, MAX(RazonSocialSAT) AS RazonSocial, 'Trabajador' AS Origen FROM {0} WHERE NUM_DOC > 0 GROUP BY RFCSAT", Table(BookName)));
            if (consultas.Count == 0)
                return new DataTable();
            return Query(string.Join(" UNION ALL ", consultas), new SqlParameter("@rfc", rfcEmpresa));
        }

        private string Table(string Book)
        {
            string table = new CLS_MAESTRA { ConnectionString = ConnectionString }.GetHeaderTableName(Book);
            if (string.IsNullOrEmpty(table))
                throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", Book));
            return table;
        }

        private DataTable Query(string Sql, params SqlParameter[] Parameters)
        {
            DataTable dt = new DataTable();
            using (SqlConnection connection = new SqlConnection(ConnectionString))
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
    }
}
