using System;
using System.IO;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
{
    /// <summary>
    /// Análisis de metadatos: por cada día del periodo envía al SAT una solicitud de metadatos de los CFDI
    /// (emitidos o recibidos) de la empresa y la registra en el diario de CFDI del SAT (book SAT_CFDI_Diario),
    /// donde la verificación deja la cantidad de comprobantes del día.
    /// </summary>
    public class CLS_AnalisisMetadatos
    {
        private string processId = string.Empty;

        public string ExecutionPath { get; set; } = AppDomain.CurrentDomain.BaseDirectory;
        public DateTime InitialDate { get; set; }
        public DateTime FinalDate { get; set; }
        public CLS_SatCfdiDiarioInfo.Tipo Tipo { get; set; }

        /// <summary>
        /// Asocia el proceso con su identificador en la plataforma (se anota en el log del proceso).
        /// </summary>
        public void ServerZeroConnect(string Id)
        {
            processId = Id ?? string.Empty;
            WriteLog("Inicio del análisis de metadatos.");
        }

        public void ServerZeroDisconnect()
        {
            WriteLog("Fin del análisis de metadatos.");
        }

        public void StartProcess()
        {
            if (InitialDate.Date > FinalDate.Date)
            {
                throw new Exception("La fecha inicial es mayor a la fecha final.");
            }

            CLS_CompaniaInfo compania = new CLS_CompaniaBAL().GetCompaniaInfo();
            if (compania == null || string.IsNullOrEmpty(compania.Rfc))
            {
                throw new Exception("No se encontró el RFC de la empresa.");
            }

            CLS_Solicitud_BAL solicitudBAL = new CLS_Solicitud_BAL();
            CLS_SatCfdiDiario_DAL diarioDAL = new CLS_SatCfdiDiario_DAL();

            for (DateTime dia = InitialDate.Date; dia <= FinalDate.Date; dia = dia.AddDays(1))
            {
                CLS_SolicitudInfo solicitud = new CLS_SolicitudInfo
                {
                    FechaSolicitud = DateTime.Now,
                    FechaInicial = dia,
                    FechaFinal = dia.AddDays(1).AddSeconds(-1),
                    RFCSolicitante = compania.Rfc,
                    RFCEmisor = Tipo == CLS_SatCfdiDiarioInfo.Tipo.Emitidos ? compania.Rfc : null,
                    RFCReceptor = Tipo == CLS_SatCfdiDiarioInfo.Tipo.Recibidos ? compania.Rfc : null,
                    TipoSolicitud = global::AuditaNET.Requester.TipoDescargaMasivaTerceros.Metadata.ToString(),
                    EstatusAuditaNET = CLS_SolicitudInfo.Estatus.Nueva
                };

                string error = CLS_SATWSProcess.SendRequestWSSAT(ref solicitud, global::AuditaNET.Requester.TipoDescargaMasivaTerceros.Metadata);
                if (!string.IsNullOrEmpty(error))
                {
                    throw new Exception(error);
                }

                solicitud.EstatusAuditaNET = solicitud.CodEstatus == "5000" ? CLS_SolicitudInfo.Estatus.Aceptada : CLS_SolicitudInfo.Estatus.Rechazada;
                solicitudBAL.Save(solicitud);
                WriteLog(string.Format("{0:dd/MM/yyyy}: solicitud {1} {2} {3}", dia, solicitud.IdSolicitud, solicitud.CodEstatus, solicitud.Mensaje));

                CLS_SatCfdiDiarioInfo diario = new CLS_SatCfdiDiarioInfo
                {
                    Fecha = dia,
                    TipoComprobante = Tipo,
                    IdSolicitud = solicitud.Id,
                    Estatus = CLS_SatCfdiDiarioInfo.TEstatus.NoExistente
                };
                diario.Id = diarioDAL.GetIdCFDIDiario(diario);
                if (diario.Id > 0)
                {
                    diarioDAL.UpdateBySolicitud(diario);
                }
                else
                {
                    diarioDAL.InsertBySolicitud(diario);
                }
            }
        }

        private void WriteLog(string Message)
        {
            try
            {
                string logsPath = Path.Combine(ExecutionPath, "logs");
                Directory.CreateDirectory(logsPath);
                File.AppendAllText(Path.Combine(logsPath, string.Format("AuditaNet_metadatos_{0}_{1:yyyyMMdd}.log", processId, DateTime.Now)),
                    string.Format("{0:HH:mm:ss}: {1}{2}", DateTime.Now, Message, Environment.NewLine));
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
            }
        }
    }
}
