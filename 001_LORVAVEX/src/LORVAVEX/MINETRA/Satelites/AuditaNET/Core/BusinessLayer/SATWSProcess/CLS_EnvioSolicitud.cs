using System;
using System.IO;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
{
    /// <summary>
    /// Envía al SAT una solicitud de descarga masiva de CFDI (emitidos o recibidos) de la empresa y la registra
    /// para que el monitor la verifique, la descargue y la importe.
    /// </summary>
    public class CLS_EnvioSolicitud
    {
        private string processId = string.Empty;

        public string ExecutionPath { get; set; } = AppDomain.CurrentDomain.BaseDirectory;
        public DateTime FechaInicial { get; set; }
        public DateTime FechaFinal { get; set; }
        public CLS_SatCfdiDiarioInfo.Tipo Tipo { get; set; }
        public bool Sobreescribir { get; set; }
        public bool MantenerXML { get; set; }
        public int DiasAnterioresAyer { get; set; }
        public bool SoloUltimoDia { get; set; }

        /// <summary>
        /// Resultado del proceso que se devuelve a la plataforma.
        /// </summary>
        public string ServerZeroResult { get; private set; } = string.Empty;

        /// <summary>
        /// Asocia el proceso con su identificador en la plataforma (se anota en el log del proceso).
        /// </summary>
        public void ServerZeroConnect(string Id)
        {
            processId = Id ?? string.Empty;
            WriteLog("Inicio del proceso de envío de solicitud.");
        }

        public void ServerZeroDisconnect()
        {
            WriteLog("Fin del proceso de envío de solicitud. " + ServerZeroResult);
        }

        public void EnviarSolicitud()
        {
            if (DiasAnterioresAyer > 0)
            {
                FechaFinal = DateTime.Today.AddDays(-1);
                FechaInicial = DateTime.Today.AddDays(-DiasAnterioresAyer);
            }
            if (SoloUltimoDia)
            {
                FechaInicial = FechaFinal;
            }
            if (FechaInicial.Date > FechaFinal.Date)
            {
                throw new Exception("La fecha inicial es mayor a la fecha final.");
            }

            CLS_CompaniaInfo compania = new CLS_CompaniaBAL().GetCompaniaInfo();
            if (compania == null || string.IsNullOrEmpty(compania.Rfc))
            {
                throw new Exception("No se encontró el RFC de la empresa.");
            }

            CLS_SolicitudInfo solicitud = new CLS_SolicitudInfo
            {
                FechaSolicitud = DateTime.Now,
                FechaInicial = FechaInicial.Date,
                FechaFinal = FechaFinal.Date.AddDays(1).AddSeconds(-1),
                RFCSolicitante = compania.Rfc,
                RFCEmisor = Tipo == CLS_SatCfdiDiarioInfo.Tipo.Emitidos ? compania.Rfc : null,
                RFCReceptor = Tipo == CLS_SatCfdiDiarioInfo.Tipo.Recibidos ? compania.Rfc : null,
                TipoSolicitud = global::AuditaNET.Requester.TipoDescargaMasivaTerceros.CFDI.ToString(),
                Overwrite = Sobreescribir,
                KeepFiles = MantenerXML,
                EstatusAuditaNET = CLS_SolicitudInfo.Estatus.Nueva
            };

            string error = CLS_SATWSProcess.SendRequestWSSAT(ref solicitud);
            if (!string.IsNullOrEmpty(error))
            {
                throw new Exception(error);
            }

            solicitud.EstatusAuditaNET = solicitud.CodEstatus == "5000" ? CLS_SolicitudInfo.Estatus.Aceptada : CLS_SolicitudInfo.Estatus.Rechazada;
            new CLS_Solicitud_BAL().Save(solicitud);

            ServerZeroResult = string.Format("Solicitud {0} del {1:dd/MM/yyyy} al {2:dd/MM/yyyy}: {3} {4}", solicitud.IdSolicitud, solicitud.FechaInicial, solicitud.FechaFinal, solicitud.CodEstatus, solicitud.Mensaje);
            WriteLog(ServerZeroResult);

            if (solicitud.EstatusAuditaNET == CLS_SolicitudInfo.Estatus.Rechazada)
            {
                throw new Exception(ServerZeroResult);
            }
        }

        private void WriteLog(string Message)
        {
            try
            {
                string logsPath = Path.Combine(ExecutionPath, "logs");
                Directory.CreateDirectory(logsPath);
                File.AppendAllText(Path.Combine(logsPath, string.Format("AuditaNet_solicitud_{0}_{1:yyyyMMdd}.log", processId, DateTime.Now)),
                    string.Format("{0:HH:mm:ss}: {1}{2}", DateTime.Now, Message, Environment.NewLine));
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
            }
        }
    }
}
