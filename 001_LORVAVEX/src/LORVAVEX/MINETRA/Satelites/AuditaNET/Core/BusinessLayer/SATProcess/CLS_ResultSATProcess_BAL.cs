using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    /// <summary>
    /// Resultado de un proceso de importación de CFDI del SAT.
    /// </summary>
    public class CLS_ResultSATProcess_BAL
    {
        /// <summary>
        /// Envía por correo el resultado de la importación de una solicitud a los administradores del cliente.
        /// </summary>
        /// <param name="Mensaje">Mensaje adicional (por ejemplo, el error del proceso).</param>
        /// <param name="Solicitud">Solicitud importada.</param>
        /// <param name="Resultado">Tabla con el resultado por comprobante.</param>
        /// <param name="EsError">Indica si el proceso terminó con error.</param>
        public static void sendEmail(string Mensaje, CLS_SolicitudInfo Solicitud, DataTable Resultado, bool EsError)
        {
            CLS_EstuderConfigurationInfo cfgInfo = new CLS_ClientConfiguration().GetConfig();

            if (cfgInfo == null || string.IsNullOrEmpty(cfgInfo.SmtpLogin) || cfgInfo.SmtpLogin == "notificaciones@proveedor.example")
            {
                return;
            }

            List<String> destinatarios = new List<String>();
            if (!String.IsNullOrEmpty(cfgInfo.AdministratorEmail))
            {
                destinatarios.AddRange(cfgInfo.AdministratorEmail.Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries));
            }
            else
            {
                destinatarios.Add(cfgInfo.SmtpLogin);
            }

            StringBuilder mensaje = new StringBuilder();
            mensaje.AppendFormat("Cliente : {0} <br /><br />", cfgInfo.ClientName);
            if (Solicitud != null)
            {
                mensaje.AppendFormat("Solicitud: {0} ({1:dd/MM/yyyy} - {2:dd/MM/yyyy})<br />", Solicitud.IdSolicitud, Solicitud.FechaInicial, Solicitud.FechaFinal);
                mensaje.AppendFormat("Estatus: {0}<br />", Solicitud.EstatusAuditaNET);
            }
            if (Resultado != null)
            {
                mensaje.AppendFormat("Comprobantes procesados: {0}<br />", Resultado.Rows.Count);
            }
            if (!string.IsNullOrEmpty(Mensaje))
            {
                mensaje.AppendFormat("<br />{0}<br />", Mensaje);
            }

            string asunto = EsError ? "Notificación automática, error en la importación de CFDI del SAT" : "Notificación automática, importación de CFDI del SAT";

            LORVAVEX.PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(cfgInfo.SmtpServer, cfgInfo.SmtpPort, cfgInfo.SmtpLogin,
                                                            cfgInfo.SmtpPass,
                                                            cfgInfo.SmtpLogin.Trim(),
                                                            asunto,
                                                            destinatarios, asunto,
                                                            mensaje.ToString(), false, true, null, cfgInfo.SmtpSSL);
        }
    }
}
