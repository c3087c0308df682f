using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// Comprobantes del SAT (libro gComprobanteSAT): formato de impresión de las facturas.
    /// </summary>
    public class CLS_gComprobanteSAT_BAL
    {
        /// <summary>Reporte del formato de impresión de las facturas: el procedimiento gComprobanteSAT_SP (CLS_gComprobanteSAT_DAL).</summary>
        public const string FormatPrintName = "eBook_SAT_Comprobante";

        /// <summary>
        /// Identificador del formato de impresión de las facturas en el libro de reportes; si no existe, lo da de alta.
        /// </summary>
        public int GetOrCreateDefaultFormatPrint()
        {
            CLS_ReportBAL reports = new CLS_ReportBAL();
            CLS_ReportInfo format = reports.GetReport(FormatPrintName);
            if (format != null && format.Id > 0)
                return format.Id;
            return reports.Save(new CLS_ReportInfo { Name = FormatPrintName, Description = "Formato de impresión de las facturas del SAT",
                ReportType = CLS_ReportInfo.eReportType.COMPROBANTE, SQLStatement = "gComprobanteSAT_SP" }, null);
        }
    }
}
