using System;
using System.Data.SqlClient;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    /// <summary>
    /// Acceso a la base de datos de Espirit a la que se exportan los comprobantes.
    /// </summary>
    public class CLS_ExportarEspirit_DAL
    {
        /// <summary>
        /// Indica si se puede abrir la conexión a la base de Espirit.
        /// </summary>
        public bool VerificaConexionEspirit(string StringConexionEspirit)
        {
            try
            {
                using (SqlConnection connection = new SqlConnection(StringConexionEspirit))
                {
                    connection.Open();
                    return true;
                }
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Indica si la base de Espirit está vacía (sin tablas de usuario).
        /// </summary>
        public bool CompruebaBaseVaciaEspirit(string StringConexionEspirit)
        {
            using (SqlConnection connection = new SqlConnection(StringConexionEspirit))
            using (SqlCommand command = new SqlCommand("SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_TYPE = 'BASE TABLE'", connection))
            {
                connection.Open();
                return Convert.ToInt32(command.ExecuteScalar()) == 0;
            }
        }
    }
}
