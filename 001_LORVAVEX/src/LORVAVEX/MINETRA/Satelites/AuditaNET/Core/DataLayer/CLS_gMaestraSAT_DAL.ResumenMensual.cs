/*
 * Builds report tables of monthly summaries, cancellations and date ranges for the partial
 * data-access class. The two monthly methods fill a Hashtable of parameters, including the current
 * user's initials taken from global state, and call a stored procedure through SqlHelper on the
 * system connection string. The date-range override instead takes SQL text from resources, splices
 * in filter fragments and runs it on this instance's connection string.
 */
using System;
using System.Collections;
using System.Data;
using System.Data.SqlClient;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.DataLayer;
using LORVAVEX.PROCNASA.DataAccess;
using static LORVAVEX.PROCNASA.GLOBAL;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    public partial class CLS_gMaestraSAT_DAL : CLS_gMaestraDAL
    {

        public DataTable GetResumenMensual(int Anio, int Mes, bool MostrarCancelados, string Origen)
        {
            Hashtable lstParam = new Hashtable();
            // An empty or null origin is replaced with the "%" wildcard before it is sent.
            if (string.IsNullOrEmpty(Origen))
            {
                Origen = "%";
            }
            lstParam.Add("@i_Anio", Anio);
            lstParam.Add("@i_Mes", Mes);
            // The flag is passed as 1 or 0, not as a bool.
            lstParam.Add("@i_Cancelados", MostrarCancelados ? 1 : 0);
            lstParam.Add("@i_Origen", Origen);
            lstParam.Add("@i_Iniciales", LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales);
            return SqlHelper.GetTableFromStoredProcedure("usp_RPT_AUDITANET_RESUMEN_MENSUAL_ESCRITORIO", lstParam, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString, 999);
        }

        public override DataTable GetRangofechas(string FechaInicial, string FechaFinal, bool MostrarCancelados, string Origen)
        {
            // Origin is later matched with LIKE on A.LOCATION, so an empty origin matches any
            // location ending in ".XML". "CT-e" becomes "%CTe40.XML".
            if (string.IsNullOrEmpty(Origen))
                Origen = "%.XML";
            else
                Origen = Origen.Replace("CT-e", "%CTe40.XML");
            string CanceladosSN;
            // Picks a SQL fragment that keeps only cancelled or only uncancelled rows, based on
            // A.CANCELDT.
            if (MostrarCancelados)
                CanceladosSN = " AND A.CANCELDT is not null ";
            else
                CanceladosSN = " AND A.CANCELDT is null ";
            // Both placeholders are replaced in the resource text before it runs, while the origin
            // stays a bound parameter.
            using (SqlConnection cn = new SqlConnection(this.ConnectionString))
            using (SqlCommand cmd = new SqlCommand(Resources.usp_RPT_AUDITANET_RANGOFECHA.Replace("@i_CANCELADOSSN", CanceladosSN).Replace("@i_ORGSN", " A.LOCATION LIKE @i_Origen "), cn) { CommandTimeout = 1800 })
            {
                cmd.Parameters.AddWithValue("@i_FINI", FechaInicial);
                cmd.Parameters.AddWithValue("@i_FFIN", FechaFinal);
                cmd.Parameters.AddWithValue("@i_Origen", Origen);
                DataTable table = new DataTable();
                new SqlDataAdapter(cmd).Fill(table);
                return table;
            }
        }

        public DataTable GetResumenMensualCancelados(int Anio, int Mes, string Origen, string NombreReporte)
        {
            Hashtable lstParam = new Hashtable();

            lstParam.Add("@i_Anio", Anio);
            lstParam.Add("@i_Mes", Mes);
            lstParam.Add("@i_Origen", Origen);
            lstParam.Add("@i_Iniciales", LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales);
            // The procedure name is built from NombreReporte, so "X" calls
            // usp_RPT_AUDITANET_RESUMEN_MENSUAL_CANCELA_X_ESCRITORIO. Origin gets no wildcard
            // default here.
            return SqlHelper.GetTableFromStoredProcedure(string.Format("usp_RPT_AUDITANET_RESUMEN_MENSUAL_CANCELA_{0}_ESCRITORIO", NombreReporte), lstParam, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString);
        }

    }
}
