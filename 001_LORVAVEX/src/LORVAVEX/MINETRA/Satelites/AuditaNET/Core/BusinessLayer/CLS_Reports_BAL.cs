/*
 * Installs the stored procedures the reports use and registers report definitions, with prompts
 * and sometimes a layout file, in the report catalog. Installers read a resource script, swap
 * placeholder table names for the names CLS_MAESTRA resolves, turn Create into ALTER when
 * AllSpExists finds the procedure, and run it on ConnectionString. Report methods fetch a
 * definition by a fixed key, overwrite its name, description, type and SQL, and save it with new
 * prompts only when ActualizarPorChk is set; some then upsert a REPORTS attachment under the
 * returned id. Product reports and CreateProductsCube share GetOrCreateProductsHelp.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Data.SqlClient;
using System.Data;

using static LORVAVEX.PROCNASA.GLOBAL;
using LORVAVEX.PROCNASA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper.Catalogos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Paper;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// Each method builds its own data and business objects on every call. The only state an
    /// instance carries between calls is the connection string, so the methods have no required
    /// calling order among themselves.
    /// </summary>
    public class CLS_Reports_BAL
    {
        /// <summary>
        /// Backing store for ConnectionString. AllSpExists and every SqlHelper call in this class
        /// read it. The report, attachment, help and cube objects created in the report methods are
        /// not given this value by this class.
        /// </summary>
        string connectionString;
        /// <summary>
        /// Holds the same text as the name VerifyTruncateTableSP checks and installs. If one is
        /// renamed without the other, they refer to different procedures.
        /// </summary>
        public const string TruncateTableSpName = "usp_TruncateTable";
        /// <summary>
        /// GetOrCreateUpdatePaymentId saves its report under this key. Any code that looks that
        /// report up by name has to use the same text.
        /// </summary>
        public const string UpdatePaymentIdReportName = "AuditaNet_ActualizarIdPago";
        /// <summary>
        /// GetOrCreateResumenMensualCancelados registers its report under this key. Callers that
        /// fetch that report by name depend on this value matching.
        /// </summary>
        public const string ResumenMensualCanceladosReportName = "AuditaNET_ResumenMensualCancelados";

        /// <summary>
        /// The connection string is copied from the global configuration once, at construction. A
        /// caller can replace it through ConnectionString before running the installers, because
        /// they read the property each time they execute a script.
        /// </summary>
        public CLS_Reports_BAL()
        {
            this.ConnectionString = CONFIG.SystemConnectionString;
        }
        /// <summary>
        /// Accepts any value, including null, with no checks. The installers read it on every call,
        /// so an assignment takes effect from the next script run.
        /// </summary>
        public string ConnectionString
        {
            get { return this.connectionString; }
            set { this.connectionString = value; }
        }

        /// <summary>
        /// Reports whether a stored procedure named spName exists in the dbo schema of the database
        /// that ConnectionString points to. It runs one scalar query that yields a BIT. The
        /// installers use this answer to choose between creating and altering, so a wrong answer
        /// makes the script fail against an existing or a missing object.
        /// </summary>
        private bool AllSpExists(string spName)
        {
            try
            {
                // The statement is assembled fragment by fragment. AppendLine ends each fragment
                // with a line break, which T-SQL treats as whitespace, so the pieces read as one
                // statement.
                StringBuilder sb = new StringBuilder();
                sb.AppendLine("SELECT CAST( CASE WHEN EXISTS( ");
                sb.AppendLine("SELECT id ");
                sb.AppendLine("FROM sysobjects ");
                // The name is placed inside [dbo].[...] within an N'...' literal. Doubling each
                // single quote keeps a quote in the name from closing the literal, so O'Name
                // becomes O''Name. A null name becomes empty; OBJECT_ID then finds nothing and the
                // check yields 0.
                sb.AppendLine("WHERE id = OBJECT_ID(N'[dbo].[" + (spName ?? String.Empty).Replace("'", "''") + "]') ");
                // Only procedures count as a match. A table or view with the same name still gives
                // false, and the caller would then attempt a CREATE.
                sb.AppendLine("AND OBJECTPROPERTY(id, N'IsProcedure') = 1 ");
                // CASE over EXISTS, cast to BIT, makes the scalar 1 or 0 rather than NULL.
                // Convert.ToBoolean maps those to true and false.
                sb.AppendLine(") THEN 1 ELSE 0 END AS BIT)");

                // The single BIT column comes back as a boolean value, and Convert.ToBoolean turns
                // it into the method's result.
                return Convert.ToBoolean(SqlHelper.ExecuteScalar(sb.ToString(), this.ConnectionString));
            }
            catch (Exception ie)
            {
                // Any failure, such as a connection problem or a query error, surfaces as a plain
                // Exception that carries only the original message text. The original exception
                // type is not passed on.
                throw new Exception(ie.Message);
            }
        }

        /// <summary>
        /// Brings the report procedures up to the definitions stored in the resources, one script
        /// after another in a fixed order. Each script is a separate execution, so an exception
        /// stops the method and leaves the earlier procedures already applied. Because a procedure
        /// that already exists is altered rather than created, the method can be run repeatedly for
        /// those procedures.
        /// </summary>
        public void VerifyDefaultProcedures()
        {
            // GetHeaderTableName on this object supplies the table names that replace the
            // placeholder names written inside the scripts.
            CLS_MAESTRA dal_MAESTRA = new CLS_MAESTRA();
            dal_MAESTRA.GetHeaderTableName("aud_AUDITORIA_INFO");
            dal_MAESTRA.GetDetailTableName("aud_AUDITORIA_INFO");

            String x;
            // The header table names are resolved once and reused in the substitutions further
            // down. If a lookup returned null, string.Replace would remove the placeholder text
            // entirely, because a null replacement deletes the matches.
            String fact01_0 = dal_MAESTRA.GetHeaderTableName("FACT01_0");
            String fact02_0 = dal_MAESTRA.GetHeaderTableName("FACT02_0");
            String pagos10_0 = dal_MAESTRA.GetHeaderTableName("PAGOS10_0");
            dal_MAESTRA.GetHeaderTableName("REC01_0");
            dal_MAESTRA.GetHeaderTableName("REC03_0");
            String nom01_0 = dal_MAESTRA.GetHeaderTableName("NOM01_0");
            String fact02Com_0 = dal_MAESTRA.GetHeaderTableName("FACT02_COM_0");
            String comext01_0 = dal_MAESTRA.GetHeaderTableName("COMEXT01_0");
            String ret01_0 = dal_MAESTRA.GetHeaderTableName("RET01_0");
            dal_MAESTRA.GetHeaderTableName("NOM01_0");

            x = string.Empty;
            // The script text is the procedure definition held in the resources. It runs unchanged
            // when the procedure does not exist yet.
            x = Resources.SP_get_Company_Info;
            // Existence decides the verb. CREATE fails when the procedure already exists, and
            // ALTER fails when it does not.
            if (AllSpExists("SP_get_Company_Info"))
            {
                // string.Replace is ordinal and case-sensitive. Every occurrence of exactly Create
                // in the script is rewritten, while CREATE in capitals would stay as it is.
                x = x.Replace("Create", "ALTER");
            }
            // The whole script is sent as one command on ConnectionString. CREATE or ALTER
            // PROCEDURE must start its batch, and GO separators belong to client tools, not T-SQL,
            // so each resource script has to be a single batch.
            SqlHelper.ExecuteNonQuery(x, ConnectionString);

            // This script takes no table-name substitution, so it runs with the table names
            // exactly as written in the resource.
            x = Resources.SP_AUD_GETIMPUESTOSXCOMPROBANTE;
            if (AllSpExists("SP_AUD_GETIMPUESTOSXCOMPROBANTE"))
            {
                x = x.Replace("Create", "ALTER");
            }
            SqlHelper.ExecuteNonQuery(x, ConnectionString);

            // This script and the two after it are also installed without any substitution. Each
            // is checked and created or altered on its own.
            x = Resources.RPT_USP_GetReciboNomina;
            if (AllSpExists("RPT_USP_GetReciboNomina"))
            {
                x = x.Replace("Create", "ALTER");
            }
            SqlHelper.ExecuteNonQuery(x, ConnectionString);

            x = Resources.RPT_USP_GetPercepcionesAuditaNET;
            if (AllSpExists("RPT_USP_GetPercepcionesAuditaNET"))
            {
                x = x.Replace("Create", "ALTER");
            }
            SqlHelper.ExecuteNonQuery(x, ConnectionString);

            x = Resources.RPT_USP_GetDeduccionesAuditaNET;
            if (AllSpExists("RPT_USP_GetDeduccionesAuditaNET"))
            {
                x = x.Replace("Create", "ALTER");
            }
            SqlHelper.ExecuteNonQuery(x, ConnectionString);

            // The placeholder is replaced before the existence check and the Create-to-ALTER
            // rewrite. For example, if NOM01_0 resolves to NOM01_7, every NOM01_0 in the executed
            // text reads NOM01_7.
            x = Resources.SP_GetQRCode.Replace("NOM01_0", nom01_0);
            if (AllSpExists("SP_GetQRCode"))
            {
                x = x.Replace("Create", "ALTER");
            }
            SqlHelper.ExecuteNonQuery(x, ConnectionString);

            // Three placeholders are replaced one after another on the same string. None of
            // FACT01_0, FACT02_0 and PAGOS10_0 contains another, so their order does not change
            // the result.
            x = Resources.usp_RPT_GET_PAGOSSAT.Replace("FACT01_0", fact01_0);
            x = x.Replace("FACT02_0", fact02_0);
            x = x.Replace("PAGOS10_0", pagos10_0);
            if (AllSpExists("usp_RPT_GET_PAGOSSAT"))
            {
                x = x.Replace("Create", "ALTER");
            }
            SqlHelper.ExecuteNonQuery(x, ConnectionString);

            // Reuses the invoice table names resolved at the top of the method, so both
            // payment-related procedures point at the same physical tables.
            x = Resources.usp_RPT_GET_FACTURABYPAGOSSAT.Replace("FACT01_0", fact01_0);
            x = x.Replace("FACT02_0", fact02_0);
            x = x.Replace("REC01_0", pagos10_0);
            if (AllSpExists("usp_RPT_GET_FACTURABYPAGOSSAT"))
            {
                x = x.Replace("Create", "ALTER");
            }
            SqlHelper.ExecuteNonQuery(x, ConnectionString);

            // FACT02_COM_0 and COMEXT01_0 share no text, so replacing them in this order gives the
            // same script as the reverse order.
            x = Resources.usp_RPT_GET_COMERCIOEXTERIORSAT.Replace("FACT02_COM_0", fact02Com_0);
            x = x.Replace("COMEXT01_0", comext01_0);
            if (AllSpExists("usp_RPT_GET_COMERCIOEXTERIORSAT"))
            {
                x = x.Replace("Create", "ALTER");
            }
            SqlHelper.ExecuteNonQuery(x, ConnectionString);

            // RET01_0 is swapped for the resolved header name before the procedure is created or
            // altered.
            x = Resources.usp_RPT_AuditanetRetenciones.Replace("RET01_0", ret01_0);
            if (AllSpExists("usp_RPT_AuditanetRetenciones"))
            {
                x = x.Replace("Create", "ALTER");
            }
            SqlHelper.ExecuteNonQuery(x, ConnectionString);

            // This procedure and the two that follow are installed in this order without
            // substitution. A failure in one stops the two after it.
            x = Resources.SP_BulkInsertToTables;
            if (AllSpExists("SP_BulkInsertToTables"))
            {
                x = x.Replace("Create", "ALTER");
            }
            SqlHelper.ExecuteNonQuery(x, ConnectionString);

            x = Resources.SP_ENCABEZADO_COMPROBANTES_SAT;
            if (AllSpExists("SP_ENCABEZADO_COMPROBANTES_SAT"))
            {
                x = x.Replace("Create", "ALTER");
            }
            SqlHelper.ExecuteNonQuery(x, ConnectionString);

            x = Resources.SP_DETALLE_COMPROBANTES_SAT;
            if (AllSpExists("SP_DETALLE_COMPROBANTES_SAT"))
            {
                x = x.Replace("Create", "ALTER");
            }
            SqlHelper.ExecuteNonQuery(x, ConnectionString);

            // ClaveProv is executed without an existence check or a Create-to-ALTER rewrite, so it
            // runs in full on every call of this method.
            x = Resources.ClaveProv;
            SqlHelper.ExecuteNonQuery(x, ConnectionString, 999);
        }

        /// <summary>
        /// Crea y/o obtiene el reporte asociado al 80/20 de Ventas por Cliente.
        /// </summary>
        public int getOrCreateReportVentasCliente8020()
        {
            // Holds either the catalog row found under the key or a fresh object. Both paths are
            // filled the same way, so one code path serves a report that already exists and one
            // registered for the first time.
            CLS_ReportInfo reportInfo;
            CLS_FileAttachInfo fileInfo;
            // Stays 0 unless the save runs or the found report already has a positive Id. Callers
            // get 0 when neither happens.
            int reportId = 0;

            // Ranks names by amount. The inner query groups Fact02_0 vouchers by NombreEmisor,
            // keeping EstatusVenta 1, origins other than EP and EN, and a Serie outside the two
            // listed names and under four characters. The outer query joins back to Fact02_0 by
            // name to apply @FechaInicio through @FechaFin to FechaEmision. It then sums the
            // amount columns into Monto, keeps groups whose Monto exceeds {0}, and orders them
            // largest first. The Monto sum is repeated in HAVING because T-SQL does not accept a
            // SELECT alias there.
            string query = @"without xmlnamespaces 
(DEFAULT 'http://www.sat.gob.mx/cfd/3') 
select  t.NombreEmisor as Cliente,
        isnull(sum(n.SalarioDiarioIntegradoVigente),0) + isnull(sum(t.DescuentosComprobanteSinIVA),0) + isnull(sum(t.DescuentosDetalleSinIVA),0) + isnull(sum(t.DescuentosSinIVA),0) + isnull(sum(t.SubtotalComprobanteSinIVA),0) + isnull(sum(t.SubtotalDetalleSinIVA),0) + isnull(sum(t.SubtotalSinIVA),0) + isnull(sum(t.ValorTotalDescuentosSinIVA),0) + isnull(sum(t.ValorTotalSubtotalSinIVA),0) as Monto
from
(
select [top].EstatusVenta,(case when [top].SubtotalSinIVA>0 then [top].SubtotalSinIVA else [top].ValorTotalSubtotalSinIVA end) as ValorTotalSubtotalSinIVA,isnull(NombreEmisor, 'SIN NOMBRE') as NombreEmisor,isnull(SubtotalComprobanteSinIVA, 0) as SubtotalComprobanteSinIVA,
isnull(sum(SubtotalDetalleSinIVA), 0) as SubtotalDetalleSinIVA,(case when [top].DescuentosSinIVA>0 then [top].DescuentosSinIVA else [top].ValorTotalDescuentosSinIVA end) as ValorTotalDescuentosSinIVA,
isnull(sum(DescuentosComprobanteSinIVA), 0) as DescuentosComprobanteSinIVA, isnull(sum(DescuentosDetalleSinIVA), 0) as DescuentosDetalleSinIVA
from Fact02_0 [fact]
left outer join(select [c].Id,[s].EstatusVenta,sum(Noc.Descuento) as DescuentosComprobanteSinIVA,sum(Noc.Subtotal) as SubtotalComprobanteSinIVA
                from Fact02_0 [c]
				left outer join NOC_FACT_0 [n] on [c].Id = [n].Id_Comprobante AND [c].NumCertificadoCSD = [n].NumCertificadoCSD
				left outer join NOC_FACT01_0 [noc] on [n].Id_Referencia = [noc].Id AND [n].NumCertificadoCSD = [noc].NumCertificadoCSD
				left outer join SAT_ESTATUS_VENTA_0 [s] on [c].EstatusVenta_Sat = [s].EstatusVenta
				left outer join Zalrevik_Zalrevik_02_Origenes_0 [o] on [c].Origen = [o].Clave
				where [o].Clave not in ('EP', 'EN') and [c].Serie not in ('PM-PNóminaVale','Nómina') and len([c].Serie)<4
				group by [c].Id, [s].EstatusVenta) [faltantes] on [fact].Id = [faltantes].Id
left outer join(select [c].Id,[e].EstatusVenta, sum(Concepto.ValorUnitario) [ValorTotalSubtotalSinIVA], 
count(Distinct [concepto].Id) [NumConceptos], 
sum([concepto].Descuento) [ValorTotalDescuentosSinIVA], 
max([concepto].Descuento) [ValorUnitarioMaximoDescuentosSinIVA],
max(Concepto.Descripcion) [DescripcionMaximoDescuentosSinIVA],
max(Concepto.NoIdentificacion) NoIdentificacionMaximoDescuentosSinIVA
from Fact02_0 [c]
left outer join Conceptos_0 [Concepto] on [concepto].Id_Referencia = [c].Id AND [concepto].NumCertificadoCSD = [c].NumCertificadoCSD
left outer join SAT_ESTATUS_VENTA_0 [e] on [c].EstatusVenta_Sat = [e].EstatusVenta
where [c].Serie not in ('PM-PNóminaVale','Nómina') and len([c].Serie)<4
group by [c].Id, [e].EstatusVenta) [top] on [top].EstatusVenta = [fact].EstatusVenta  
and isnull([top].Id, 0) = isnull([faltantes].Id, 0) 
where [fact].EstatusVenta = 1 and [fact].Id_Origen not in ('EP', 'EN') 
and [fact].Serie not in ('PM-PNóminaVale','Nómina') and LEN([fact].Serie)<4
group by NombreEmisor 
) t left join Fact02_0 fact02 ON fact02.NombreEmisor= t.NombreEmisor
left OUTER join RET_NOM01_0 n
ON n.FechaFinalPago <= @FechaFin
and DATEADD(DAY, -10,n.FechaInicioRelLaboral) >= GETDATE() 
where t.NombreEmisor is not null and fact02.FechaEmision between @FechaInicio and @FechaFin
group by t.NombreEmisor
having (isnull(sum(n.SalarioDiarioIntegradoVigente),0) + isnull(sum(t.DescuentosComprobanteSinIVA),0) + isnull(sum(t.DescuentosDetalleSinIVA),0) + isnull(sum(t.DescuentosSinIVA),0) + isnull(sum(t.SubtotalComprobanteSinIVA),0) + isnull(sum(t.SubtotalDetalleSinIVA),0) + isnull(sum(t.SubtotalSinIVA),0) + isnull(sum(t.ValorTotalDescuentosSinIVA),0) + isnull(sum(t.ValorTotalSubtotalSinIVA),0)) > {0} order by Monto desc";

            #region Reporte
            // GetReport and Save on this object are the only reads and writes of the report
            // definition in this method.
            CLS_ReportBAL bll_Report = new CLS_ReportBAL();
            // The key is the catalog lookup name. If it is changed, GetReport no longer finds the
            // earlier row, and the method builds a new definition instead of updating that one.
            var reportKey = "AuditaNET_ClientesPareto_8020";

            // Inicializa informacion del reporte.
            reportInfo = bll_Report.GetReport(reportKey);
            // A null result and a non-positive Id both count as not found. In either case a fresh
            // CLS_ReportInfo replaces the lookup result before any field is set.
            if (reportInfo == null || reportInfo.Id <= 0)
                reportInfo = new CLS_ReportInfo();
            // Name, description, type and SQL are overwritten on every call, even for a found
            // report. Any edit made to these fields in the catalog is replaced the next time the
            // save runs.
            reportInfo.Name = reportKey;
            reportInfo.Description = "80/20 - Ventas por Cliente";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.Default;
            // The statement is stored with its {0} placeholder and its @FechaInicio and @FechaFin
            // parameters unresolved. Nothing in this method formats or binds them, and the table
            // names stay as written because no GetHeaderTableName substitution is applied.
            reportInfo.SQLStatement = query;

            // Inicializa -> Preguntas del Reporte.
            List<CLS_ReportQuestionInfo> reportQuestionList =
                    new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo reportQuestionInfoAddFields =
                        new CLS_ReportQuestionInfo();
            // Prompts are kept in the order they are added. This report asks for the start date
            // first and the end date second.
            reportQuestionInfoAddFields.FilterName = "DateFrom";
            reportQuestionInfoAddFields.FilterPrompt =
                "Ingrese la fecha de inicio";
            // FieldType and CompareOperator take text keys rather than enum values. A misspelt key
            // is not caught at compile time.
            reportQuestionInfoAddFields.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            // Obligatorio set to true marks the prompt as required.
            reportQuestionInfoAddFields.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields2 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields2.FilterName = "DateTo";
            reportQuestionInfoAddFields2.FilterPrompt =
                "Ingrese la fecha de fin";
            reportQuestionInfoAddFields2.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields2.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields2.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields2);
            // Finaliza -> Preguntas del Reporte.

            if (reportInfo.ActualizarPorChk)
                reportId = bll_Report.Save(reportInfo,
                                                reportQuestionList);

            // A positive Id on the definition replaces whatever Save returned. For example, a
            // report found with Id 42 returns 42 even when the save was skipped. A new report gets
            // its id only from Save, and the id stays 0 when ActualizarPorChk is false.
            if (reportInfo.Id > 0) reportId = reportInfo.Id;
            #endregion
            #region Adjunto
            // The layout is refreshed under the same flag as the definition. A report whose
            // ActualizarPorChk is false keeps its stored attachment unchanged.
            if (reportInfo.ActualizarPorChk)
            {
                // The layout bytes come from the assembly resources and replace the stored file
                // content as a whole.
                byte[] fileData = Resources.Ventas_Cliente_80_20;

                //Obtiene el Adjunto anterior.
                CLS_FileAttach bll_FileAttach = new CLS_FileAttach();
                // The existing attachment is looked up by the pair REPORTS and reportId. That pair
                // is what ties the layout file to this report.
                fileInfo = bll_FileAttach.GetFileAttach("REPORTS", reportId, false);

                // A null result or a non-positive Id means no attachment was found. The new one is
                // built already pointing at this report.
                if (fileInfo == null || fileInfo.Id <= 0)
                {
                    fileInfo = new
                          CLS_FileAttachInfo
                    {
                        ProgramSec = "REPORTS",
                        IdSec = reportId
                    };
                }
                // ProgramSec and IdSec are set again on both paths, so the object saved below
                // always carries the same pair it was looked up by.
                fileInfo.ProgramSec = "REPORTS";
                fileInfo.IdSec = reportId;

                // AttachDate records the time of this refresh, not of the first upload.
                fileInfo.AttachDate = DateTime.Now;
                fileInfo.FileName = "AuditaNET_86.rpt";
                // The whole byte array from the resource becomes the attachment content.
                fileInfo.FileData = fileData;

                // The attachment is saved whether it was found or newly built, so each
                // save-enabled run rewrites the layout.
                bll_FileAttach.Save(fileInfo);
            }
            #endregion
            // Returns 0 when the definition was neither saved nor found with a positive Id.
            return reportId;
        }

        /// <summary>
        /// Follows the same steps as getOrCreateReportVentasCliente8020 but reads the _COM_ tables.
        /// Its key, description and layout differ, while the date prompts and the attachment
        /// handling are the same.
        /// </summary>
        public int getOrCreateReportComprasProveedor8020()
        {
            CLS_ReportInfo reportInfo;
            CLS_FileAttachInfo fileInfo;

            int reportId = 0;

            // The ranking query mirrors the customer version over Fact02_COM_0, NOC_FACT01_COM_0
            // and Conceptos_COM_0. LEN(Serie)<4 keeps series of up to three characters, so FAC
            // passes and FACT does not. A NULL Serie makes both the NOT IN and the LEN test
            // unknown, so those vouchers drop out. The result column is named Proveedor instead of
            // Cliente.
            String query = @"without xmlnamespaces 
(DEFAULT 'http://www.sat.gob.mx/cfd/3') 
select t.NombreEmisor as Proveedor,
isnull(sum(n.SalarioDiarioIntegradoVigente),0) + isnull(sum(t.DescuentosComprobanteSinIVA),0) + isnull(sum(t.DescuentosDetalleSinIVA),0) + isnull(sum(t.DescuentosSinIVA),0) + isnull(sum(t.SubtotalComprobanteSinIVA),0) + isnull(sum(t.SubtotalDetalleSinIVA),0) + isnull(sum(t.SubtotalSinIVA),0) + isnull(sum(t.ValorTotalDescuentosSinIVA),0) + isnull(sum(t.ValorTotalSubtotalSinIVA),0) as Monto
--sum(isnull(t.SubtotalSinIVA, 0))+sum(isnull(t.SubtotalComprobanteSinIVA, 0)+isnull(t.SubtotalDetalleSinIVA, 0))-(SUM(ISNULL(T.ValorTotalDescuentosSinIVA, 0)) + SUM(ISNULL(T.DescuentosDetalleSinIVA, 0)) + SUM(ISNULL(T.DescuentosComprobanteSinIVA, 0))) as Monto
from
(
select [top].EstatusVenta,(case when [top].SubtotalSinIVA>0 then [top].SubtotalSinIVA else [top].ValorTotalSubtotalSinIVA end) as ValorTotalSubtotalSinIVA,isnull(NombreEmisor, 'SIN NOMBRE') as NombreEmisor,isnull(SubtotalComprobanteSinIVA, 0) as SubtotalComprobanteSinIVA,
isnull(sum(SubtotalDetalleSinIVA), 0) as SubtotalDetalleSinIVA,(case when [top].DescuentosSinIVA>0 then [top].DescuentosSinIVA else [top].ValorTotalDescuentosSinIVA end) as ValorTotalDescuentosSinIVA,
isnull(sum(DescuentosComprobanteSinIVA), 0) as DescuentosComprobanteSinIVA, isnull(sum(DescuentosDetalleSinIVA), 0) as DescuentosDetalleSinIVA
from Fact02_COM_0 [fact]
left outer join(select [c].Id,[s].EstatusVenta,sum(Noc.Descuento) as DescuentosComprobanteSinIVA,sum(Noc.Subtotal) as SubtotalComprobanteSinIVA
                from Fact02_COM_0 [c]
				left outer join NOC_FACT_0 [n] on [c].Id = [n].Id_Comprobante AND [c].NumCertificadoCSD = [n].NumCertificadoCSD
				left outer join NOC_FACT01_COM_0 [noc] on [n].Id_Referencia = [noc].Id AND [n].NumCertificadoCSD = [noc].NumCertificadoCSD
				left outer join SAT_ESTATUS_VENTA_0 [s] on [c].EstatusVenta_Sat = [s].EstatusVenta
				left outer join Zalrevik_Zalrevik_02_Origenes_0 [o] on [c].Origen = [o].Clave
				--left outer join Conceptos_COM_0 [Concepto] on [c].Id = [concepto].Id_Referencia AND [c].NumCertificadoCSD = [concepto].NumCertificadoCSD
				where [o].Clave not in ('EP', 'EN') 
				and [c].Serie not in ('PM-PNóminaVale','Nómina') and len([c].Serie)<4
				group by [c].Id, [s].EstatusVenta) [faltantes] on [fact].Id = [faltantes].Id
left outer join(select [c].Id,[e].EstatusVenta, sum(Concepto.ValorUnitario) [ValorTotalSubtotalSinIVA], 
count(Distinct [concepto].Id) [NumConceptos], 
sum([concepto].Descuento) [ValorTotalDescuentosSinIVA], 
max([concepto].Descuento) [ValorUnitarioMaximoDescuentosSinIVA],
max(Concepto.Descripcion) [DescripcionMaximoDescuentosSinIVA],
max(Concepto.NoIdentificacion) NoIdentificacionMaximoDescuentosSinIVA
from Fact02_COM_0 [c]
left outer join Conceptos_COM_0 [Concepto] on [concepto].Id_Referencia = [c].Id AND [concepto].NumCertificadoCSD = [c].NumCertificadoCSD
left outer join SAT_ESTATUS_VENTA_0 [e] on [c].EstatusVenta_Sat = [e].EstatusVenta
where [c].Serie not in ('PM-PNóminaVale','Nómina') and len([c].Serie)<4
group by [c].Id, [e].EstatusVenta) [top] on [top].EstatusVenta = [fact].EstatusVenta  and isnull([top].Id, 0) = isnull([faltantes].Id, 0) where [fact].EstatusVenta = 1 and [fact].Id_Origen not in ('EP', 'EN') and [fact].Serie not in ('PM-PNóminaVale','Nómina') and LEN([fact].Serie)<4
group by NombreEmisor 
) t left join Fact02_COM_0 fact02 ON fact02.NombreEmisor= t.NombreEmisor
left OUTER join RET_NOM01_0 n
ON n.FechaFinalPago <= @FechaFin
and DATEADD(DAY, -10,n.FechaInicioRelLaboral) >= GETDATE() 
where fact02.FechaEmision between @FechaInicio and @FechaFin and t.NombreEmisor is not null
group by t.NombreEmisor
having (isnull(sum(n.SalarioDiarioIntegradoVigente),0) + isnull(sum(t.DescuentosComprobanteSinIVA),0) + isnull(sum(t.DescuentosDetalleSinIVA),0) + isnull(sum(t.DescuentosSinIVA),0) + isnull(sum(t.SubtotalComprobanteSinIVA),0) + isnull(sum(t.SubtotalDetalleSinIVA),0) + isnull(sum(t.SubtotalSinIVA),0) + isnull(sum(t.ValorTotalDescuentosSinIVA),0) + isnull(sum(t.ValorTotalSubtotalSinIVA),0)) >{0} order by Monto desc";

            #region Reporte
            CLS_ReportBAL bll_Report = new CLS_ReportBAL();
            // A separate catalog key, so this report is stored and updated independently of the
            // customer ranking.
            var reportKey = "Comprobantes_Galletec_Proveedores_Pareto_8020";

            // Inicializa informacion del reporte.
            reportInfo = bll_Report.GetReport(reportKey);
            if (reportInfo == null || reportInfo.Id <= 0)
                reportInfo = new CLS_ReportInfo();
            reportInfo.Name = reportKey;
            reportInfo.Description = "80/20 - Compras por Proveedor";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.Default;
            // As with the customer ranking, the {0} threshold and the date parameters are stored
            // unresolved.
            reportInfo.SQLStatement = query;

            // Inicializa -> Preguntas del Reporte.
            List<CLS_ReportQuestionInfo> reportQuestionList =
                    new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo reportQuestionInfoAddFields =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields.FilterName = "DateFrom";
            reportQuestionInfoAddFields.FilterPrompt =
                "Ingrese la fecha de inicio";
            reportQuestionInfoAddFields.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields2 =
                        new CLS_ReportQuestionInfo();
            // The end date is the second prompt, after the start date, matching the order used by
            // the customer version.
            reportQuestionInfoAddFields2.FilterName = "DateTo";
            reportQuestionInfoAddFields2.FilterPrompt =
                "Ingrese la fecha de fin";
            reportQuestionInfoAddFields2.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields2.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields2.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields2);
            // Finaliza -> Preguntas del Reporte.

            if (reportInfo.ActualizarPorChk)
                reportId = bll_Report.Save(reportInfo,
                                                reportQuestionList);

            // The found Id takes precedence over the value Save returned.
            if (reportInfo.Id > 0) reportId = reportInfo.Id;
            #endregion
            #region Adjunto
            // The layout attachment is only refreshed when the definition itself is saved.
            if (reportInfo.ActualizarPorChk)
            {
                // Takes the supplier ranking layout from the resources; it is stored under this
                // report's own id.
                byte[] fileData = Resources.Compras_Proveedores_80_20;

                //Obtiene el Adjunto anterior.
                CLS_FileAttach bll_FileAttach = new CLS_FileAttach();
                fileInfo = bll_FileAttach.GetFileAttach("REPORTS", reportId, false);

                // A missing attachment is created with ProgramSec and IdSec already set. An
                // existing one is reused and overwritten below.
                if (fileInfo == null || fileInfo.Id <= 0)
                {
                    fileInfo = new
                          CLS_FileAttachInfo
                    {
                        ProgramSec = "REPORTS",
                        IdSec = reportId
                    };
                }
                fileInfo.ProgramSec = "REPORTS";
                fileInfo.IdSec = reportId;

                fileInfo.AttachDate = DateTime.Now;
                // FileName differs from the customer ranking's, so the two stored layouts carry
                // distinct names.
                fileInfo.FileName = "AuditaNET_86_ProveedorByFecha.rpt";
                fileInfo.FileData = fileData;

                bll_FileAttach.Save(fileInfo);
            }
            #endregion
            return reportId;
        }

        /// <summary>
        /// Registers a totals-by-series report over Fact02_0 with one date prompt and a layout
        /// attachment, using the same find, overwrite and conditional save steps as the ranking
        /// reports.
        /// </summary>
        public int getOrCreateReportVentasTotales()
        {
            CLS_ReportInfo reportInfo;
            CLS_FileAttachInfo fileInfo;

            int reportId = 0;

            // Groups vouchers by Serie and EstatusVenta. Cancelled vouchers are counted but add
            // nothing to the amounts: with three vouchers where one has StatusDescarga Cancelado
            // and Total 100 and the others 50 and 70, Registros is 3 and Total is 120. A NULL
            // StatusDescarga becomes an empty string, so it counts as not cancelled.
            String query = @"without xmlnamespaces 
(DEFAULT 'http://www.sat.gob.mx/cfd/3') select #fact.Serie,#fact.EstatusVenta,count(distinct #fact.Id) as Registros
,sum(case when isnull(#fact.StatusDescarga,'')!='Cancelado' then isnull(#fact.SubTotal,0) else 0 end) SubTotal 
,sum(case when isnull(#fact.StatusDescarga,'')!='Cancelado' then isnull(#fact.Descuento,0) else 0 end) Descuento 
,sum(case when isnull(#fact.StatusDescarga,'')!='Cancelado' then isnull(#fact.Total,0) else 0 end) Total 
from Fact02_0 #fact left outer join SAT_ESTATUS_VENTA_0 #estatus on #fact.EstatusVenta_Sat = #estatus.EstatusVenta 
where #fact.FechaEmision Between @FechaInicio and @FechaFin and #fact.Id_Origen not in ('EP','EN') and Serie not in ('PM-PNóminaVale','Nómina') and LEN(Serie)<4 
group by #fact.Serie,#fact.EstatusVenta order by #fact.Serie";

            #region Reporte
            CLS_ReportBAL bll_Report = new CLS_ReportBAL();
            // Catalog key for the sales totals definition. Changing it makes the next call
            // register a separate report.
            var reportKey = "Comprobantes_Galletec_Total_Ventas";

            // Inicializa informacion del reporte.
            reportInfo = bll_Report.GetReport(reportKey);
            if (reportInfo == null || reportInfo.Id <= 0)
                reportInfo = new CLS_ReportInfo();
            reportInfo.Name = reportKey;
            reportInfo.Description = "Ventas Totales - SAT";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.Default;
            reportInfo.SQLStatement = query;

            // Inicializa -> Preguntas del Reporte.
            List<CLS_ReportQuestionInfo> reportQuestionList =
                    new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo reportQuestionInfoAddFields =
                        new CLS_ReportQuestionInfo();
            // This definition registers a single prompt, the start date.
            reportQuestionInfoAddFields.FilterName = "DateFrom";
            reportQuestionInfoAddFields.FilterPrompt =
                "Ingrese la fecha de inicio";
            reportQuestionInfoAddFields.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields);
            // Finaliza -> Preguntas del Reporte.

            if (reportInfo.ActualizarPorChk)
                reportId = bll_Report.Save(reportInfo,
                                                reportQuestionList);

            // The found Id replaces the saved one, keeping the attachment below tied to the
            // existing report.
            if (reportInfo.Id > 0) reportId = reportInfo.Id;
            #endregion
            #region Adjunto
            if (reportInfo.ActualizarPorChk)
            {
                // Layout bytes for the totals report, taken from the resources.
                byte[] fileData = Resources.Ventas_Totales03;

                //Obtiene el Adjunto anterior.
                CLS_FileAttach bll_FileAttach = new CLS_FileAttach();
                fileInfo = bll_FileAttach.GetFileAttach("REPORTS", reportId, false);

                if (fileInfo == null || fileInfo.Id <= 0)
                {
                    fileInfo = new
                          CLS_FileAttachInfo
                    {
                        ProgramSec = "REPORTS",
                        IdSec = reportId
                    };
                }
                fileInfo.ProgramSec = "REPORTS";
                fileInfo.IdSec = reportId;

                fileInfo.AttachDate = DateTime.Now;
                // The stored file name for this layout. It is set on every refresh, so a renamed
                // file in the catalog is reset here.
                fileInfo.FileName = "AudNetVentsTotales.rpt";
                fileInfo.FileData = fileData;

                bll_FileAttach.Save(fileInfo);
            }
            #endregion
            return reportId;
        }
        /// <summary>
        /// Registers the yearly summary with SQL taken unchanged from the resources and three
        /// required prompts. It has no layout attachment, so only the report definition is written.
        /// </summary>
        public int GetOrCreateResumenAnual()
        {
            CLS_ReportInfo reportInfo;

            CLS_MAESTRA dal_Maestra = new CLS_MAESTRA();
            int reportId = 0;

            // The resource SQL is stored without table substitution, so the table names inside it
            // stay as written.
            string query = Resources.scr_ResumenAnual;

            #region Reporte
            CLS_ReportBAL bll_Report = new CLS_ReportBAL();
            var reportKey = "AuditaNET_AnualSum";

            // Inicializa informacion del reporte.
            reportInfo = bll_Report.GetReport(reportKey);
            // The not-found test treats null and non-positive Id alike before the fields are
            // overwritten.
            if (reportInfo == null || reportInfo.Id <= 0)
                reportInfo = new CLS_ReportInfo();
            reportInfo.Name = reportKey;
            reportInfo.Description = "Resumen Anual";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.Default;
            reportInfo.SQLStatement = query;

            // Inicializa -> Preguntas del Reporte.
            List<CLS_ReportQuestionInfo> reportQuestionList =
                    new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo reportQuestionInfoAddFields =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields.FilterName = "DateFrom";
            reportQuestionInfoAddFields.FilterPrompt =
                "Ingrese la fecha de inicio";
            reportQuestionInfoAddFields.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields2 =
                        new CLS_ReportQuestionInfo();
            // The second prompt asks for IdAduana, entered as a required alphanumeric value.
            reportQuestionInfoAddFields2.FilterName = "IdAduana";
            reportQuestionInfoAddFields2.FilterPrompt =
                "Ingrese el id de aduana";
            // The Alphanumeric field-type key is used here instead of the plain one, so this
            // prompt differs in type from the date prompt above.
            reportQuestionInfoAddFields2.FieldType = "get_LocalString_List_eFieldType_Alphanumeric";
            reportQuestionInfoAddFields2.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields2.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields2);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields3 =
                        new CLS_ReportQuestionInfo();
            // The third prompt, Revision, is also required, so all three values are requested
            // before the report runs.
            reportQuestionInfoAddFields3.FilterName = "Revision";
            reportQuestionInfoAddFields3.FilterPrompt =
                "Ingrese una revision";
            reportQuestionInfoAddFields3.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields3.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields3.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields3);
            // Finaliza -> Preguntas del Reporte.

            if (reportInfo.ActualizarPorChk)
                reportId = bll_Report.Save(reportInfo,
                                                reportQuestionList);

            if (reportInfo.Id > 0) reportId = reportInfo.Id;
            #endregion

            // Returns the saved or found id, or 0 when neither applies.
            return reportId;
        }

        /// <summary>
        /// Same shape as GetOrCreateResumenAnual, with a payments script and a fourth required
        /// prompt named Filtro. The script's PrefixAuditoria token is replaced by the resolved
        /// header table name first.
        /// </summary>
        public int GetOrCreateResumenAnualPagos()
        {
            CLS_ReportInfo reportInfo;

            CLS_MAESTRA dal_Maestra = new CLS_MAESTRA();
            int reportId = 0;

            string query = Resources.scr_ResumenAnualPagos;
            // The header table name for aud_AUDITORIA_INFO is resolved to replace the
            // PrefixAuditoria token in the script.
            var tableName = dal_Maestra.GetHeaderTableName("aud_AUDITORIA_INFO"); ;
            // The substitution only happens when a name comes back. With a null or empty lookup
            // the saved SQL keeps the literal token PrefixAuditoria; with a resolved name T1,
            // every PrefixAuditoria becomes T1.
            if (!string.IsNullOrEmpty(tableName))
                query = query.Replace("PrefixAuditoria", tableName);

            #region Reporte
            CLS_ReportBAL bll_Report = new CLS_ReportBAL();
            var reportKey = "AuditaNET_AnualSum_Payments";

            // Inicializa informacion del reporte.
            reportInfo = bll_Report.GetReport(reportKey);
            if (reportInfo == null || reportInfo.Id <= 0)
                reportInfo = new CLS_ReportInfo();
            reportInfo.Name = reportKey;
            reportInfo.Description = "Resumen Anual Pagos";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.Default;
            reportInfo.SQLStatement = query;

            // Inicializa -> Preguntas del Reporte.
            List<CLS_ReportQuestionInfo> reportQuestionList =
                    new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo reportQuestionInfoAddFields =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields.FilterName = "DateFrom";
            reportQuestionInfoAddFields.FilterPrompt =
                "Ingrese la fecha de inicio";
            reportQuestionInfoAddFields.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields2 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields2.FilterName = "IdAduana";
            reportQuestionInfoAddFields2.FilterPrompt =
                "Ingrese el id de aduana";
            reportQuestionInfoAddFields2.FieldType = "get_LocalString_List_eFieldType_Alphanumeric";
            reportQuestionInfoAddFields2.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields2.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields2);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields3 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields3.FilterName = "Revision";
            reportQuestionInfoAddFields3.FilterPrompt =
                "Ingrese una revision";
            reportQuestionInfoAddFields3.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields3.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields3.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields3);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields4 =
                        new CLS_ReportQuestionInfo();
            // Filtro is the fourth required prompt. It is alphanumeric like IdAduana.
            reportQuestionInfoAddFields4.FilterName = "Filtro";
            reportQuestionInfoAddFields4.FilterPrompt =
                "Ingrese el valor del filtro";
            reportQuestionInfoAddFields4.FieldType = "get_LocalString_List_eFieldType_Alphanumeric";
            reportQuestionInfoAddFields4.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields4.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields4);
            // Finaliza -> Preguntas del Reporte.

            if (reportInfo.ActualizarPorChk)
                reportId = bll_Report.Save(reportInfo,
                                                reportQuestionList);

            // The found Id takes precedence over the return value of Save.
            if (reportInfo.Id > 0) reportId = reportInfo.Id;
            #endregion

            return reportId;
        }

        /// <summary>
        /// Identical in flow to GetOrCreateResumenAnualPagos; only the resource script, the catalog
        /// key and the description differ.
        /// </summary>
        public int GetOrCreateResumenAnualPagos2()
        {
            CLS_ReportInfo reportInfo;

            CLS_MAESTRA dal_Maestra = new CLS_MAESTRA();
            int reportId = 0;

            // Uses the second payments script. The same conditional PrefixAuditoria substitution
            // follows.
            string query = Resources.scr_ResumenAnualPagos2;
            var tableName = dal_Maestra.GetHeaderTableName("aud_AUDITORIA_INFO"); ;
            if (!string.IsNullOrEmpty(tableName))
                query = query.Replace("PrefixAuditoria", tableName);

            #region Reporte
            CLS_ReportBAL bll_Report = new CLS_ReportBAL();
            // A distinct key keeps this definition separate from the plain yearly payments report.
            var reportKey = "AuditaNET_AnualSum_Payments_FOLIOVENTA";

            // Inicializa informacion del reporte.
            reportInfo = bll_Report.GetReport(reportKey);
            if (reportInfo == null || reportInfo.Id <= 0)
                reportInfo = new CLS_ReportInfo();
            reportInfo.Name = reportKey;
            reportInfo.Description = "Resumen Anual Pagos FolioVenta";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.Default;
            reportInfo.SQLStatement = query;

            // Inicializa -> Preguntas del Reporte.
            List<CLS_ReportQuestionInfo> reportQuestionList =
                    new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo reportQuestionInfoAddFields =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields.FilterName = "DateFrom";
            reportQuestionInfoAddFields.FilterPrompt =
                "Ingrese la fecha de inicio";
            reportQuestionInfoAddFields.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields2 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields2.FilterName = "IdAduana";
            reportQuestionInfoAddFields2.FilterPrompt =
                "Ingrese el id de aduana";
            reportQuestionInfoAddFields2.FieldType = "get_LocalString_List_eFieldType_Alphanumeric";
            reportQuestionInfoAddFields2.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields2.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields2);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields3 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields3.FilterName = "Revision";
            reportQuestionInfoAddFields3.FilterPrompt =
                "Ingrese una revision";
            reportQuestionInfoAddFields3.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields3.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields3.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields3);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields4 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields4.FilterName = "Filtro";
            reportQuestionInfoAddFields4.FilterPrompt =
                "Ingrese el valor del filtro";
            reportQuestionInfoAddFields4.FieldType = "get_LocalString_List_eFieldType_Alphanumeric";
            reportQuestionInfoAddFields4.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields4.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields4);
            // Finaliza -> Preguntas del Reporte.

            if (reportInfo.ActualizarPorChk)
                reportId = bll_Report.Save(reportInfo,
                                                reportQuestionList);

            if (reportInfo.Id > 0) reportId = reportInfo.Id;
            #endregion

            return reportId;
        }

        /// <summary>
        /// Registers the monthly summary with five required prompts, saved in the order DateFrom,
        /// FechaInicial, TipoCambio, IdAduana, Revision. The list order follows the Add calls, not
        /// the numbering of the variable names.
        /// </summary>
        public int GetOrCreateResumenMensual()
        {
            CLS_ReportInfo reportInfo;

            CLS_MAESTRA dal_Maestra = new CLS_MAESTRA();
            int reportId = 0;

            // The monthly summary SQL comes from the resources with no table substitution.
            string query = Resources.scr_AuditaNet_ResumenMensual;

            #region Reporte
            CLS_ReportBAL bll_Report = new CLS_ReportBAL();
            var reportKey = "AuditaNET_ResumenMensual";

            // Inicializa informacion del reporte.
            reportInfo = bll_Report.GetReport(reportKey);
            if (reportInfo == null || reportInfo.Id <= 0)
                reportInfo = new CLS_ReportInfo();
            reportInfo.Name = reportKey;
            reportInfo.Description = "Resumen Mensual";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.Default;
            reportInfo.SQLStatement = query;

            // Inicializa -> Preguntas del Reporte.
            List<CLS_ReportQuestionInfo> reportQuestionList =
                    new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo reportQuestionInfoAddFields =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields.FilterName = "DateFrom";
            reportQuestionInfoAddFields.FilterPrompt =
                "Ingrese la fecha de inicio";
            reportQuestionInfoAddFields.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields4 =
                        new CLS_ReportQuestionInfo();
            // FechaInicial is added second, right after DateFrom, although its variable is
            // numbered 4.
            reportQuestionInfoAddFields4.FilterName = "FechaInicial";
            reportQuestionInfoAddFields4.FilterPrompt =
                "Ingrese la fecha inicial";
            reportQuestionInfoAddFields4.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields4.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields4.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields4);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields3 =
                        new CLS_ReportQuestionInfo();
            // TipoCambio becomes the third prompt and is entered through the plain field type.
            reportQuestionInfoAddFields3.FilterName = "TipoCambio";
            reportQuestionInfoAddFields3.FilterPrompt =
                "Ingrese el tipo de cambio";
            reportQuestionInfoAddFields3.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields3.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields3.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields3);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields5 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields5.FilterName = "IdAduana";
            reportQuestionInfoAddFields5.FilterPrompt =
                "Ingrese el id de aduana";
            reportQuestionInfoAddFields5.FieldType = "get_LocalString_List_eFieldType_Alphanumeric";
            reportQuestionInfoAddFields5.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields5.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields5);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields6 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields6.FilterName = "Revision";
            reportQuestionInfoAddFields6.FilterPrompt =
                "Ingrese una revision";
            reportQuestionInfoAddFields6.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields6.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields6.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields6);
            // Finaliza -> Preguntas del Reporte.


            if (reportInfo.ActualizarPorChk)
                reportId = bll_Report.Save(reportInfo,
                                                reportQuestionList);

            if (reportInfo.Id > 0) reportId = reportInfo.Id;
            #endregion

            return reportId;
        }

        /// <summary>
        /// Registers the monthly cancellations summary under the public constant key, with four
        /// required prompts. Compared with the monthly summary there is no TipoCambio prompt.
        /// </summary>
        public int GetOrCreateResumenMensualCancelados()
        {
            CLS_ReportInfo reportInfo;

            CLS_MAESTRA dal_Maestra = new CLS_MAESTRA();
            int reportId = 0;

            string query = Resources.scr_AuditaNET_ResumenMensualCancelados;

            #region Reporte
            CLS_ReportBAL bll_Report = new CLS_ReportBAL();
            // Uses the class constant rather than a literal, so other code can fetch this report
            // with the same key.
            var reportKey = ResumenMensualCanceladosReportName;

            // Inicializa informacion del reporte.
            reportInfo = bll_Report.GetReport(reportKey);
            if (reportInfo == null || reportInfo.Id <= 0)
                reportInfo = new CLS_ReportInfo();
            reportInfo.Name = reportKey;
            // The description text is written to the catalog on every save.
            reportInfo.Description = "Resumen Mensual de canceled";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.Default;
            reportInfo.SQLStatement = query;

            // Inicializa -> Preguntas del Reporte.
            List<CLS_ReportQuestionInfo> reportQuestionList =
                    new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo reportQuestionInfoAddFields =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields.FilterName = "DateFrom";
            reportQuestionInfoAddFields.FilterPrompt =
                "Ingrese la fecha de inicio";
            reportQuestionInfoAddFields.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields4 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields4.FilterName = "FechaInicial";
            reportQuestionInfoAddFields4.FilterPrompt =
                "Ingrese la fecha inicial";
            reportQuestionInfoAddFields4.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields4.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields4.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields4);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields5 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields5.FilterName = "IdAduana";
            reportQuestionInfoAddFields5.FilterPrompt =
                "Ingrese el id de aduana";
            reportQuestionInfoAddFields5.FieldType = "get_LocalString_List_eFieldType_Alphanumeric";
            reportQuestionInfoAddFields5.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields5.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields5);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields6 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields6.FilterName = "Revision";
            reportQuestionInfoAddFields6.FilterPrompt =
                "Ingrese una revision";
            reportQuestionInfoAddFields6.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields6.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields6.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields6);

            // Finaliza -> Preguntas del Reporte.


            if (reportInfo.ActualizarPorChk)
                reportId = bll_Report.Save(reportInfo,
                                                reportQuestionList);

            if (reportInfo.Id > 0) reportId = reportInfo.Id;
            #endregion

            return reportId;
        }

        /// <summary>
        /// Registers an audit report whose SQL comes unchanged from the resources, with date range,
        /// IdAduana and Revision prompts, all required.
        /// </summary>
        public int GetOrCreateReporteAuditoria()
        {
            CLS_ReportInfo reportInfo;

            CLS_MAESTRA dal_Maestra = new CLS_MAESTRA();
            int reportId = 0;

            // scr_Auditar4 is stored as is, with no table-name substitution.
            string query = Resources.scr_Auditar4;

            #region Reporte
            CLS_ReportBAL bll_Report = new CLS_ReportBAL();
            var reportKey = "AuditaNET_Diferencia_Bi";

            // Inicializa informacion del reporte.
            reportInfo = bll_Report.GetReport(reportKey);
            if (reportInfo == null || reportInfo.Id <= 0)
                reportInfo = new CLS_ReportInfo();
            reportInfo.Name = reportKey;
            reportInfo.Description = "Reporte auditoria sin impuestos";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.Default;
            reportInfo.SQLStatement = query;

            // Inicializa -> Preguntas del Reporte.
            List<CLS_ReportQuestionInfo> reportQuestionList =
                    new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo reportQuestionInfoAddFields =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields.FilterName = "DateFrom";
            reportQuestionInfoAddFields.FilterPrompt =
                "Ingrese la fecha de inicio";
            reportQuestionInfoAddFields.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields2 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields2.FilterName = "DateTo";
            reportQuestionInfoAddFields2.FilterPrompt =
                "Ingrese la fecha de fin";
            reportQuestionInfoAddFields2.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields2.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields2.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields2);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields3 =
                        new CLS_ReportQuestionInfo();
            // Here IdAduana uses the plain field type, while the yearly summaries register it as
            // alphanumeric.
            reportQuestionInfoAddFields3.FilterName = "IdAduana";
            reportQuestionInfoAddFields3.FilterPrompt =
                "Ingrese el id de aduana";
            reportQuestionInfoAddFields3.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields3.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields3.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields3);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields4 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields4.FilterName = "Revision";
            reportQuestionInfoAddFields4.FilterPrompt =
                "Ingrese una revision";
            // Revision uses the Alphanumeric field type in this report.
            reportQuestionInfoAddFields4.FieldType = "get_LocalString_List_eFieldType_Alphanumeric";
            reportQuestionInfoAddFields4.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields4.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields4);

            // Finaliza -> Preguntas del Reporte.


            if (reportInfo.ActualizarPorChk)
                reportId = bll_Report.Save(reportInfo,
                                                reportQuestionList);

            if (reportInfo.Id > 0) reportId = reportInfo.Id;
            #endregion

            return reportId;
        }

        /// <summary>
        /// A second audit report that shares the description of GetOrCreateReporteAuditoria but
        /// uses scr_Auditar2 and resolved invoice and payroll table names. It is kept apart by its
        /// own catalog key.
        /// </summary>
        public int GetOrCreateReporteAuditoria2()
        {
            CLS_ReportInfo reportInfo;

            CLS_MAESTRA dal_Maestra = new CLS_MAESTRA();
            int reportId = 0;
            // Both placeholder names are resolved before the script is loaded, so the replacements
            // below can run in one chain.
            var fact02 = dal_Maestra.GetHeaderTableName("FACT02_0");
            var nom01 = dal_Maestra.GetHeaderTableName("NOM01_0");
            // FACT02_0 and NOM01_0 share no text, so the two chained replacements give the same
            // script in either order.
            string query = Resources.scr_Auditar2.Replace("FACT02_0", fact02).Replace("NOM01_0", nom01);

            #region Reporte
            CLS_ReportBAL bll_Report = new CLS_ReportBAL();
            var reportKey = "AuditaNET_Diferencia_Bi2";

            // Inicializa informacion del reporte.
            reportInfo = bll_Report.GetReport(reportKey);
            if (reportInfo == null || reportInfo.Id <= 0)
                reportInfo = new CLS_ReportInfo();
            reportInfo.Name = reportKey;
            reportInfo.Description = "Reporte auditoria sin impuestos";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.Default;
            reportInfo.SQLStatement = query;

            // Inicializa -> Preguntas del Reporte.
            List<CLS_ReportQuestionInfo> reportQuestionList =
                    new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo reportQuestionInfoAddFields =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields.FilterName = "DateFrom";
            reportQuestionInfoAddFields.FilterPrompt =
                "Ingrese la fecha de inicio";
            reportQuestionInfoAddFields.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields2 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields2.FilterName = "DateTo";
            reportQuestionInfoAddFields2.FilterPrompt =
                "Ingrese la fecha de fin";
            reportQuestionInfoAddFields2.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields2.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields2.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields2);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields3 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields3.FilterName = "IdAduana";
            reportQuestionInfoAddFields3.FilterPrompt =
                "Ingrese el id de aduana";
            reportQuestionInfoAddFields3.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields3.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields3.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields3);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields4 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields4.FilterName = "Revision";
            reportQuestionInfoAddFields4.FilterPrompt =
                "Ingrese una revision";
            reportQuestionInfoAddFields4.FieldType = "get_LocalString_List_eFieldType_Alphanumeric";
            reportQuestionInfoAddFields4.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields4.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields4);

            // Finaliza -> Preguntas del Reporte.


            if (reportInfo.ActualizarPorChk)
                reportId = bll_Report.Save(reportInfo,
                                                reportQuestionList);

            if (reportInfo.Id > 0) reportId = reportInfo.Id;
            #endregion

            return reportId;
        }

        /// <summary>
        /// Registers the audit report built from scr_AuditarNomina with only a required date range.
        /// Its NOM01_0 and RET01_0 placeholders are replaced by resolved table names first.
        /// </summary>
        public int GetOrCreateReporteAuditoriaNomina()
        {
            CLS_ReportInfo reportInfo;

            int reportId = 0;
            CLS_MAESTRA dal_Maestra = new CLS_MAESTRA();
            dal_Maestra.GetHeaderTableName("aud_AUDITORIA_INFO");
            // Resolved names for the two placeholders the script contains.
            var NOM01 = dal_Maestra.GetHeaderTableName("NOM01_0");
            var RET = dal_Maestra.GetHeaderTableName("RET01_0");

            // Both tokens are replaced everywhere they appear. Neither contains the other, so the
            // order of the two calls does not matter.
            string query = Resources.scr_AuditarNomina.Replace("NOM01_0", NOM01).Replace("RET01_0", RET);
            #region Reporte
            CLS_ReportBAL bll_Report = new CLS_ReportBAL();
            var reportKey = "AuditaNET_Audit_Pagos";

            // Inicializa informacion del reporte.
            reportInfo = bll_Report.GetReport(reportKey);
            if (reportInfo == null || reportInfo.Id <= 0)
                reportInfo = new CLS_ReportInfo();
            reportInfo.Name = reportKey;
            reportInfo.Description = "Reporte de auditoria sin facturas";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.Default;
            reportInfo.SQLStatement = query;

            // Inicializa -> Preguntas del Reporte.
            List<CLS_ReportQuestionInfo> reportQuestionList =
                    new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo reportQuestionInfoAddFields =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields.FilterName = "DateFrom";
            reportQuestionInfoAddFields.FilterPrompt =
                "Ingrese la fecha de inicio";
            reportQuestionInfoAddFields.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields2 =
                        new CLS_ReportQuestionInfo();
            // The end-date prompt closes this report's two-item list.
            reportQuestionInfoAddFields2.FilterName = "DateTo";
            reportQuestionInfoAddFields2.FilterPrompt =
                "Ingrese la fecha de fin";
            reportQuestionInfoAddFields2.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields2.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields2.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields2);
            // Finaliza -> Preguntas del Reporte.


            if (reportInfo.ActualizarPorChk)
                reportId = bll_Report.Save(reportInfo,
                                                reportQuestionList);

            if (reportInfo.Id > 0) reportId = reportInfo.Id;
            #endregion

            return reportId;
        }

        /// <summary>
        /// Registers the audit report with taxes, using SQL taken unchanged from the resources and
        /// the same four required prompts as GetOrCreateReporteAuditoria.
        /// </summary>
        public int GetOrCreateReporteAuditoriaConImpuestos()
        {
            CLS_ReportInfo reportInfo;

            CLS_MAESTRA dal_Maestra = new CLS_MAESTRA();
            int reportId = 0;

            // No substitution is applied to this script before it is saved.
            string query = Resources.scr_AuditarConImpuestos;

            #region Reporte
            CLS_ReportBAL bll_Report = new CLS_ReportBAL();
            var reportKey = "AuditaNET_ConImpuestos";

            // Inicializa informacion del reporte.
            reportInfo = bll_Report.GetReport(reportKey);
            if (reportInfo == null || reportInfo.Id <= 0)
                reportInfo = new CLS_ReportInfo();
            // A separate key from the audit reports above, so this definition is saved as its own
            // catalog row.
            reportInfo.Name = reportKey;
            reportInfo.Description = "Reporte auditoria";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.Default;
            reportInfo.SQLStatement = query;

            // Inicializa -> Preguntas del Reporte.
            List<CLS_ReportQuestionInfo> reportQuestionList =
                    new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo reportQuestionInfoAddFields =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields.FilterName = "DateFrom";
            reportQuestionInfoAddFields.FilterPrompt =
                "Ingrese la fecha de inicio";
            reportQuestionInfoAddFields.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields2 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields2.FilterName = "DateTo";
            reportQuestionInfoAddFields2.FilterPrompt =
                "Ingrese la fecha de fin";
            reportQuestionInfoAddFields2.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields2.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields2.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields2);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields3 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields3.FilterName = "IdAduana";
            reportQuestionInfoAddFields3.FilterPrompt =
                "Ingrese el id de aduana";
            reportQuestionInfoAddFields3.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields3.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields3.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields3);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields4 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields4.FilterName = "Revision";
            reportQuestionInfoAddFields4.FilterPrompt =
                "Ingrese una revision";
            reportQuestionInfoAddFields4.FieldType = "get_LocalString_List_eFieldType_Alphanumeric";
            reportQuestionInfoAddFields4.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields4.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields4);

            // Finaliza -> Preguntas del Reporte.


            if (reportInfo.ActualizarPorChk)
                reportId = bll_Report.Save(reportInfo,
                                                reportQuestionList);

            if (reportInfo.Id > 0) reportId = reportInfo.Id;
            #endregion

            return reportId;
        }
        public int getOrCreateReportComprasTotales()
        {
            CLS_ReportInfo reportInfo;
            CLS_FileAttachInfo fileInfo;

            int reportId = 0;

            // The verbatim string starts with a line break and indentation; T-SQL reads these as
            // whitespace. The statement totals Fact02_COM_0 per Serie and EstatusVenta, zeroing
            // the amounts of vouchers whose StatusDescarga is Cancelado while still counting them.
            String query = @"
            without xmlnamespaces 
            (DEFAULT 'http://www.sat.gob.mx/cfd/3') select #fact.Serie,#fact.EstatusVenta,count(distinct #fact.Id) as Registros
            ,sum(case when isnull(#fact.StatusDescarga,'')!='Cancelado' then isnull(#fact.SubTotal,0) else 0 end) SubTotal 
            ,sum(case when isnull(#fact.StatusDescarga,'')!='Cancelado' then isnull(#fact.Descuento,0) else 0 end) Descuento 
            ,sum(case when isnull(#fact.StatusDescarga,'')!='Cancelado' then isnull(#fact.Total,0) else 0 end) Total 
            from Fact02_COM_0 #fact left outer join SAT_ESTATUS_VENTA_0 #estatus on #fact.EstatusVenta_Sat = #estatus.EstatusVenta 
            where #fact.FechaEmision Between @FechaInicio and @FechaFin and #fact.Id_Origen not in ('EP','EN') and Serie not in ('PM-PNóminaVale','Nómina') and LEN(Serie)<4
            group by #fact.Serie,#fact.EstatusVenta order by #fact.Serie";

            #region Reporte
            CLS_ReportBAL bll_Report = new CLS_ReportBAL();
            // Catalog key for the purchase totals definition.
            var reportKey = "Comprobantes_Galletec_Total_Compras";

            // Inicializa informacion del reporte.
            reportInfo = bll_Report.GetReport(reportKey);
            if (reportInfo == null || reportInfo.Id <= 0)
                reportInfo = new CLS_ReportInfo();
            reportInfo.Name = reportKey;
            reportInfo.Description = "Compras Totales - SAT";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.Default;
            reportInfo.SQLStatement = query;

            // Inicializa -> Preguntas del Reporte.
            List<CLS_ReportQuestionInfo> reportQuestionList =
                    new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo reportQuestionInfoAddFields =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields.FilterName = "DateFrom";
            reportQuestionInfoAddFields.FilterPrompt =
                "Ingrese la fecha de inicio";
            reportQuestionInfoAddFields.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields);
            // Finaliza -> Preguntas del Reporte.

            if (reportInfo.ActualizarPorChk)
                reportId = bll_Report.Save(reportInfo,
                                                reportQuestionList);

            if (reportInfo.Id > 0) reportId = reportInfo.Id;
            #endregion
            #region Adjunto
            if (reportInfo.ActualizarPorChk)
            {
                // Layout bytes for the purchase totals report, taken from the resources.
                byte[] fileData = Resources.Compras_Totales02;

                //Obtiene el Adjunto anterior.
                CLS_FileAttach bll_FileAttach = new CLS_FileAttach();
                fileInfo = bll_FileAttach.GetFileAttach("REPORTS", reportId, false);

                if (fileInfo == null || fileInfo.Id <= 0)
                {
                    fileInfo = new
                          CLS_FileAttachInfo
                    {
                        ProgramSec = "REPORTS",
                        IdSec = reportId
                    };
                }
                fileInfo.ProgramSec = "REPORTS";
                fileInfo.IdSec = reportId;

                fileInfo.AttachDate = DateTime.Now;
                // The name stored with the layout file. Each refresh writes it again together with
                // the bytes.
                fileInfo.FileName = "AudNetComprasTotales.rpt";
                fileInfo.FileData = fileData;

                bll_FileAttach.Save(fileInfo);
            }
            #endregion
            return reportId;
        }
        /// <summary>
        /// Registers a summary report with one date prompt and a layout. Its statement text is the
        /// same as in getOrCreateReportComprasTotales; the two reports differ in key, description
        /// and attached layout.
        /// </summary>
        public int getOrCreateReportIngresosVsEgresos()
        {
            CLS_ReportInfo reportInfo;
            CLS_FileAttachInfo fileInfo;

            int reportId = 0;

            // Reads Fact02_COM_0 grouped by Serie and EstatusVenta, with the same exclusions of
            // origins EP and EN and of the listed series.
            String query = @"
            without xmlnamespaces 
            (DEFAULT 'http://www.sat.gob.mx/cfd/3') select #fact.Serie,#fact.EstatusVenta,count(distinct #fact.Id) as Registros
            ,sum(case when isnull(#fact.StatusDescarga,'')!='Cancelado' then isnull(#fact.SubTotal,0) else 0 end) SubTotal 
            ,sum(case when isnull(#fact.StatusDescarga,'')!='Cancelado' then isnull(#fact.Descuento,0) else 0 end) Descuento 
            ,sum(case when isnull(#fact.StatusDescarga,'')!='Cancelado' then isnull(#fact.Total,0) else 0 end) Total 
            from Fact02_COM_0 #fact left outer join SAT_ESTATUS_VENTA_0 #estatus on #fact.EstatusVenta_Sat = #estatus.EstatusVenta 
            where #fact.FechaEmision Between @FechaInicio and @FechaFin and #fact.Id_Origen not in ('EP','EN') and Serie not in ('PM-PNóminaVale','Nómina') and LEN(Serie)<4
            group by #fact.Serie,#fact.EstatusVenta order by #fact.Serie";

            #region Reporte
            CLS_ReportBAL bll_Report = new CLS_ReportBAL();
            // Own catalog key, so this definition and its attachment are stored apart from the
            // purchase totals report.
            var reportKey = "Total_Ingresos_Vs_Egresos";

            // Inicializa informacion del reporte.
            reportInfo = bll_Report.GetReport(reportKey);
            if (reportInfo == null || reportInfo.Id <= 0)
                reportInfo = new CLS_ReportInfo();
            reportInfo.Name = reportKey;
            reportInfo.Description = "Resumen Ingreso vs Egreso";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.Default;
            reportInfo.SQLStatement = query;

            // Inicializa -> Preguntas del Reporte.
            List<CLS_ReportQuestionInfo> reportQuestionList =
                    new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo reportQuestionInfoAddFields =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields.FilterName = "DateFrom";
            reportQuestionInfoAddFields.FilterPrompt =
                "Ingrese la fecha de inicio";
            reportQuestionInfoAddFields.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields);
            // Finaliza -> Preguntas del Reporte.

            if (reportInfo.ActualizarPorChk)
                reportId = bll_Report.Save(reportInfo,
                                                reportQuestionList);

            if (reportInfo.Id > 0) reportId = reportInfo.Id;
            #endregion
            #region Adjunto
            if (reportInfo.ActualizarPorChk)
            {
                // Layout bytes for this summary. The file stored under this report's id is
                // replaced whenever the definition is saved.
                byte[] fileData = Resources.ResumenIngresoVsEgreso01;

                //Obtiene el Adjunto anterior.
                CLS_FileAttach bll_FileAttach = new CLS_FileAttach();
                fileInfo = bll_FileAttach.GetFileAttach("REPORTS", reportId, false);

                if (fileInfo == null || fileInfo.Id <= 0)
                {
                    fileInfo = new
                          CLS_FileAttachInfo
                    {
                        ProgramSec = "REPORTS",
                        IdSec = reportId
                    };
                }
                fileInfo.ProgramSec = "REPORTS";
                fileInfo.IdSec = reportId;

                fileInfo.AttachDate = DateTime.Now;
                fileInfo.FileName = "AudNetResumenVentaVsCompra.rpt";
                fileInfo.FileData = fileData;

                bll_FileAttach.Save(fileInfo);
            }
            #endregion
            return reportId;
        }

        /// <summary>
        /// Ranks products sold by summed unit value, with a start and end date prompt and a layout
        /// attachment. It follows the same find, overwrite and conditional save steps as the other
        /// ranking reports.
        /// </summary>
        public int getOrCreateReportVentasProducto8020()
        {
            CLS_ReportInfo reportInfo;
            CLS_FileAttachInfo fileInfo;

            int reportId = 0;

            // Sums ValorUnitario as decimal(24,6) for each NoIdentificacion and Descripcion across
            // Fact02_0 vouchers in the date range, keeps sums above {0} and sorts them largest
            // first. A voucher with no concept rows gives a group with NULL keys and a NULL sum,
            // and NULL > {0} is not true, so that group is dropped.
            String query = @"without xmlnamespaces 
(DEFAULT 'http://www.sat.gob.mx/cfd/3') 
--select sum(cast(#concepto.ValorUnitario as decimal(24,6)))/ case when count(#fact.Id) > 0 then count(#fact.Id) else 1 end [Monto],NoIdentificacion,#concepto.Descripcion from Fact02_0 #fact 
select sum(cast(#concepto.ValorUnitario as decimal(24,6))) [Monto],NoIdentificacion,#concepto.Descripcion from Fact02_0 #fact 
left outer join Conceptos_0 #concepto on #fact.Id = #concepto.Id_Referencia AND #fact.NumCertificadoCSD = #concepto.NumCertificadoCSD 
left outer join SAT_ESTATUS_VENTA_0 #estatus on #fact.EstatusVenta_Sat = #estatus.EstatusVenta 
where #fact.FechaEmision Between @FechaInicio and @FechaFin and #fact.Id_Origen not in ('EP','EN') and #fact.Serie not in ('PM-PNóminaVale','Nómina') and LEN(Serie)<4 
group by NoIdentificacion,#concepto.Descripcion
having sum(cast(#concepto.ValorUnitario as decimal(24,6))) > {0}
order by [Monto] desc";

            #region Reporte
            CLS_ReportBAL bll_Report = new CLS_ReportBAL();
            // Catalog key for the product sales ranking.
            var reportKey = "AuditaNET_Products_Paretto_8020";

            // Inicializa informacion del reporte.
            reportInfo = bll_Report.GetReport(reportKey);
            if (reportInfo == null || reportInfo.Id <= 0)
                reportInfo = new CLS_ReportInfo();
            reportInfo.Name = reportKey;
            reportInfo.Description = "Reporte Acumulado 80 20 - Productos Ventas";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.Default;
            reportInfo.SQLStatement = query;

            // Inicializa -> Preguntas del Reporte.
            List<CLS_ReportQuestionInfo> reportQuestionList =
                    new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo reportQuestionInfoAddFields =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields.FilterName = "DateFrom";
            reportQuestionInfoAddFields.FilterPrompt =
                "Ingrese la fecha de inicio";
            reportQuestionInfoAddFields.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields2 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields2.FilterName = "DateTo";
            reportQuestionInfoAddFields2.FilterPrompt =
                "Ingrese la fecha de fin";
            reportQuestionInfoAddFields2.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields2.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields2.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields2);
            // Finaliza -> Preguntas del Reporte.

            if (reportInfo.ActualizarPorChk)
                reportId = bll_Report.Save(reportInfo,
                                                reportQuestionList);

            if (reportInfo.Id > 0) reportId = reportInfo.Id;
            #endregion
            #region Adjunto
            if (reportInfo.ActualizarPorChk)
            {
                // Layout bytes for the product sales ranking.
                byte[] fileData = Resources.Ventas_producto_80_20;

                //Obtiene el Adjunto anterior.
                CLS_FileAttach bll_FileAttach = new CLS_FileAttach();
                fileInfo = bll_FileAttach.GetFileAttach("REPORTS", reportId, false);

                if (fileInfo == null || fileInfo.Id <= 0)
                {
                    fileInfo = new
                          CLS_FileAttachInfo
                    {
                        ProgramSec = "REPORTS",
                        IdSec = reportId
                    };
                }
                fileInfo.ProgramSec = "REPORTS";
                fileInfo.IdSec = reportId;

                fileInfo.AttachDate = DateTime.Now;
                // getOrCreateReportComprasProducto8020 stores its layout under this same file
                // name, each under its own report id.
                fileInfo.FileName = "AuditaNET_86_Product.rpt";
                fileInfo.FileData = fileData;

                bll_FileAttach.Save(fileInfo);
            }
            #endregion
            return reportId;
        }

        /// <summary>
        /// The purchase-side product ranking. It reads Fact02_COM_0 and Conceptos_COM_0 and
        /// otherwise repeats the sales version step for step.
        /// </summary>
        public int getOrCreateReportComprasProducto8020()
        {
            CLS_ReportInfo reportInfo;
            CLS_FileAttachInfo fileInfo;

            int reportId = 0;

            // Same aggregation as the sales version: decimal(24,6) sums per product key, the {0}
            // threshold in HAVING, and a descending order by Monto.
            String query = @"without xmlnamespaces 
(DEFAULT 'http://www.sat.gob.mx/cfd/3') 
select sum(cast(#concepto.ValorUnitario as decimal(24,6))) [Monto],NoIdentificacion,#concepto.Descripcion from Fact02_COM_0 #fact 
left outer join Conceptos_COM_0 #concepto on #fact.Id = #concepto.Id_Referencia AND #fact.NumCertificadoCSD = #concepto.NumCertificadoCSD 
left outer join SAT_ESTATUS_VENTA_0 #estatus on #fact.EstatusVenta_Sat = #estatus.EstatusVenta 
where #fact.FechaEmision Between @FechaInicio and @FechaFin and #fact.Id_Origen not in ('EP','EN') and #fact.Serie not in ('PM-PNóminaVale','Nómina') and LEN(Serie)<4 
group by NoIdentificacion,#concepto.Descripcion
having sum(cast(#concepto.ValorUnitario as decimal(24,6))) > {0}
order by [Monto] desc";

            #region Reporte
            CLS_ReportBAL bll_Report = new CLS_ReportBAL();
            // A separate key, so the purchase ranking is stored next to the sales ranking rather
            // than replacing it.
            var reportKey = "Comprobantes_Galletec_Products_80_20";

            // Inicializa informacion del reporte.
            reportInfo = bll_Report.GetReport(reportKey);
            if (reportInfo == null || reportInfo.Id <= 0)
                reportInfo = new CLS_ReportInfo();
            reportInfo.Name = reportKey;
            reportInfo.Description = "Reporte Acumulado 80 20 - Productos Compras";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.Default;
            reportInfo.SQLStatement = query;

            // Inicializa -> Preguntas del Reporte.
            List<CLS_ReportQuestionInfo> reportQuestionList =
                    new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo reportQuestionInfoAddFields =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields.FilterName = "DateFrom";
            reportQuestionInfoAddFields.FilterPrompt =
                "Ingrese la fecha de inicio";
            reportQuestionInfoAddFields.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields2 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields2.FilterName = "DateTo";
            reportQuestionInfoAddFields2.FilterPrompt =
                "Ingrese la fecha de fin";
            reportQuestionInfoAddFields2.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields2.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields2.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields2);
            // Finaliza -> Preguntas del Reporte.

            if (reportInfo.ActualizarPorChk)
                reportId = bll_Report.Save(reportInfo,
                                                reportQuestionList);

            if (reportInfo.Id > 0) reportId = reportInfo.Id;
            #endregion
            #region Adjunto
            if (reportInfo.ActualizarPorChk)
            {
                // Layout bytes for the purchase product ranking.
                byte[] fileData = Resources.Compras_Producto_80_20_04;

                //Obtiene el Adjunto anterior.
                CLS_FileAttach bll_FileAttach = new CLS_FileAttach();
                fileInfo = bll_FileAttach.GetFileAttach("REPORTS", reportId, false);

                if (fileInfo == null || fileInfo.Id <= 0)
                {
                    fileInfo = new
                          CLS_FileAttachInfo
                    {
                        ProgramSec = "REPORTS",
                        IdSec = reportId
                    };
                }
                fileInfo.ProgramSec = "REPORTS";
                fileInfo.IdSec = reportId;

                fileInfo.AttachDate = DateTime.Now;
                fileInfo.FileName = "AuditaNET_86_Product.rpt";
                fileInfo.FileData = fileData;

                bll_FileAttach.Save(fileInfo);
            }
            #endregion
            return reportId;
        }
        /// <summary>
        /// Registers a two-period comparison by customer, with four required prompts and a layout
        /// attachment. Its SQL is the shared comparison script with PrefixAuditoria replaced by the
        /// resolved FACT02_0 header name.
        /// </summary>
        public int getOrCreateReportComparativoClient()
        {
            int reportId = 0;
            CLS_MAESTRA dal_Maestra = new CLS_MAESTRA();

            // The resolved invoice table name. It also serves as the anchor that the supplier
            // variant searches for.
            String fact02 = dal_Maestra.GetHeaderTableName("FACT02_0");

            // Unlike the payments summaries, this replacement runs even when the lookup is empty.
            // A null name would delete the token, and an empty one would leave nothing in its
            // place.
            String query = Resources.ReporteComparativo_Cliente_Proveedor
                .Replace("PrefixAuditoria", fact02);

            #region Reporte
            CLS_ReportBAL bll_Report = new CLS_ReportBAL();
            var reportKey = "Comprobantes_Galletec_Comparativo_Clientes";

            CLS_ReportInfo reportInfo;
            // Inicializa informacion del reporte.
            reportInfo = bll_Report.GetReport(reportKey);
            if (reportInfo == null || reportInfo.Id <= 0)
                reportInfo = new CLS_ReportInfo();
            reportInfo.Name = reportKey;
            reportInfo.Description = "Comparativo por Clientes";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.Default;
            reportInfo.SQLStatement = query;

            // Inicializa -> Preguntas del Reporte.
            List<CLS_ReportQuestionInfo> reportQuestionList =
                    new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo reportQuestionInfoAddFields =
                        new CLS_ReportQuestionInfo();
            // The prompts are named FechaFinInicio, FechaFinFin, InicioInicio and tipoCambio. The
            // names must match whatever the comparison script and layout expect, so they are kept
            // exactly as written.
            reportQuestionInfoAddFields.FilterName = "FechaFinInicio";
            reportQuestionInfoAddFields.FilterPrompt =
                "Ingrese la fecha de inicio del primer periodo";
            reportQuestionInfoAddFields.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields2 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields2.FilterName = "FechaFinFin";
            reportQuestionInfoAddFields2.FilterPrompt =
                "Ingrese la fecha de fin del primer periodo";
            reportQuestionInfoAddFields2.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields2.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields2.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields2);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields3 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields3.FilterName = "InicioInicio";
            reportQuestionInfoAddFields3.FilterPrompt =
                "Ingrese el la fecha de inicio del segundo periodo";
            reportQuestionInfoAddFields3.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields3.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields3.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields3);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields4 =
                        new CLS_ReportQuestionInfo();
            // tipoCambio is saved with a lowercase first letter, unlike TipoCambio in the monthly
            // summary.
            reportQuestionInfoAddFields4.FilterName = "tipoCambio";
            reportQuestionInfoAddFields4.FilterPrompt =
                "Ingrese el tipo de cambio";
            reportQuestionInfoAddFields4.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields4.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields4.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields4);
            // Finaliza -> Preguntas del Reporte.

            if (reportInfo.ActualizarPorChk)
                reportId = bll_Report.Save(reportInfo,
                                                reportQuestionList);

            if (reportInfo.Id > 0) reportId = reportInfo.Id;
            #endregion
            #region Adjunto
            if (reportInfo.ActualizarPorChk)
            {
                // Layout bytes for the customer comparison.
                byte[] fileData = Resources.ReportComparativoClientes;

                //Obtiene el Adjunto anterior.
                CLS_FileAttach bll_FileAttach = new CLS_FileAttach();
                CLS_FileAttachInfo fileInfo = bll_FileAttach.GetFileAttach(
                    "REPORTS", reportId, false);

                if (fileInfo == null || fileInfo.Id <= 0)
                {
                    fileInfo = new
                          CLS_FileAttachInfo
                    {
                        ProgramSec = "REPORTS",
                        IdSec = reportId
                    };
                }
                fileInfo.ProgramSec = "REPORTS";
                fileInfo.IdSec = reportId;

                fileInfo.AttachDate = DateTime.Now;
                fileInfo.FileName = "AudNetComparativoClientes.rpt";
                fileInfo.FileData = fileData;

                bll_FileAttach.Save(fileInfo);
            }
            #endregion
            return reportId;
        }
        /// <summary>
        /// Builds the supplier comparison from the same resource script as the customer one by
        /// rewriting column names and the source table. The prompts and attachment handling match
        /// getOrCreateReportComparativoClient.
        /// </summary>
        public int getOrCreateReportComparativoSupplier()
        {
            int reportId = 0;
            CLS_MAESTRA dal_Maestra = new CLS_MAESTRA();

            String fact02 = dal_Maestra.GetHeaderTableName("FACT02_0");

            // The first step is identical to the customer version: PrefixAuditoria becomes the
            // resolved FACT02_0 name.
            String query = Resources
                .ReporteComparativo_Cliente_Proveedor
                .Replace("PrefixAuditoria", fact02);

            // Only the bracketed form [NombreEmisor] and the form followed directly by a comma are
            // switched to NombreReceptor. An occurrence written any other way, such as
            // NombreEmisor followed by a space, is left unchanged.
            query = query
                .Replace("[NombreEmisor]", "[NombreReceptor]")
                .Replace("NombreEmisor,", "NombreReceptor,");

            // Resolves the name of the table that replaces the invoice table in the FROM clauses.
            String fact02SS = dal_Maestra.GetHeaderTableName(
                "FACT02_COM_0");

            // Only text that reads exactly from, one space and the resolved FACT02_0 name is
            // rewritten. With FACT02_0 resolved to F2 and FACT02_COM_0 to F2C, from F2 becomes
            // from F2C, while FROM F2 or a join on F2 stays as it is.
            query = query.Replace(
                "from " + fact02, "from " + fact02SS);

            #region Reporte
            CLS_ReportBAL bll_Report = new CLS_ReportBAL();
            // Catalog key for the supplier comparison, separate from the customer comparison key.
            var reportKey = "Comprobantes_Galletec_Comparativo_Proveedores";

            CLS_ReportInfo reportInfo;
            // Inicializa informacion del reporte.
            reportInfo = bll_Report.GetReport(reportKey);
            if (reportInfo == null || reportInfo.Id <= 0)
                reportInfo = new CLS_ReportInfo();
            reportInfo.Name = reportKey;
            reportInfo.Description = "Comparativo Proveedores";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.Default;
            reportInfo.SQLStatement = query;

            // Inicializa -> Preguntas del Reporte.
            List<CLS_ReportQuestionInfo> reportQuestionList =
                    new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo reportQuestionInfoAddFields =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields.FilterName = "FechaFinInicio";
            reportQuestionInfoAddFields.FilterPrompt =
                "Ingrese la fecha de inicio del primer periodo";
            reportQuestionInfoAddFields.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields2 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields2.FilterName = "FechaFinFin";
            reportQuestionInfoAddFields2.FilterPrompt =
                "Ingrese la fecha de fin del primer periodo";
            reportQuestionInfoAddFields2.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields2.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields2.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields2);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields3 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields3.FilterName = "InicioInicio";
            reportQuestionInfoAddFields3.FilterPrompt =
                "Ingrese el la fecha de inicio del segundo periodo";
            reportQuestionInfoAddFields3.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields3.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields3.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields3);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields4 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields4.FilterName = "tipoCambio";
            reportQuestionInfoAddFields4.FilterPrompt =
                "Ingrese el tipo de cambio";
            reportQuestionInfoAddFields4.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields4.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields4.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields4);
            // Finaliza -> Preguntas del Reporte.

            if (reportInfo.ActualizarPorChk)
                reportId = bll_Report.Save(reportInfo,
                                                reportQuestionList);

            if (reportInfo.Id > 0) reportId = reportInfo.Id;
            #endregion
            #region Adjunto
            if (reportInfo.ActualizarPorChk)
            {
                // Layout bytes for the supplier comparison.
                byte[] fileData = Resources.ReportComparativoSuppliers;

                //Obtiene el Adjunto anterior.
                CLS_FileAttach bll_FileAttach = new
                    CLS_FileAttach();
                CLS_FileAttachInfo fileInfo = bll_FileAttach.
                    GetFileAttach("REPORTS", reportId, false);

                if (fileInfo == null || fileInfo.Id <= 0)
                {
                    fileInfo = new
                          CLS_FileAttachInfo
                    {
                        ProgramSec = "REPORTS",
                        IdSec = reportId
                    };
                }
                fileInfo.ProgramSec = "REPORTS";
                fileInfo.IdSec = reportId;

                fileInfo.AttachDate = DateTime.Now;
                fileInfo.FileName = "AudNetComparativoProveedores.rpt";
                fileInfo.FileData = fileData;

                bll_FileAttach.Save(fileInfo);
            }
            #endregion
            return reportId;
        }

        /// <summary>
        /// Registers the yearly products report whose IdAduana prompt is linked to the products
        /// help entry. CreateProductsCube uses its id as the cube's report source. It has no layout
        /// attachment.
        /// </summary>
        public int getOrCreateReportProducts()
        {
            int reportId = 0;

            #region Reporte
            CLS_ReportBAL bll_Report = new CLS_ReportBAL();
            var reportKey = "Comprobantes_Galletec_Productos_Anual";

            CLS_ReportInfo reportInfo;
            // Inicializa informacion del reporte.
            reportInfo = bll_Report.GetReport(reportKey);
            if (reportInfo == null || reportInfo.Id <= 0)
                reportInfo = new CLS_ReportInfo();
            reportInfo.Name = reportKey;
            reportInfo.Description = "Productos Anual";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.Default;
            // The SQL comes straight from the resources. getOrCreateReportProductsAnual stores the
            // same resource under a different key.
            reportInfo.SQLStatement = Resources.aud_query_productosanual;

            // Inicializa -> Preguntas del Reporte.
            List<CLS_ReportQuestionInfo> reportQuestionList =
                    new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo reportQuestionInfoAddFields =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields.FilterName = "DateFrom";
            reportQuestionInfoAddFields.FilterPrompt =
                "Ingrese la fecha de inicio";
            reportQuestionInfoAddFields.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields2 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields2.FilterName = "IdAduana";
            reportQuestionInfoAddFields2.FilterPrompt =
                "Ingrese el id de aduana";
            reportQuestionInfoAddFields2.FieldType = "get_LocalString_List_eFieldType_Alphanumeric";
            reportQuestionInfoAddFields2.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            // HelpId links the prompt to the products search entry. GetOrCreateProductsHelp runs
            // on every call of this method, before the save flag is checked, so it can insert that
            // entry even when the report is not saved.
            reportQuestionInfoAddFields2.HelpId = GetOrCreateProductsHelp();
            reportQuestionInfoAddFields2.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields2);
            // Finaliza -> Preguntas del Reporte.

            if (reportInfo.ActualizarPorChk)
                reportId = bll_Report.Save(reportInfo,
                                                reportQuestionList);

            // Returns the saved or found id. This value becomes the cube's report source in
            // CreateProductsCube.
            if (reportInfo.Id > 0) reportId = reportInfo.Id;
            #endregion

            return reportId;
        }

        /// <summary>
        /// Returns the id of the products search help, inserting it the first time. The result is 0
        /// when no PRODUCTOS header table resolves, the id of the first entry matching the
        /// description otherwise, or the id Insert returns for a new entry.
        /// </summary>
        private int GetOrCreateProductsHelp()
        {
            CLS_Book bll_Book = new CLS_Book();
            // Obtiene llave del libro.
            bll_Book.GetBookId(
                    @"PRODUCTOS");

            CLS_TabEstInfo myTabEstInfo;
            String headerTableName;
            int tabEstId;

            CLS_MAESTRA dal_Maestra = new CLS_MAESTRA();
            // The help entry is bound to this physical table name, which is also used to find the
            // book id placed in Code.
            headerTableName = dal_Maestra.GetHeaderTableName("PRODUCTOS");

            tabEstId = 0;
            // With no table name the method returns 0, and the prompt that receives it gets HelpId
            // 0.
            if (!String.IsNullOrEmpty(headerTableName))
            {
                CLS_HELP myClsTabEst = new CLS_HELP();
                // The same object is first used as the search filter, with only Description set,
                // and is then completed and inserted when nothing is found.
                myTabEstInfo = new CLS_TabEstInfo()
                {
                    Description = "Busqueda de productos"
                };
                // Searching before inserting means repeated calls, such as from both product
                // report methods, reuse the entry that already carries this description.
                List<CLS_TabEstInfo>
                    myTabEstInfoList = myClsTabEst.FindBy(myTabEstInfo);
                // When several entries match, the first one in the returned list is used.
                if (myTabEstInfoList != null && myTabEstInfoList.Count > 0)
                    tabEstId = myTabEstInfoList[0].Id;
                else
                {
                    myTabEstInfo.Field1 = "Clave";
                    myTabEstInfo.Field2 = "Producto";
                    // Code embeds the book id of the header table; a book id of 17 gives
                    // #catalogo(d(17,P)) lin().
                    myTabEstInfo.Code = String.Format(
                        "#catalogo(d({0},P)) lin()", dal_Maestra.GetBookIdbyTableName(headerTableName));
                    myTabEstInfo.Header1 = "Clave";
                    myTabEstInfo.Header2 = "Producto";
                    myTabEstInfo.TableName = headerTableName;
                    // Insert is called through the CLS_TAB_EST type. Its return value is stored as
                    // the entry's Id and becomes the method's result.
                    myTabEstInfo.Id = ((CLS_TAB_EST)myClsTabEst).Insert(myTabEstInfo);
                    tabEstId = myTabEstInfo.Id;
                }
            }

            // Returns 0 for the no-table case, or the found or new id.
            return tabEstId;
        }


        /// <summary>
        /// Creates the products cube once, together with its source report and its definition file.
        /// If a cube with that name already exists, nothing is changed.
        /// </summary>
        public void CreateProductsCube()
        {
            try
            {
                // The search filter only sets Name, so any existing cube named Productos counts as
                // already created.
                CLS_OLAPCubeInfo cubeInfo = new CLS_OLAPCubeInfo
                {
                    Name = @"Productos"
                };

                CLS_OLAPCube bll_OLAPCube = new CLS_OLAPCube();
                // The search result decides whether the method does anything at all.
                List<CLS_OLAPCubeInfo> cubeInfoList = bll_OLAPCube.FindBy(cubeInfo);
                // A null or empty result means no cube exists yet. An existing cube keeps its
                // report source and attachment, so a changed cube resource is not uploaded again
                // by this method.
                if (cubeInfoList == null || cubeInfoList.Count <= 0)
                {
                    Int32 cubeId = 0;

                    // Description = cubeInfo.Name reads the earlier search object, because the
                    // variable is reassigned only after the initializer has finished. Description
                    // therefore becomes Productos.
                    cubeInfo = new CLS_OLAPCubeInfo
                    {
                        Name = @"Productos",
                        Description = cubeInfo.Name,
                        ReportSourceId = this.getOrCreateReportProducts(),
                        AllowExportExcel = true,
                        AllowPrintPreview = true
                    };

                    // Save returns the new cube id, which also keys the attachment.
                    // getOrCreateReportProducts runs inside the initializer above, so creating the
                    // cube can also register the products report and its help entry. The report
                    // source id can be 0 if that report was neither saved nor found.
                    cubeId = bll_OLAPCube.Save(cubeInfo);
                    // The new id is stored on the object; the attachment below reads cubeId
                    // directly.
                    cubeInfo.Id = cubeId;
                    CLS_FileAttach bll_FileAttach = new CLS_FileAttach();
                    // The cube definition is stored as an attachment under OLAP_CUBE and the cube
                    // id, with the resource string's text converted to UTF-8 bytes.
                    CLS_FileAttachInfo _Where = new CLS_FileAttachInfo
                    {
                        ProgramSec = @"OLAP_CUBE",
                        IdSec = cubeId,
                        AttachDate = DateTime.Now,
                        FileName = @"CuboProductos.pto",
                        FileData = System.Text.Encoding.UTF8.GetBytes(Resources.CuboProductos)
                    };
                    // If this save fails, the cube row saved above remains. A later call finds it
                    // by name and does not retry the attachment.
                    bll_FileAttach.Save(_Where);
                }
            }
            catch (Exception ex)
            {
                // Any failure, whether in lookup, report creation, cube save or attachment save,
                // is rethrown as a plain Exception whose message prefixes the original message.
                throw new Exception(String.Format(
                    @"ERROR al crear el Cubo de Productos, " +
                    "por el error {0}", ex.Message));
            }
        }

        /// <summary>
        /// A second registration of the yearly products SQL under its own key, with an attached
        /// layout and the IdAduana prompt placed before the date.
        /// </summary>
        public int getOrCreateReportProductsAnual()
        {

            CLS_ReportInfo reportInfo;
            CLS_FileAttachInfo fileInfo;

            int reportId = 0;

            // Uses the same resource SQL as getOrCreateReportProducts, so a change to that
            // resource affects both reports.
            String query = Resources.aud_query_productosanual;
            #region Reporte
            CLS_ReportBAL bll_Report = new CLS_ReportBAL();
            var reportKey = "Comprobantes_Galletec_Productos_Anual_rpt";

            // Inicializa informacion del reporte.
            reportInfo = bll_Report.GetReport(reportKey);
            if (reportInfo == null || reportInfo.Id <= 0)
                reportInfo = new CLS_ReportInfo();
            reportInfo.Name = reportKey;
            reportInfo.Description = "Comprobantes_Galletec_Productos_Anual_rpt";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.Default;
            reportInfo.SQLStatement = query;

            // Inicializa -> Preguntas del Reporte.
            List<CLS_ReportQuestionInfo> reportQuestionList =
                    new List<CLS_ReportQuestionInfo>();

            // IdAduana is added first here, so this report prompts for it before the start date,
            // the reverse of getOrCreateReportProducts.
            CLS_ReportQuestionInfo reportQuestionInfoAddFields2 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields2.FilterName = "IdAduana";
            reportQuestionInfoAddFields2.FilterPrompt =
                "Ingrese el id de aduana";
            reportQuestionInfoAddFields2.FieldType = "get_LocalString_List_eFieldType_Alphanumeric";
            reportQuestionInfoAddFields2.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            // Calls GetOrCreateProductsHelp again. Its search-before-insert step links this prompt
            // to the same help entry when one with the products description exists.
            reportQuestionInfoAddFields2.HelpId = GetOrCreateProductsHelp();
            reportQuestionInfoAddFields2.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields2);

            // The start date becomes the second and last prompt.
            CLS_ReportQuestionInfo reportQuestionInfoAddFields =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields.FilterName = "DateFrom";
            reportQuestionInfoAddFields.FilterPrompt =
                "Ingrese la fecha de inicio";
            reportQuestionInfoAddFields.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields);

            // Finaliza -> Preguntas del Reporte.

            if (reportInfo.ActualizarPorChk)
                reportId = bll_Report.Save(reportInfo,
                                                reportQuestionList);

            if (reportInfo.Id > 0) reportId = reportInfo.Id;
            #endregion
            #region Adjunto
            if (reportInfo.ActualizarPorChk)
            {
                // Layout bytes for this yearly products report.
                byte[] fileData = Resources.rpt_aud_products01_0_2;

                //Obtiene el Adjunto anterior.
                CLS_FileAttach bll_FileAttach = new CLS_FileAttach();
                fileInfo = bll_FileAttach.GetFileAttach("REPORTS", reportId, false);

                if (fileInfo == null || fileInfo.Id <= 0)
                {
                    fileInfo = new
                          CLS_FileAttachInfo
                    {
                        ProgramSec = "REPORTS",
                        IdSec = reportId
                    };
                }
                fileInfo.ProgramSec = "REPORTS";
                fileInfo.IdSec = reportId;

                fileInfo.AttachDate = DateTime.Now;
                fileInfo.FileName = "AudNetRptProductosGalletec.rpt";
                fileInfo.FileData = fileData;

                bll_FileAttach.Save(fileInfo);
            }
            #endregion
            return reportId;
        }

        /// <summary>
        /// Registers a report with an empty SQL statement, ten optional prompts and a layout
        /// attachment. The prompts only set name, text, field type and operator, and none sets
        /// Obligatorio.
        /// </summary>
        public int getCreateReportPaper()
        {
            CLS_ReportInfo reportInfo;
            CLS_FileAttachInfo fileInfo;

            int reportId = 0;

            // The statement saved for this report is an empty string, so the report definition
            // carries no SQL from this class.
            String query = String.Empty;
            #region Reporte
            CLS_ReportBAL bll_Report = new CLS_ReportBAL();
            var reportKey = "AUDITANET_PAPER_REPORTE";

            // Inicializa informacion del reporte.
            reportInfo = bll_Report.GetReport(reportKey);
            if (reportInfo == null || reportInfo.Id <= 0)
                reportInfo = new CLS_ReportInfo();
            reportInfo.Name = reportKey;
            reportInfo.Description = "AUDITANET_PAPER_REPORTE";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.Default;
            // An empty statement is written over any SQL the found report had.
            reportInfo.SQLStatement = query;

            // Inicializa -> Preguntas del Reporte.
            List<CLS_ReportQuestionInfo> reportQuestionList =
                    new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo reportQuestionInfoAddFields =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields.FilterName = "DateFrom";
            reportQuestionInfoAddFields.FilterPrompt =
                "Ingrese la fecha de inicio";
            // Both date prompts use the Alphanumeric field type here, unlike the date prompts of
            // the other reports.
            reportQuestionInfoAddFields.FieldType = "get_LocalString_List_eFieldType_Alphanumeric";
            reportQuestionInfoAddFields.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            // Obligatorio is not set on this prompt or any of the other nine, so they keep the
            // default of CLS_ReportQuestionInfo.
            reportQuestionList.Add(reportQuestionInfoAddFields);

            CLS_ReportQuestionInfo reportQuestionInfoAddFieldsDateTo = new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFieldsDateTo.FilterName = "DateTo";
            reportQuestionInfoAddFieldsDateTo.FilterPrompt = "Ingrese la fecha de fin";
            reportQuestionInfoAddFieldsDateTo.FieldType = "get_LocalString_List_eFieldType_Alphanumeric";
            reportQuestionInfoAddFieldsDateTo.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionList.Add(reportQuestionInfoAddFieldsDateTo);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields3 = new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields3.FilterName = "Revision";
            // Revision is the third prompt.
            reportQuestionInfoAddFields3.FilterPrompt = "Ingrese una revision, 0 todas";
            reportQuestionInfoAddFields3.FieldType = "get_LocalString_List_eFieldType_Alphanumeric";
            reportQuestionInfoAddFields3.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionList.Add(reportQuestionInfoAddFields3);

            CLS_ReportQuestionInfo reportQuestionInfoAddFieldsStatus = new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFieldsStatus.FilterName = "Status";
            // Status and StatusCancel each accept a comma-separated list, as their prompts tell
            // the user.
            reportQuestionInfoAddFieldsStatus.FilterPrompt = @"Ingresa uno o varios valores separados por coma dados de alta";
            reportQuestionInfoAddFieldsStatus.FieldType = "get_LocalString_List_eFieldType_Alphanumeric";
            reportQuestionInfoAddFieldsStatus.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionList.Add(reportQuestionInfoAddFieldsStatus);

            CLS_ReportQuestionInfo reportQuestionInfoAddFieldsStatusCancel = new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFieldsStatusCancel.FilterName = "StatusCancel";
            reportQuestionInfoAddFieldsStatusCancel.FilterPrompt = @"Ingresa uno o varios valores separados por coma dados de baja";
            reportQuestionInfoAddFieldsStatusCancel.FieldType = "get_LocalString_List_eFieldType_Alphanumeric";
            reportQuestionInfoAddFieldsStatusCancel.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionList.Add(reportQuestionInfoAddFieldsStatusCancel);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields6 = new CLS_ReportQuestionInfo();
            // Filtro6 through Filtro10 are generic prompts registered in numeric order after
            // StatusCancel.
            reportQuestionInfoAddFields6.FilterName = "Filtro6";
            reportQuestionInfoAddFields6.FilterPrompt = "Ingrese el valor del filtro 6";
            reportQuestionInfoAddFields6.FieldType = "get_LocalString_List_eFieldType_Alphanumeric";
            reportQuestionInfoAddFields6.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionList.Add(reportQuestionInfoAddFields6);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields7 = new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields7.FilterName = "Filtro7";
            reportQuestionInfoAddFields7.FilterPrompt = "Ingrese el valor del filtro 7";
            reportQuestionInfoAddFields7.FieldType = "get_LocalString_List_eFieldType_Alphanumeric";
            reportQuestionInfoAddFields7.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionList.Add(reportQuestionInfoAddFields7);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields8 = new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields8.FilterName = "Filtro8";
            reportQuestionInfoAddFields8.FilterPrompt = "Ingrese el valor del filtro 8";
            reportQuestionInfoAddFields8.FieldType = "get_LocalString_List_eFieldType_Alphanumeric";
            reportQuestionInfoAddFields8.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionList.Add(reportQuestionInfoAddFields8);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields9 = new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields9.FilterName = "Filtro9";
            reportQuestionInfoAddFields9.FilterPrompt = "Ingrese el valor del filtro 9";
            reportQuestionInfoAddFields9.FieldType = "get_LocalString_List_eFieldType_Alphanumeric";
            reportQuestionInfoAddFields9.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionList.Add(reportQuestionInfoAddFields9);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields10 = new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields10.FilterName = "Filtro10";
            reportQuestionInfoAddFields10.FilterPrompt = "Ingrese el valor del filtro 10";
            reportQuestionInfoAddFields10.FieldType = "get_LocalString_List_eFieldType_Alphanumeric";
            reportQuestionInfoAddFields10.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionList.Add(reportQuestionInfoAddFields10);
            // Finaliza -> Preguntas del Reporte.

            if (reportInfo.ActualizarPorChk)
                reportId = bll_Report.Save(reportInfo,
                                                reportQuestionList);

            if (reportInfo.Id > 0) reportId = reportInfo.Id;
            #endregion
            #region Adjunto
            // The layout attachment is refreshed only when the definition is saved.
            if (reportInfo.ActualizarPorChk)
            {
                byte[] fileData = Resources.RPT_Paper14;

                //Obtiene el Adjunto anterior.
                CLS_FileAttach bll_FileAttach = new CLS_FileAttach();
                fileInfo = bll_FileAttach.GetFileAttach("REPORTS", reportId, false);

                if (fileInfo == null || fileInfo.Id <= 0)
                {
                    fileInfo = new
                          CLS_FileAttachInfo
                    {
                        ProgramSec = "REPORTS",
                        IdSec = reportId
                    };
                }
                fileInfo.ProgramSec = "REPORTS";
                fileInfo.IdSec = reportId;

                fileInfo.AttachDate = DateTime.Now;
                // The stored name for this layout; the bytes come from the RPT_Paper14 resource.
                fileInfo.FileName = "AudNetPaper.rpt";
                fileInfo.FileData = fileData;

                bll_FileAttach.Save(fileInfo);
            }
            #endregion
            return reportId;
        }
        /// <summary>
        /// Installs or alters Get_ReportePaper after replacing five placeholder table names with
        /// resolved names.
        /// </summary>
        public void VerifyDefaultProceduresPaper()
        {
            CLS_MAESTRA dal_Maestra = new CLS_MAESTRA();

            // All five names are resolved before the script is touched.
            String fact01_0 = dal_Maestra.GetHeaderTableName("FACT01_0");
            String fact02_0 = dal_Maestra.GetHeaderTableName("FACT02_0");
            String fact02_COM_0 = dal_Maestra.GetHeaderTableName("FACT02_COM_0");
            String ncred01_0 = dal_Maestra.GetHeaderTableName("NCRED01_0");
            String noc_fact_0 = dal_Maestra.GetHeaderTableName("NOC_FACT_0");

            String x = string.Empty;
            // NOC_FACT_0 is replaced first. The other tokens do not appear inside each other, so
            // their later order does not change the result.
            x = Resources.Get_ReportePaper.Replace(@"NOC_FACT_0", noc_fact_0);
            x = x.Replace(@"FACT02_0", fact02_0);
            x = x.Replace(@"FACT01_0", fact01_0);
            x = x.Replace(@"NCRED01_0", ncred01_0);
            x = x.Replace(@"FACT02_COM_0", fact02_COM_0);

            // The existence check runs after substitution, and the rewrite to ALTER applies to the
            // already substituted text.
            if (AllSpExists("Get_ReportePaper"))
            {
                x = x.Replace("Create", "ALTER");
            }
            // Runs the procedure script in one call on ConnectionString.
            SqlHelper.ExecuteNonQuery(x, ConnectionString);
        }

        /// <summary>
        /// Installs or alters Get_ReportePaper02 after resolving eleven table names and filling two
        /// value tokens.
        /// </summary>
        public void VerifyDefaultProcedurePaper02()
        {
            CLS_MAESTRA dal_Maestra = new CLS_MAESTRA();

            String fact01_0 = dal_Maestra.GetHeaderTableName("FACT01_0");
            String fact02_0 = dal_Maestra.GetHeaderTableName("FACT02_0");
            String fact02_COM_0 = dal_Maestra.GetHeaderTableName("FACT02_COM_0");
            String noc_fact01_0 = dal_Maestra.GetHeaderTableName("NOC_FACT01_0");
            String noc_fact01_com_0 = dal_Maestra.GetHeaderTableName("NOC_FACT01_COM_0");
            String noc_fact_0 = dal_Maestra.GetHeaderTableName("NOC_FACT_0");
            String ncred01_0 = dal_Maestra.GetHeaderTableName("NCRED01_0");
            String ncred02_0 = dal_Maestra.GetHeaderTableName("NCRED02_0");
            String retPaper01_0 = dal_Maestra.GetHeaderTableName("RET_PAPER_01_0");
            String retPaper10_0 = dal_Maestra.GetHeaderTableName("RET_PAPER_10_0"); ;
            String retPaper16_0 = dal_Maestra.GetHeaderTableName("RET_PAPER_16_0");
            String boletos01_0 = dal_Maestra.GetHeaderTableName("BOLETOS01_0");
            CLS_CompaniaBAL bll_Org = new CLS_CompaniaBAL();
            CLS_CompaniaInfo organizacionInfo = new CLS_CompaniaInfo();
            // Reads the company's Rfc, which fills one of the value tokens in the script.
            var rfc = bll_Org.GetCompaniaInfo().Rfc;

            String x = string.Empty;
            // Order matters because some tokens contain others. NOC_FACT01_COM_0 is replaced
            // before NOC_FACT_0, FACT02_COM_0 before FACT02_0, and NOC_FACT01_0 before FACT01_0.
            // If FACT01_0 went first, NOC_FACT01_0 would turn into NOC_ followed by the resolved
            // name and would no longer match.
            x = Resources.Get_ReportePaper02.Replace(@"NOC_FACT01_COM_0", noc_fact01_com_0);
            x = x.Replace(@"NOC_FACT_0", noc_fact_0);
            x = x.Replace(@"FACT02_COM_0", fact02_COM_0);
            x = x.Replace(@"FACT02_0", fact02_0);
            x = x.Replace(@"NOC_FACT01_0", noc_fact01_0);
            x = x.Replace(@"FACT01_0", fact01_0);
            x = x.Replace(@"NCRED01_0", ncred01_0);
            // RET01_0 takes the RET_PAPER_01_0 header name, and NCREDPAG01_0 takes the NCRED02_0
            // name. Placeholder and source names differ here.
            x = x.Replace(@"RET01_0", retPaper01_0);
            x = x.Replace(@"NCREDPAG01_0", ncred02_0);
            // Pagos, Complementos and Boletos are plain words, and every case-sensitive occurrence
            // of them anywhere in the script, including inside longer identifiers or text, becomes
            // the resolved table name.
            x = x.Replace(@"Pagos", retPaper10_0);
            x = x.Replace(@"Complementos", retPaper16_0);
            x = x.Replace(@"Boletos", boletos01_0);
            // The token is replaced with the name of the ExcluirProveedor enum member as text, not
            // its numeric value.
            x = x.Replace(@"LXE010101000", CLS_ExcluirProveedoresAndErrores_Info.TipoExclusionPaper.ExcluirProveedor.ToString());
            // This token is replaced with the company Rfc read above. A null Rfc would delete the
            // token from the script.
            x = x.Replace(@"TTT123456NNN", rfc);
            // The existence check and the rewrite to ALTER come after all substitutions.
            if (AllSpExists("Get_ReportePaper02"))
            {
                x = x.Replace("Create", "ALTER");
            }
            SqlHelper.ExecuteNonQuery(x, ConnectionString);
        }

        /// <summary>
        /// Installs or alters the truncate procedure from the resources without substitution.
        /// </summary>
        public void VerifyTruncateTableSP()
        {
            // The name checked below matches TruncateTableSpName.
            string x = Resources.usp_TruncateTable;
            if (AllSpExists("usp_TruncateTable"))
            {
                x = x.Replace("Create", "ALTER");
            }
            SqlHelper.ExecuteNonQuery(x, ConnectionString);
        }
        /// <summary>
        /// Registers the payment id correction under UpdatePaymentIdReportName, with a source
        /// folder prompt and an output folder prompt, both required.
        /// </summary>
        public int GetOrCreateUpdatePaymentId()
        {
            int reportId = 0;
            CLS_MAESTRA dal_Maestra = new CLS_MAESTRA();

            // The correction script comes from the resources unchanged.
            string query = Resources.scr_CorreccionPagosId;

            #region Reporte
            CLS_ReportBAL bll_Report = new CLS_ReportBAL();
            var reportKey = UpdatePaymentIdReportName;

            CLS_ReportInfo reportInfo;
            // Inicializa informacion del reporte.
            reportInfo = bll_Report.GetReport(reportKey);
            if (reportInfo == null || reportInfo.Id <= 0)
                reportInfo = new CLS_ReportInfo();
            reportInfo.Name = reportKey;
            reportInfo.Description = "Actualización de Id de Pagos";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.Default;
            reportInfo.SQLStatement = query;

            // Inicializa -> Preguntas del Reporte.
            List<CLS_ReportQuestionInfo> reportQuestionList =
                    new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo reportQuestionInfoAddFields =
                        new CLS_ReportQuestionInfo();
            // FileOrigin receives the source folder path as free text.
            reportQuestionInfoAddFields.FilterName = "FileOrigin";
            reportQuestionInfoAddFields.FilterPrompt = "Ingrese el origen de los archivos. Ej.: C:/DatosXml";
            reportQuestionInfoAddFields.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields3 =
                        new CLS_ReportQuestionInfo();
            // DirOut receives the output folder, the second and last prompt.
            reportQuestionInfoAddFields3.FilterName = "DirOut";
            reportQuestionInfoAddFields3.FilterPrompt = "Ingrese el directorio final. Ej.: C:/DatosXmlOut";
            reportQuestionInfoAddFields3.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields3.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields3.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields3);
            // Finaliza -> Preguntas del Reporte.

            if (reportInfo.ActualizarPorChk)
                reportId = bll_Report.Save(reportInfo,
                                                reportQuestionList);

            // Returns the found or saved id, or 0.
            if (reportInfo.Id > 0) reportId = reportInfo.Id;
            #endregion

            return reportId;
        }

        /// <summary>
        /// Registers the comparison report built from scr_Auditar3, with date range, IdAduana and
        /// Revision prompts, after substituting six placeholder table names.
        /// </summary>
        public int GetOrCreateReporteAuditoria3()
        {
            CLS_ReportInfo reportInfo;

            CLS_MAESTRA dal_Maestra = new CLS_MAESTRA();
            int reportId = 0;
            var fact02 = dal_Maestra.GetHeaderTableName("PrefixAuditoria");
            var nom01 = dal_Maestra.GetHeaderTableName("NOM01_0");
            var ret = dal_Maestra.GetHeaderTableName("RET01_0");
            var retP = dal_Maestra.GetHeaderTableName("RET_PAPER_01_0");
            var fact02_com = dal_Maestra.GetHeaderTableName("FACT12_0");
            var fact02_0 = dal_Maestra.GetHeaderTableName("FACT02_0");
            // Six placeholders are replaced in one chain, left to right. Each Replace works on the
            // output of the previous one.
            string query = Resources.scr_Auditar3.Replace("PrefixAuditoria", fact02).Replace("NOM01_0", nom01).Replace("FACT02_0", fact02_0).Replace("RET_PAPER_01_0", retP).Replace("FACT12_0", fact02_com).Replace("RET01_0", ret);

            #region Reporte
            CLS_ReportBAL bll_Report = new CLS_ReportBAL();
            // Catalog key for this report. Changing it makes the next call register a new
            // definition.
            var reportKey = "AuditaNET_Comparativo_Nómina";

            // Inicializa informacion del reporte.
            reportInfo = bll_Report.GetReport(reportKey);
            if (reportInfo == null || reportInfo.Id <= 0)
                reportInfo = new CLS_ReportInfo();
            reportInfo.Name = reportKey;
            reportInfo.Description = "Reporte auditoria de nómina";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.Default;
            reportInfo.SQLStatement = query;

            // Inicializa -> Preguntas del Reporte.
            List<CLS_ReportQuestionInfo> reportQuestionList =
                    new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo reportQuestionInfoAddFields =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields.FilterName = "DateFrom";
            reportQuestionInfoAddFields.FilterPrompt =
                "Ingrese la fecha de inicio";
            reportQuestionInfoAddFields.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields2 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields2.FilterName = "DateTo";
            reportQuestionInfoAddFields2.FilterPrompt =
                "Ingrese la fecha de fin";
            reportQuestionInfoAddFields2.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields2.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields2.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields2);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields3 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields3.FilterName = "IdAduana";
            reportQuestionInfoAddFields3.FilterPrompt =
                "Ingrese el id de aduana";
            reportQuestionInfoAddFields3.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields3.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields3.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields3);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields4 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields4.FilterName = "Revision";
            reportQuestionInfoAddFields4.FilterPrompt =
                "Ingrese una revision";
            reportQuestionInfoAddFields4.FieldType = "get_LocalString_List_eFieldType_Alphanumeric";
            reportQuestionInfoAddFields4.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields4.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields4);

            // Finaliza -> Preguntas del Reporte.

            if (reportInfo.ActualizarPorChk)
                reportId = bll_Report.Save(reportInfo,
                                                reportQuestionList);

            if (reportInfo.Id > 0) reportId = reportInfo.Id;
            #endregion

            return reportId;
        }

        /// <summary>
        /// Registers the modifications log report. Its SQL comes from
        /// CLS_Bitacora_UpdateAndExclude_PaperBAL, and its six prompts include server, login and
        /// password fields, none marked as required.
        /// </summary>
        public int getOrCreateReportBitacoraModificaciones()
        {
            CLS_ReportInfo reportInfo;
            int reportId = 0;
            // Despite its name, this object only provides the SQL text; the catalog work goes
            // through bllReport.
            CLS_Bitacora_UpdateAndExclude_PaperBAL bll_Report = new CLS_Bitacora_UpdateAndExclude_PaperBAL();
            #region Reporte
            CLS_ReportBAL bllReport = new CLS_ReportBAL();
            var reportKey = "AudNetModificaciones";

            reportInfo = bllReport.GetReport(reportKey);
            if (reportInfo == null || reportInfo.Id <= 0)
                reportInfo = new CLS_ReportInfo();
            reportInfo.Name = reportKey;
            reportInfo.Description = "Reporte Bitácora de Modificaciones";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.Default;
            // The statement is produced at call time by ScriptsBitacoraModificaciones, so its
            // current output is what gets saved.
            reportInfo.SQLStatement = bll_Report.ScriptsBitacoraModificaciones();

            // Inicializa -> Preguntas del Reporte.
            List<CLS_ReportQuestionInfo> reportQuestionList =
                    new List<CLS_ReportQuestionInfo>();

            // All six prompt objects are created up front and filled below. They are added to the
            // list in the order DateFrom, DateTo, Registro, DataBaseSource, Login, Password.
            CLS_ReportQuestionInfo reportQuestionInfoAddFields = new CLS_ReportQuestionInfo();
            CLS_ReportQuestionInfo reportQuestionInfoAddFields2 = new CLS_ReportQuestionInfo();
            CLS_ReportQuestionInfo reportQuestionInfoAddFields3 = new CLS_ReportQuestionInfo();


            CLS_ReportQuestionInfo reportQuestionInfoAddFields4 = new CLS_ReportQuestionInfo();
            CLS_ReportQuestionInfo reportQuestionInfoAddFields5 = new CLS_ReportQuestionInfo();
            CLS_ReportQuestionInfo reportQuestionInfoAddFields6 = new CLS_ReportQuestionInfo();

            reportQuestionInfoAddFields.FilterName = "DateFrom";
            reportQuestionInfoAddFields.FilterPrompt = "Ingrese la fecha de inicio";
            reportQuestionInfoAddFields.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields.CompareOperator = "get_LocalString_List_eCompareOperator_EqualNumber";
            reportQuestionList.Add(reportQuestionInfoAddFields);

            reportQuestionInfoAddFields2.FilterName = "DateTo";
            reportQuestionInfoAddFields2.FilterPrompt = "Ingrese la fecha de fin";
            reportQuestionInfoAddFields2.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields2.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionList.Add(reportQuestionInfoAddFields2);

            reportQuestionInfoAddFields3.FilterName = "Registro";
            reportQuestionInfoAddFields3.FilterPrompt = "Ingrese el id del registro a actualizar";
            reportQuestionInfoAddFields3.FieldType = "get_LocalString_List_eFieldType_Alphanumeric";
            reportQuestionInfoAddFields3.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionList.Add(reportQuestionInfoAddFields3);

            // DataBaseSource takes a server and instance name as free text.
            reportQuestionInfoAddFields4.FilterName = "DataBaseSource";
            reportQuestionInfoAddFields4.FilterPrompt = "Ingrese el Host de la base de datos Servidor Sql. Ej: servidor\\instancia";
            reportQuestionInfoAddFields4.FieldType = "get_LocalString_List_eFieldType_Alphanumeric";
            reportQuestionInfoAddFields4.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionList.Add(reportQuestionInfoAddFields4);

            reportQuestionInfoAddFields5.FilterName = "Login";
            reportQuestionInfoAddFields5.FilterPrompt = "Ingrese el usuario al Servidor Sql";
            reportQuestionInfoAddFields5.FieldType = "get_LocalString_List_eFieldType_Alphanumeric";
            reportQuestionInfoAddFields5.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            // Login is the only prompt here with a default value.
            reportQuestionInfoAddFields5.DefaultValue = "usuario";
            reportQuestionList.Add(reportQuestionInfoAddFields5);

            reportQuestionInfoAddFields6.FilterName = "Password";
            reportQuestionInfoAddFields6.FilterPrompt = "Ingrese el password al Servidor Sql";
            reportQuestionInfoAddFields6.FieldType = "get_LocalString_List_eFieldType_Alphanumeric";
            reportQuestionInfoAddFields6.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionList.Add(reportQuestionInfoAddFields6);


            // Finaliza -> Preguntas del Reporte.

            if (reportInfo.ActualizarPorChk)
                reportId = bllReport.Save(reportInfo,
                                                reportQuestionList);

            if (reportInfo.Id > 0) reportId = reportInfo.Id;
            #endregion

            return reportId;
        }

        /// <summary>
        /// Same layout as getOrCreateReportBitacoraModificaciones, but the SQL comes from
        /// ScriptsBitacoraExclusiones and it has its own key and description.
        /// </summary>
        public int getOrCreateReportBitacoraExclusiones()
        {
            CLS_ReportInfo reportInfo;
            int reportId = 0;
            CLS_Bitacora_UpdateAndExclude_PaperBAL bll_Report = new CLS_Bitacora_UpdateAndExclude_PaperBAL();
            #region Reporte
            CLS_ReportBAL bllReport = new CLS_ReportBAL();
            var reportKey = "AudNetExclusion";

            reportInfo = bllReport.GetReport(reportKey);
            if (reportInfo == null || reportInfo.Id <= 0)
                reportInfo = new CLS_ReportInfo();
            reportInfo.Name = reportKey;
            reportInfo.Description = "Reporte Bitácora de Exclusiones";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.Default;
            // The exclusions script is fetched on each call, so a change in
            // CLS_Bitacora_UpdateAndExclude_PaperBAL shows up at the next save.
            reportInfo.SQLStatement = bll_Report.ScriptsBitacoraExclusiones();

            // Inicializa -> Preguntas del Reporte.
            List<CLS_ReportQuestionInfo> reportQuestionList =
                    new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo reportQuestionInfoAddFields = new CLS_ReportQuestionInfo();
            CLS_ReportQuestionInfo reportQuestionInfoAddFields2 = new CLS_ReportQuestionInfo();
            CLS_ReportQuestionInfo reportQuestionInfoAddFields3 = new CLS_ReportQuestionInfo();


            CLS_ReportQuestionInfo reportQuestionInfoAddFields4 = new CLS_ReportQuestionInfo();
            CLS_ReportQuestionInfo reportQuestionInfoAddFields5 = new CLS_ReportQuestionInfo();
            CLS_ReportQuestionInfo reportQuestionInfoAddFields6 = new CLS_ReportQuestionInfo();

            reportQuestionInfoAddFields.FilterName = "DateFrom";
            reportQuestionInfoAddFields.FilterPrompt = "Ingrese la fecha de inicio";
            reportQuestionInfoAddFields.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields.CompareOperator = "get_LocalString_List_eCompareOperator_EqualNumber";
            reportQuestionList.Add(reportQuestionInfoAddFields);

            reportQuestionInfoAddFields2.FilterName = "DateTo";
            reportQuestionInfoAddFields2.FilterPrompt = "Ingrese la fecha de fin";
            reportQuestionInfoAddFields2.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields2.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionList.Add(reportQuestionInfoAddFields2);

            reportQuestionInfoAddFields3.FilterName = "Registro";
            reportQuestionInfoAddFields3.FilterPrompt = "Ingrese el id del registro a actualizar";
            reportQuestionInfoAddFields3.FieldType = "get_LocalString_List_eFieldType_Alphanumeric";
            reportQuestionInfoAddFields3.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionList.Add(reportQuestionInfoAddFields3);

            reportQuestionInfoAddFields4.FilterName = "DataBaseSource";
            reportQuestionInfoAddFields4.FilterPrompt = "Ingrese el Host de la base de datos Servidor Sql. Ej: servidor\\instancia";
            reportQuestionInfoAddFields4.FieldType = "get_LocalString_List_eFieldType_Alphanumeric";
            reportQuestionInfoAddFields4.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionList.Add(reportQuestionInfoAddFields4);

            reportQuestionInfoAddFields5.FilterName = "Login";
            reportQuestionInfoAddFields5.FilterPrompt = "Ingrese el usuario al Servidor Sql";
            reportQuestionInfoAddFields5.FieldType = "get_LocalString_List_eFieldType_Alphanumeric";
            reportQuestionInfoAddFields5.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields5.DefaultValue = "usuario";
            reportQuestionList.Add(reportQuestionInfoAddFields5);

            reportQuestionInfoAddFields6.FilterName = "Password";
            reportQuestionInfoAddFields6.FilterPrompt = "Ingrese el password al Servidor Sql";
            reportQuestionInfoAddFields6.FieldType = "get_LocalString_List_eFieldType_Alphanumeric";
            reportQuestionInfoAddFields6.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionList.Add(reportQuestionInfoAddFields6);


            // Finaliza -> Preguntas del Reporte.

            if (reportInfo.ActualizarPorChk)
                reportId = bllReport.Save(reportInfo,
                                                reportQuestionList);

            if (reportInfo.Id > 0) reportId = reportInfo.Id;
            #endregion

            return reportId;
        }

        /// <summary>
        /// Registers an audit report from its own resource script, with date range, IdAduana and
        /// Revision prompts, after four substitutions.
        /// </summary>
        public int GetOrCreateReporteAuditoriaFenreVik()
        {
            CLS_ReportInfo reportInfo;

            CLS_MAESTRA dal_Maestra = new CLS_MAESTRA();
            int reportId = 0;
            var fact02 = dal_Maestra.GetHeaderTableName("FACT02_0");
            var nom01 = dal_Maestra.GetHeaderTableName("NOM01_0");
            // NOM10_0 is resolved through the entity name constant of CLS_Nom10_0_Info rather than
            // a literal.
            var nom10 = dal_Maestra.GetHeaderTableName(CLS_Nom10_0_Info.NameEntity);
            // NOM10_0 becomes the resolved table name, but Prefix10Nomina becomes the entity name
            // itself, unresolved. The two tokens share no text, so their order does not matter.
            string query = Resources.scr_Auditar_FenreVik.Replace("FACT02_0", fact02).Replace("NOM01_0", nom01).Replace("NOM10_0", nom10).Replace("Prefix10Nomina", CLS_Nom10_0_Info.NameEntity);

            #region Reporte
            CLS_ReportBAL bll_Report = new CLS_ReportBAL();
            var reportKey = "AuditaNET_Diferencia_Bi_FenreVik";

            // Inicializa informacion del reporte.
            reportInfo = bll_Report.GetReport(reportKey);
            if (reportInfo == null || reportInfo.Id <= 0)
                reportInfo = new CLS_ReportInfo();
            reportInfo.Name = reportKey;
            reportInfo.Description = "Reporte auditoria fenrevik";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.Default;
            reportInfo.SQLStatement = query;

            // Inicializa -> Preguntas del Reporte.
            List<CLS_ReportQuestionInfo> reportQuestionList =
                    new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo reportQuestionInfoAddFields =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields.FilterName = "DateFrom";
            reportQuestionInfoAddFields.FilterPrompt =
                "Ingrese la fecha de inicio";
            reportQuestionInfoAddFields.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields2 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields2.FilterName = "DateTo";
            reportQuestionInfoAddFields2.FilterPrompt =
                "Ingrese la fecha de fin";
            reportQuestionInfoAddFields2.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields2.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields2.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields2);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields3 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields3.FilterName = "IdAduana";
            reportQuestionInfoAddFields3.FilterPrompt =
                "Ingrese el id de aduana";
            reportQuestionInfoAddFields3.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields3.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields3.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields3);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields4 =
                       new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields4.FilterName = "Revision";
            reportQuestionInfoAddFields4.FilterPrompt =
                "Ingrese una revision";
            reportQuestionInfoAddFields4.FieldType = "get_LocalString_List_eFieldType_Alphanumeric";
            reportQuestionInfoAddFields4.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields4.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields4);

            // Finaliza -> Preguntas del Reporte.


            if (reportInfo.ActualizarPorChk)
                reportId = bll_Report.Save(reportInfo,
                                                reportQuestionList);

            if (reportInfo.Id > 0) reportId = reportInfo.Id;
            #endregion

            return reportId;
        }

        /// <summary>
        /// Static, so it can be called without an instance. It builds its own objects and does not
        /// read ConnectionString.
        /// </summary>
        public static int GetOrCreateReportedevoluciónIVASAT()
        {
            CLS_ReportInfo reportInfo;

            // Five header names are resolved through the entity name constants.
            CLS_MAESTRA dal_Maestra = new CLS_MAESTRA();
            int reportId = 0;
           
            var ret01_0 = dal_Maestra.GetHeaderTableName(CLS_Ret01_0_Info.NameEntity);
            var fact01_0 = dal_Maestra.GetHeaderTableName(CLS_Fact01_0_Info.NameEntity);
            var noc_fact01_0 = dal_Maestra.GetHeaderTableName(CLS_Noc_Fact01_0_Info.NameEntity);
            var fact02_0 = dal_Maestra.GetHeaderTableName(CLS_Fact02_0_Info.NameEntity);
            var noc_fact_0 = dal_Maestra.GetHeaderTableName(CLS_Noc_Fact_0_Info.NameEntity);

            // Noc_Fact01_0 is replaced before Fact01_0 because the longer token contains the
            // shorter one. Replace is case-sensitive, so the mixed-case tokens here only match
            // mixed-case text in the script.
            string query = Resources.rpt_aud_DevolucionIVASAT.Replace("Ret01_0", ret01_0).Replace("Noc_Fact01_0", noc_fact01_0).Replace("Fact01_0", fact01_0).Replace("Fact02_0", fact02_0).Replace("Noc_Fact_0", noc_fact_0);
            #region Reporte
            CLS_ReportBAL bll_Report = new CLS_ReportBAL();
            // Catalog key for this report's definition.
            var reportKey = "AuditaNet_Reporte_Devolucion_IVA_SAT";

            // Inicializa informacion del reporte.
            reportInfo = bll_Report.GetReport(reportKey);
            if (reportInfo == null || reportInfo.Id <= 0)
                reportInfo = new CLS_ReportInfo();
            reportInfo.Name = reportKey;
            reportInfo.Description = "Reporte devolución IVA SAT";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.Default;
            reportInfo.SQLStatement = query;

            // Inicializa -> Preguntas del Reporte.
            List<CLS_ReportQuestionInfo> reportQuestionList =
                    new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo reportQuestionInfoAddFields =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields.FilterName = "DateFrom";
            reportQuestionInfoAddFields.FilterPrompt =
                "Ingrese la fecha de inicio";
            reportQuestionInfoAddFields.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields2 =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields2.FilterName = "DateTo";
            reportQuestionInfoAddFields2.FilterPrompt =
                "Ingrese la fecha de fin";
            reportQuestionInfoAddFields2.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields2.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields2.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields2);
            // Finaliza -> Preguntas del Reporte.


            if (reportInfo.ActualizarPorChk)
                reportId = bll_Report.Save(reportInfo,
                                                reportQuestionList);

            if (reportInfo.Id > 0) reportId = reportInfo.Id;
            #endregion

            return reportId;
        }

        /// <summary>
        /// Registers a detailed voucher report with four required prompts and two optional ones,
        /// resolving four table names and creating two help entries for prompts.
        /// </summary>
        public int GetOrCreateReporteComprobantesDetalladoSAT()
        {
            CLS_ReportInfo reportInfo;

            CLS_MAESTRA dal_Maestra = new CLS_MAESTRA();
            int reportId = 0;
            var fact01 = dal_Maestra.GetHeaderTableName(CLS_Fact01_0_Info.NameEntity);
            var fact02 = dal_Maestra.GetHeaderTableName(CLS_Fact02_0_Info.NameEntity);
            // The detail table of the Fact02 entity replaces Conceptos_0, while the other three
            // tokens take header table names.
            var conceptos = dal_Maestra.GetDetailTableName(CLS_Fact02_0_Info.NameEntity);
            var noc_fact = dal_Maestra.GetHeaderTableName(CLS_Noc_Fact_0_Info.NameEntity);

            // Fact01_0, Fact02_0, Conceptos_0 and Noc_Fact_0 do not contain each other, so the
            // chain order does not matter.
            string query = Resources.scr_ComprobantesDetalladoSAT.Replace("Fact01_0", fact01).Replace("Fact02_0", fact02).Replace("Conceptos_0", conceptos).Replace("Noc_Fact_0", noc_fact);
            #region Reporte
            CLS_ReportBAL bll_Report = new CLS_ReportBAL();
            var reportKey = "AuditaNet_Comprobantes_Detallado_SAT";

            // Inicializa informacion del reporte.
            reportInfo = bll_Report.GetReport(reportKey);
            if (reportInfo == null || reportInfo.Id <= 0)
                reportInfo = new CLS_ReportInfo();
            reportInfo.Name = reportKey;
            reportInfo.Description = "Reporte Comprobantes Detallado SAT";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.Default;
            reportInfo.SQLStatement = query;

            // Inicializa -> Preguntas del Reporte.
            List<CLS_ReportQuestionInfo> reportQuestionList =
                    new List<CLS_ReportQuestionInfo>();

            CLS_ReportQuestionInfo reportQuestionInfoAddFields =
                        new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields.FilterName = "DateFrom";
            reportQuestionInfoAddFields.FilterPrompt = "Ingrese la fecha de inicio";
            reportQuestionInfoAddFields.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields2 = new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields2.FilterName = "DateTo";
            reportQuestionInfoAddFields2.FilterPrompt = "Ingrese la fecha de fin";
            reportQuestionInfoAddFields2.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields2.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            reportQuestionInfoAddFields2.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields2);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields3 = new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields3.FilterName = "NombreEmisor";
            reportQuestionInfoAddFields3.FilterPrompt = "Ingrese el nombre del Emisor ";
            reportQuestionInfoAddFields3.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields3.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            // The NombreEmisor prompt's HelpId comes from CLS_gOrigen.GetOrCreateHelp, which runs
            // on every call, before the save flag is checked.
            CLS_gOrigen origenBAL = new CLS_gOrigen();
            reportQuestionInfoAddFields3.HelpId = origenBAL.GetOrCreateHelp();
            reportQuestionInfoAddFields3.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields3);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields4 = new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields4.FilterName = "TipoComprobante";
            reportQuestionInfoAddFields4.FilterPrompt = "Ingrese el tipo de comprobante ";
            reportQuestionInfoAddFields4.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields4.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            // TipoComprobante gets its help id the same way from CLS_gTipoComprobante.
            CLS_gTipoComprobante tipoComprobanteBAL = new CLS_gTipoComprobante();
            reportQuestionInfoAddFields4.HelpId = tipoComprobanteBAL.GetOrCreateHelp();
            reportQuestionInfoAddFields4.Obligatorio = true;
            reportQuestionList.Add(reportQuestionInfoAddFields4);
            
            CLS_ReportQuestionInfo reportQuestionInfoAddFields5 = new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields5.FilterName = "ObjetoImp";
            reportQuestionInfoAddFields5.FilterPrompt = "Ingrese el objeto de impuesto, dejar azio para todos ";
            reportQuestionInfoAddFields5.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields5.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            // ObjetoImp is optional; its prompt text says an empty value means all.
            reportQuestionInfoAddFields5.Obligatorio = false;
            
            reportQuestionList.Add(reportQuestionInfoAddFields5);

            CLS_ReportQuestionInfo reportQuestionInfoAddFields6 = new CLS_ReportQuestionInfo();
            reportQuestionInfoAddFields6.FilterName = "MetodoPago";
            reportQuestionInfoAddFields6.FilterPrompt = "Ingrese el metodo de pago, dejar azio para todos ";
            reportQuestionInfoAddFields6.FieldType = "get_LocalString_List_eFieldType";
            reportQuestionInfoAddFields6.CompareOperator = "get_LocalString_List_eCompareOperator_Equal";
            // MetodoPago is the last prompt and also optional.
            reportQuestionInfoAddFields6.Obligatorio = false;
           
            reportQuestionList.Add(reportQuestionInfoAddFields6);
            // Finaliza -> Preguntas del Reporte.


            if (reportInfo.ActualizarPorChk)
                reportId = bll_Report.Save(reportInfo,
                                                reportQuestionList);

            if (reportInfo.Id > 0) reportId = reportInfo.Id;
            #endregion

            return reportId;
        }

    }
}
