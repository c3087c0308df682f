// Example host of the AuditaNET satellite. The platform that loads satellites is not part of this repository;
// this program does its part for the download and import jobs: it sets the global configuration
// (LORVAVEX.PROCNASA.GLOBAL.CONFIG, read from the platform's ConfigPM.xml beside the program) and calls the
// satellite's entry point CLS_Execute.ExecuteOption, as the request monitor does when it launches a job.
// Usage: AuditaNET.Host.exe <login> <password> DescargarCfdi|ProcessCfdi <solicitudId> id=<projectId>
// The SAT and Article 69 services are reached through App.config (stand-ins on 127.0.0.1, stubs/Servers).
using System;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes;
using LORVAVEX.PROCNASA;
using LORVAVEX.PROCNASA.BusinessLayer;

namespace AuditaNET.Host
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            if (args.Length < 5)
            {
                Console.Error.WriteLine("Usage: AuditaNET.Host.exe <login> <password> DescargarCfdi|ProcessCfdi <solicitudId> id=<projectId>");
                return 2;
            }

            string path = AppDomain.CurrentDomain.BaseDirectory;
            GLOBAL.CONFIG = new CLS_Config99("ConfigPM.xml", path);
            GLOBAL.CONFIG.Read();

            var response = (CLS_ServerZeroClient.Response)new CLS_Execute().ExecuteOption(Guid.NewGuid().ToString(), string.Join(" ", args), path);
            Console.WriteLine("{0}: {1}", response.OK ? "OK" : "Error", response.Description);
            return response.OK ? 0 : 1;
        }
    }
}
