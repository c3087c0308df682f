/*
 * Builds, but does not run, the SQL text for two report queries. Each method resolves two table
 * names through a fresh CLS_MAESTRA and returns an empty string when either name is missing.
 * Otherwise it formats the names into a fixed query. The caller executes the text and, for the
 * per-worker query, must bind @RFC.
 */
using System;

using System.Data.SqlClient;
using System.Data.OleDb;
using LORVAVEX.PROCNASA.DataAccess;
using static LORVAVEX.PROCNASA.GLOBAL;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    internal class CLS_Trabajadores_DAL
    {
        /// <summary>
        /// BookName is read by both methods, BookName2 only by GetConsultaReporteTrabajadores and
        /// BookName3 only by GetConsultaReporteNominaXTrabajador.
        /// </summary>
        public const string BookName = "gRecibosSAT";
        public const string BookName2 = "eTrabajador";
        public const string BookName3 = "gComprobanteSATENC";

        public string GetConsultaReporteTrabajadores()
        {
            string headertable = string.Empty;
            string headertable2 = string.Empty;

            string consulta = "";
            try
            {
                CLS_gMaestraInfo gmaestra = new CLS_gMaestraInfo();
                CLS_MAESTRA mbook = new CLS_MAESTRA();

                headertable = mbook.GetHeaderTableName(BookName);
                headertable2 = mbook.GetHeaderTableName(BookName2);

                // Both table names must be found; if either is empty the method returns "" so the
                // caller can tell that no query was built.
                if (!string.IsNullOrEmpty(headertable) && !string.IsNullOrEmpty(headertable2))
                {
                    // {0} is the BookName table aliased R and {1} the BookName2 table aliased T,
                    // matched on RFC. gMaestraSAT is matched on the receptor RFC but adds no
                    // output column. Distinct collapses the repeated rows the left joins yield
                    // when one RFC matches several rows.
                    consulta = String.Format(@"Select Distinct T.NUM_DOC,R.NumEmpleadoSAT AS [No EMPLEADO],R.RFCSAT AS [RFC],R.RazonSocialSAT AS [NOMBRE],R.CURPSAT AS [CURP],R.NumSeguridadSocialSAT AS [NSS],R.TipoRegimenSAT AS [TIPO REGIMEN],R.RiesgoPuestoSAT AS [RIESGO PUESTO],R.DepartamentoSAT AS [DEPTO EMPLEADO],R.PuestoSAT AS [PUESTO],R.RegistroPatronalSAT AS [REGISTRO PATRONAL],R.TipoContratoSAT AS [TIPO CONTRATO],R.TipoJornadaSAT AS [TIPO JORNADA],R.PeriodicidadPagoSAT AS [PERIODICIDAD] From {0} R left outer join {1} T on R.RFCSAT = T.RFC LEFT OUTER JOIN gMaestraSAT gM ON R.RFCSAT = gM.RFCReceptorSAT Where R.Num_Doc > 0 Order By R.RazonSocialSAT ASC;", headertable, headertable2);
                }
            }
            catch (Exception ex)
            {
                // Any failure is rewrapped as a plain Exception carrying only the original
                // message.
                throw new Exception(ex.Message);
            }

            return consulta;
        }

        public string GetConsultaReporteNominaXTrabajador()
        {
            string headertable = string.Empty;
            string headertable2 = string.Empty;            

            string consulta = "";
            try
            {
                CLS_gMaestraInfo gmaestra = new CLS_gMaestraInfo();
                CLS_MAESTRA mbook = new CLS_MAESTRA();

                headertable = mbook.GetHeaderTableName(BookName);
                headertable2 = mbook.GetHeaderTableName(BookName3);

                if (!string.IsNullOrEmpty(headertable) && !string.IsNullOrEmpty(headertable2))
                {
                    // The arguments are crossed: {0} is the BookName3 table (C) and {1} the
                    // BookName table (R). The first statement copies the joined C and gMaestraSAT
                    // rows into #COMPROBANTES. The second joins that temp table to R on
                    // CLAVENOMINASAT and keeps rows whose RFC matches @RFC. The last statement
                    // drops it, so all three must run as one batch on one connection.
                    consulta = String.Format(@"SELECT C.NUM_DOC AS [IDCOMPROBANTE], M.NUM_DOC AS [IDMAESTRA],C.EmisorRazonSocialSAT AS [NOMBRE_EMPRESA], C.EmisorRFCSAT AS [RFC_EMPRESA],C.SerieSAT AS [SERIE],C.FOLIOSAT AS [FOLIO],C.FechaTimbradoSAT AS [FECHATIMBRADO],C.UUIDSAT AS [UUID], C.SATNoCertificadoSAT AS [CERTIFICADOSAT], C.SelloCFDSAT AS [SELLODIGITAL], C.SATSelloSAT AS [SELLOSAT], M.CLAVENOMINASAT AS [CLAVENOMINASAT], EmisorCalleSAT AS [CALLE_EXP], EmisorNoExteriorSAT AS [NOEXTERIOR_EXP], EmisorColoniaSAT AS [COLONIA_EXP], EmisorMunicipioSAT AS [MUNICIPIO_EXP], EmisorCodigoPostalSAT AS [CP_EXP], EmisorEstadoSAT AS [ESTADO_EXP], EmisorPaisSAT AS [PAIS_EXP], C.CANTIDADCONLETRASAT AS [TOTALENLETRAS], C.TotalSAT AS [TOTAL] INTO #COMPROBANTES FROM {0} C INNER JOIN gMaestraSAT M ON C.IDGMAESTRASAT=M.NUM_DOC  WHERE C.NUM_DOC > 0 SELECT C.IDMAESTRA AS [ID], R.NumEmpleadoSAT AS [No EMPLEADO], R.RazonSocialSAT AS [NOMBRE], R.ConceptoPagoSAT AS [CONCEPTO PAGO], R.FechaPagoSAT AS [FECHA PAGO] , C.TOTAL, C.CLAVENOMINASAT AS [CLAVE NOMINA], R.NumDiasPagadosSAT AS [No DIAS PAGADOS], R.FechaInicialPagoSAT AS [FECHA INICIAL PAGO], R.FechaFinalPagoSAT AS [FECHA FINAL PAGO] FROM #COMPROBANTES C INNER JOIN {1} R ON C.CLAVENOMINASAT=R.CLAVENOMINASAT WHERE R.NUM_DOC>0 AND R.RFCSAT IN (@RFC) GROUP BY C.IDMAESTRA, R.NumEmpleadoSAT,R.RazonSocialSAT, R.ConceptoPagoSAT, R.FechaPagoSAT, C.TOTAL, C.CLAVENOMINASAT, R.NumDiasPagadosSAT, R.FechaInicialPagoSAT, R.FechaFinalPagoSAT DROP TABLE #COMPROBANTES;", headertable2, headertable);
                }
            }
            catch (Exception ex)
            {
                // Same rewrap as the worker query: only the message text survives.
                throw new Exception(ex.Message);
            }

            return consulta;
        }

    }
}
