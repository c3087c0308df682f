using System.Configuration;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    /// <summary>
    /// Datos del servicio de monitoreo: el usuario con el que inicia sesión en el sistema central, tomado de la
    /// configuración del programa que lo hospeda (appSettings UserLogin y UserPassword).
    /// </summary>
    public static class CLS_Service_BAL
    {
        public static string UserLogin
        {
            get { return ConfigurationManager.AppSettings["UserLogin"] ?? string.Empty; }
        }

        public static string UserPassword
        {
            get { return ConfigurationManager.AppSettings["UserPassword"] ?? string.Empty; }
        }
    }
}
