namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    /// <summary>
    /// Renglón de la configuración general de Audita (book SATBrowserConfig, llave NUM_DOC); CLS_GeneralConfig_DAL toma de aquí los nombres de sus columnas y CLS_GeneralConfig_BAL las crea con sus tipos.
    /// </summary>
    public class GECAGeneralConfig
    {
        public bool AuditaAutoImportarCliente { get; set; }
        public bool AuditaAutoImportarProducto { get; set; }
        public bool AuditaAutoImportarProveedor { get; set; }
        public bool AuditaAutoImportarProveedorProducto { get; set; }
        public bool AuditaAutoImportarTrabajador { get; set; }
        public bool AuditaAutoImportarTrabajadorProducto { get; set; }
        public string AuditaContrasenaSAT { get; set; }
        public int AuditaDescargaAutomatica { get; set; }
        public int AuditaDescargaDiaria { get; set; }
        public int AuditaDiasAntigüedad { get; set; }
        public bool AuditaEstadoCombustible { get; set; }
        public bool AuditaForceAnalisis { get; set; }
        public string AuditaFormatOutputName { get; set; }
        public string AuditaIDProyIntelisis { get; set; }
        public bool AuditaImportIntelisis { get; set; }
        public int AuditaImportacionAutomatica { get; set; }
        public int AuditaIntervalDays { get; set; }
        public bool AuditaLimpiarBitacora { get; set; }
        public int AuditaMonitorAutomatico { get; set; }
        public bool AuditaMostrarImpuestos { get; set; }
        public bool AuditaMostrarImpuestosDet { get; set; }
        public bool AuditaMostrarImpuestosSum { get; set; }
        public int AuditaPartDay1 { get; set; }
        public int AuditaPartDay2 { get; set; }
        public string AuditaRutaArchivosImportacion { get; set; }
        public string AuditaRutaArchivosProcesados { get; set; }
        public string AuditaRutaDescargaZip { get; set; }
        public string AuditaRutaErrorArchivos { get; set; }
        public string AuditaRutaFacturasEmitidas { get; set; }
        public string AuditaRutaFacturasRecibidas { get; set; }
        public string AuditaRutaRetencionesEmitidas { get; set; }
        public string AuditaRutaRetencionesRecibidas { get; set; }
        public string AuditaTipoFecha { get; set; }
        public bool AuditaTryMonth { get; set; }
        public int AuditaTypeBackupZip { get; set; }
        public bool AuditaVisualizarInmediatamente { get; set; }
        public bool AuditaVisualizarResumen { get; set; }
        public string OutputPath { get; set; }
    }
}
