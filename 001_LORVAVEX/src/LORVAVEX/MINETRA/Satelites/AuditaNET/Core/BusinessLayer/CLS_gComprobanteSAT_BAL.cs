using System.Configuration;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// Comprobantes del SAT (libro gComprobanteSAT): formato de impresión de las facturas.
    /// </summary>
    public class CLS_gComprobanteSAT_BAL
    {
        public const string FormatPrintSetting = "FormatoImpresionComprobantesSAT";

        /// <summary>
        /// Identificador del formato de impresión de las facturas (setting FormatoImpresionComprobantesSAT); 0 si no hay ninguno.
        /// El catálogo de formatos de impresión de la plataforma no está en este árbol.
        /// </summary>
        public int GetOrCreateDefaultFormatPrint()
        {
            int id;
            return int.TryParse(ConfigurationManager.AppSettings[FormatPrintSetting], out id) ? id : 0;
        }
    }
}
