using System;
using System.Data;
using System.Data.SqlClient;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer
{
    /// <summary>
    /// Certificados de sello digital (CSD) guardados en el libro de certificados del proyecto.
    /// </summary>
    public class CLS_CertificadoBAL
    {
        public const string BOOK_NAME = "Certificados";

        #region Propiedades
        /// <summary>Base de datos de libros; si no se indica, la del proyecto abierto.</summary>
        public string ConnectionString { get; set; }
        #endregion

        #region Métodos públicos

        /// <summary>Certificado con la llave indicada, o null si no existe.</summary>
        public CLS_CertificadoInfo GetCertificado(int Id)
        {
            return Query("SELECT TOP 1 * FROM [{0}] WHERE [" + FieldNames.ID + "] = @Id", new SqlParameter("@Id", Id));
        }

        /// <summary>Certificado activo y vigente en la fecha indicada (el de vigencia más larga), o null si no hay.</summary>
        public CLS_CertificadoInfo GetCertificadoActivo(DateTime Fecha)
        {
            return Query("SELECT TOP 1 * FROM [{0}] WHERE [Active] = 1 AND [ValidFrom] <= @Fecha AND [ValidTo] >= @Fecha ORDER BY [ValidTo] DESC",
                new SqlParameter("@Fecha", Fecha));
        }

        #endregion

        #region Métodos internos

        private CLS_CertificadoInfo Query(string Sql, SqlParameter Parameter)
        {
            CLS_MAESTRA maestra = new CLS_MAESTRA { ConnectionString = ConnectionString };
            string tabla = maestra.GetHeaderTableName(BOOK_NAME);
            if (string.IsNullOrWhiteSpace(tabla)) return null;
            DataTable table = new DataTable();
            using (SqlConnection cn = new SqlConnection(maestra.ConnectionString))
            using (SqlCommand cmd = new SqlCommand(string.Format(Sql, tabla.Replace("]", "]]")), cn))
            {
                cmd.Parameters.Add(Parameter);
                new SqlDataAdapter(cmd).Fill(table);
            }
            if (table.Rows.Count == 0) return null;
            DataRow row = table.Rows[0];
            Func<string, object> valor = campo => table.Columns.Contains(campo) && row[campo] != DBNull.Value ? row[campo] : null;
            return new CLS_CertificadoInfo
            {
                SerialNumber = Convert.ToString(valor("SerialNumber")),
                ValidFrom = Convert.ToDateTime(valor("ValidFrom") ?? DateTime.MinValue),
                ValidTo = Convert.ToDateTime(valor("ValidTo") ?? DateTime.MinValue),
                Active = Convert.ToBoolean(valor("Active") ?? false),
                Data = Convert.ToString(valor("Data")),
                PfxFile = Convert.ToString(valor("PfxFile")),
                CetificateFile = Convert.ToString(valor("CetificateFile")),
                KeyFile = Convert.ToString(valor("KeyFile"))
            };
        }

        #endregion
    }
}
