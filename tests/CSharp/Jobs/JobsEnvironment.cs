// Test support for the jobs of 001: finds the test data, starts the SAT and Article 69 stand-ins (stubs/Servers)
// in this process, runs code in an application domain configured like the host (Data/Jobs.config), and gives the books that
// the satellite's install creates.
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Threading;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core;
using LORVAVEX.PROCNASA;
using LORVAVEX.PROCNASA.BusinessLayer;
using LORVAVEX.PROCNASA.Classes;

namespace AuditaNET.Tests.Jobs
{
    internal static class JobsEnvironment
    {
        private static readonly object Gate = new object();
        private static bool started;

        public static string DataFolder
        {
            get
            {
                var dir = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);
                while (dir != null && !Directory.Exists(Path.Combine(dir.FullName, "Jobs", "Data")))
                    dir = dir.Parent;
                if (dir == null) throw new DirectoryNotFoundException("tests/CSharp/Jobs/Data");
                return Path.Combine(dir.FullName, "Jobs", "Data");
            }
        }

        /// <summary>
        /// Starts, once, the stand-in services of the SAT (8704-8707) and of the Article 69 list (8708), on ports 18704-18708
        /// (Data/Jobs.config) so that a stand-in server already running on their own ports does not answer the tests.
        /// </summary>
        public static void StartStandIns()
        {
            lock (Gate)
            {
                if (started) return;
                var state = Path.Combine(Path.GetTempPath(), "sat-standin-tests-" + Guid.NewGuid().ToString("N"));
                Environment.SetEnvironmentVariable("SAT_STANDIN_CFDI", Path.Combine(DataFolder, "Sat"));
                Environment.SetEnvironmentVariable("SAT_STANDIN_STATE", state);
                Environment.SetEnvironmentVariable("ARTICULO69_LIST", Path.Combine(DataFolder, "Articulo69.txt"));
                var exe = Path.GetFullPath(Path.Combine(DataFolder, "..", "..", "..", "..", "stubs", "Servers", "bin", "Debug", "StandInServers.exe"));
                var assembly = Assembly.LoadFrom(exe);
                var listen = assembly.GetType("StandInServers.Program").GetMethod("Listen");
                foreach (var name in new[] { "SatAutenticacion", "SatSolicitud", "SatVerificacion", "SatDescarga", "FacturakArticulo69" })
                {
                    Type type = null;
                    foreach (var t in assembly.GetTypes()) if (t.Name == name) type = t;
                    var service = Activator.CreateInstance(type);
                    listen.Invoke(null, new[] { service, ((string)type.GetProperty("Prefix").GetValue(service, null)).Replace(":87", ":187") });
                }
                started = true;
            }
        }

        /// <summary>Runs the callback in an application domain whose configuration file is Data/Jobs.config.</summary>
        public static AppDomain CreateConfiguredDomain()
        {
            var setup = new AppDomainSetup
            {
                ApplicationBase = AppDomain.CurrentDomain.BaseDirectory,
                ConfigurationFile = Path.Combine(DataFolder, "Jobs.config")
            };
            var domain = AppDomain.CreateDomain("AuditaNET.Jobs", null, setup);
            domain.SetData("DataFolder", DataFolder);
            return domain;
        }

        /// <summary>The book of that name in the list that the satellite's install (CLS_AuditaNETAssemblyStructure) creates.</summary>
        public static CLS_BookStructure InstalledBook(string name)
        {
            GLOBAL.CONFIG = new CLS_Config99();
            GLOBAL.gUsuario = new CLS_USUARIO { Login = "admin" };
            var books = (List<CLS_BookStructure>)typeof(CLS_AuditaNETAssemblyStructure).GetMethod("GetBooksStructure", BindingFlags.NonPublic | BindingFlags.Instance)
                .Invoke(new CLS_AuditaNETAssemblyStructure(), null);
            return books.Single(b => b.Book.Name == name);
        }

        /// <summary>An empty table with the columns of the book's header table as the eBook engine creates it: its key, then its header fields.</summary>
        public static DataTable HeaderTable(CLS_BookStructure book)
        {
            var table = new DataTable(book.Book.HeaderTableName);
            table.Columns.Add(LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.FieldNames.ID);
            foreach (var field in book.Template.Fields.Where(f => f.SectionType != 'D'))
                table.Columns.Add(field.FieldName);
            return table;
        }
    }
}
