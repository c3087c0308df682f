/*
 * Holds the state for importing SAT CFDI XML files and drives an import as soon as a process id
 * and CFDI type are passed to the constructor. That constructor loads the run settings, reads the
 * Overwrite flag from their first row, and then starts either the bulk import or the overwrite
 * import. The timer and WaitToReady together wait up to ten seconds for a downloaded file to
 * become readable. GetUUIDsAsString and AddDTToProcess are small helpers that build a quoted UUID
 * list and an empty SATBooks entry.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Windows.Forms;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using static LORVAVEX.PROCNASA.GLOBAL;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    partial class CLS_ImportarCFDISAT
    {
        private CLS_BookDataset ClientsDataset;
        private CLS_BookDataset SuppliersDataset;
        private CLS_BookDataset TrabajadorDataset;
        private CLS_BookDataset ProductDataset;
        private CLS_BookDataset SupplierProductDataset;
        private CLS_BookDataset TrabajadorProductDataset;
        private CLS_UtilImport UtilImport;
        public string ConnectionString { get; set; }

        private CLS_MAESTRA gMaestraDAl = new CLS_MAESTRA();
        private CLS_GeneralConfig_BAL ConfGeneralBAL = new CLS_GeneralConfig_BAL();
        private CLS_GeneralConfig_Info ConfGeneralInfo = new CLS_GeneralConfig_Info();

        private string FacturasEmitidasDir = string.Empty;
        private string FacturasRecibidasDir = string.Empty;
        private string RetencionesEmitidasDir = string.Empty;
        private string RetencionesRecibidasDir = string.Empty;


        private int SesionId = 0;


        private bool TerminoDescargas = false;
        private bool TerminoBusqueda = false;
        private bool TerminoImportacion = false;

        private DataTable dt = new DataTable();//Generate DataTable
        private string XmlEnProceso = string.Empty;
        private bool XMLImportado = false;
        private string UUIDActivo = string.Empty;
        private string UUIDFile = string.Empty;
        private bool AutoImmportClient = false;
        private bool AutoImmportSupplier = false;
        private bool AutoImmportTrabajador = false;

        private bool AutoImmportProduct = false;
        private bool AutoImportSupplierProduct = false;
        private bool AutoImportTrabajadorProduct = false;

        private string ErrorMssg = string.Empty;
        private string Comments = string.Empty;
        private int MaxFilesByBulk = 300;
        private int MaxFilesForProcess = 1000;
        private int ContFilesProcessed = 0;
        private string MssgProcessNew = "ProcesoImportacionNuevo"; //Marca de proceso nuevo;
        public string ExecutionPath { get; set; } = Environment.CurrentDirectory;

        private System.Windows.Forms.Timer ReadyTimer = new System.Windows.Forms.Timer();
        private bool ExpiredTime = false;
        private int DataSetCounter = 0;
        private double ProgressAmount = 0;
        private double ProgressCounter = 0;
        private double ProgressCounterBack = 0;
        /// <summary>
        /// T selects the CFDI type: 0 maps to type 0, and any other value maps to type 1. The whole
        /// import runs inside the constructor, so creating the object does all the work.
        /// </summary>
        public CLS_ImportarCFDISAT(int ProcessId, int T)
        {
            // The handler must be attached before WaitToReady starts the timer, or ExpiredTime
            // would never be set by a tick.
            ReadyTimer.Tick += ReadyTimer_Tick;

            // The property has no initializer, so at this point it is always empty and the system
            // connection string is used.
            if (string.IsNullOrEmpty(ConnectionString)) ConnectionString = CONFIG.SystemConnectionString;

            SesionId = ProcessId;
            // preguntar primero por sobreescribir los registros
            DataTable dtRunSettings = CargarStatusProcesos();

            // Only the first row is read, so the settings table must have at least one row with an
            // Overwrite column.
            bool Overwrite =
                Convert.ToBoolean(dtRunSettings.Rows[0]["Overwrite"]);

            if (!Overwrite)
                ImportXMLSAT_Bulk((CLS_SATProcess.CFDIType)((T == 0) ? 0 : 1));
            else
                ImportXMLSAT_Overwrite((CLS_SATProcess.CFDIType)((T == 0) ? 0 : 1));
        }

        public CLS_ImportarCFDISAT()
        {

        }

        
       

        /// <summary>
        /// Returns an empty string once the file can be opened for reading, or an error message if
        /// the file is missing or ten seconds pass.
        /// </summary>
        private string WaitToReady(string FileName)
        {
            ExpiredTime = false;
            ReadyTimer.Interval = 10000;
            ReadyTimer.Start();
            DateTime WaitStart = DateTime.Now;
            bool Wait = true;
            while (Wait)
            {
                try
                {
                    // The elapsed-time check is needed because a Windows Forms timer only ticks
                    // while messages are pumped, and this loop does not pump them.
                    if (ExpiredTime || (DateTime.Now - WaitStart).TotalMilliseconds >= ReadyTimer.Interval)
                    {
                        ReadyTimer.Stop();
                        return "Por error del SAT, el archivo no se descargó.";
                    }
                    if (!File.Exists(FileName)) return "Por error del SAT, el archivo no se descargó.";
                    // If the file is still locked, this throws, and the empty catch below retries
                    // the loop until the time runs out.
                    FileStream FS = File.OpenRead(FileName);
                    Wait = false;
                    FS.Close();
                }
                catch
                {

                }
            }
            ReadyTimer.Stop();
            return string.Empty;
        }

        private void ReadyTimer_Tick(object sender, EventArgs e)
        {
            ExpiredTime = true;
            ReadyTimer.Stop();
        }

        /// <summary>
        /// Builds a comma-separated list of single-quoted values for an SQL IN list. For ["a","b"],
        /// res becomes ",'a','b'" and the result is "'a','b'". An empty list returns an empty
        /// string.
        /// </summary>
        private string GetUUIDsAsString(List<string> ls)
        {
            string res = string.Empty;

            if (ls.Count == 0) return string.Empty;

            foreach (var item in ls)
                res = string.Format("{0},'{1}'", res, item);

            // Drops the leading comma that the first pass of the loop adds.
            return res.Substring(1, res.Length - 1);
        }

        private CLS_SATProcess_DAL.SATBooks AddDTToProcess(DataTable dt, string BookName)
        {
            CLS_SATProcess_DAL.SATBooks SST;
            SST = new CLS_SATProcess_DAL.SATBooks();
            SST.DataContent = dt;
            // The rows are cleared after assignment, so the returned book keeps only the table's
            // columns, with no rows.
            SST.DataContent.Rows.Clear();
            SST.BookName = BookName;
            return SST;
        }
    }
}
