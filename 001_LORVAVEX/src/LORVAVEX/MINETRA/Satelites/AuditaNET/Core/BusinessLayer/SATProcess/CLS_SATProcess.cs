using System.Threading;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    /// <summary>
    /// Proceso SAT en curso: sus ajustes y el lanzamiento, en segundo plano, de la importación de lo que descarga
    /// (CLS_ImportarCFDISATv2.ImportWeb, que importa mientras el proceso siga descargando).
    /// </summary>
    public static class CLS_SATProcess
    {
        /// <summary>
        /// Tipo de CFDI del proceso: emitidos (facturas) o recibidos.
        /// </summary>
        public enum CFDIType
        {
            Emitted = 0,
            Issued = 0,
            Invoice = 0,
            Emitidos = 0,
            Received = 1,
            Recibidos = 1
        }

        /// <summary>
        /// Ajustes del proceso SAT en curso (su identificador es el de la sesión de descarga).
        /// </summary>
        public static CLS_SATProcess_Info CurrentSettings { get; set; }

        /// <summary>
        /// Importa en segundo plano los CFDI emitidos que descarga el proceso en curso.
        /// </summary>
        public static void LaunchImport()
        {
            Launch(CFDIType.Emitted);
        }

        /// <summary>
        /// Importa en segundo plano los CFDI recibidos que descarga el proceso en curso.
        /// </summary>
        public static void LaunchImportReceived()
        {
            Launch(CFDIType.Received);
        }

        private static void Launch(CFDIType Tipo)
        {
            int sesionId = CurrentSettings.Id;
            new Thread(() => new CLS_ImportarCFDISATv2().ImportWeb(sesionId, (int)Tipo)) { IsBackground = true }.Start();
        }
    }
}
