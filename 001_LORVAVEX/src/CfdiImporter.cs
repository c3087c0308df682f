/*
 * Imports CFDI records for one stored process: the constructor turns a numeric type into issued
 * (Emitidos) or received (Recibidos) and, by a flag in the first row of the process table, runs
 * either the plain import or the import of already downloaded files. The connection string falls
 * back to the system setting when none is set. File reading goes through a wait loop that retries
 * opening a file until it succeeds, the file is missing, or a ten second timer or deadline ends
 * it.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;

internal sealed partial class CfdiImporter
{
    private int processId;
    private bool importFinished;
    private bool downloadFinished;
    private bool isImporting;
    private bool isCompleted;
    private bool importClient;
    private bool importSupplier;
    private bool importEmployee;
    private bool importProduct;
    private bool importSupplierProduct;
    private bool importEmployeeConcept;
    private CLS_BookDataset clientsBook;
    private CLS_BookDataset suppliersBook;
    private CLS_BookDataset employeesBook;
    private CLS_BookDataset productsBook;
    private CLS_BookDataset supplierProductsBook;
    private CLS_BookDataset employeeProductsBook;
    private int filesProcessed;
    private CLS_UtilImport utilImport;
    private string connectionString;
    private bool fileWaitCancelled;
    private int relationCounter;
    private double progressStep;
    private double progressValue;
    private double reportedProgress;
    private string xmlFolder;
    private DataTable resultTable;
    private int progress;
    private string fileMessage;
    private string stepMessage;
    private CLS_SolicitudInfo requestInfo;
    private CLS_MAESTRA masterData = new CLS_MAESTRA();
    private CLS_GeneralConfig_BAL generalConfigBal = new CLS_GeneralConfig_BAL();
    private CLS_GeneralConfig_Info generalConfig = new CLS_GeneralConfig_Info();
    private string issuedInvoicesFolder = string.Empty;
    private string receivedInvoicesFolder = string.Empty;
    private string issuedRetentionsFolder = string.Empty;
    private string receivedRetentionsFolder = string.Empty;
    private DataTable scratchTable = new DataTable();
    private string emptyTextE = string.Empty;
    private string currentUuid = string.Empty;
    private string currentFileName = string.Empty;
    private string errorMessage = string.Empty;
    private string emptyTextI = string.Empty;
    private int downloadBatch = 300;
    private int maxFilesPerProcess = 1000;
    private string newProcessMarker = StringLookup.wk(996495885);
    private string workingDirectory = Environment.CurrentDirectory;
    private System.Windows.Forms.Timer fileWaitTimer = new System.Windows.Forms.Timer();

    public CfdiImporter(int processId, int cfdiType)
    {
        // The handler is attached before any wait starts, so a tick can end a running
        // WaitForFileAccess loop.
        fileWaitTimer.Tick += new EventHandler(OnWaitTimerTick);
        // On a fresh instance the field is still null, so this fallback applies before any process
        // data is read.
        if (string.IsNullOrEmpty(GetConnectionString()))
        {
            SetConnectionString(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString);
        }
        this.processId = processId;
        // Only 0 selects issued CFDIs; any other value, such as 1 or 2, selects received ones.
        CLS_SATProcess.CFDIType type = cfdiType == 0 ? CLS_SATProcess.CFDIType.Emitidos : CLS_SATProcess.CFDIType.Recibidos;
        // Needs at least one row in the process table, since only Rows[0] is read; the flag in
        // that row picks which of the two import paths runs.
        if (!Convert.ToBoolean(GetProcessTable().Rows[0][StringLookup.wk(996495919)]))
        {
            // Returning here makes the two import paths exclusive for a single construction.
            ImportCfdis(type);
            return;
        }
        ImportDownloadedCfdis(type);
    }

    /// <summary>
    /// Runs no import, so the caller must set the connection string and anything else it needs
    /// before use.
    /// </summary>
    public CfdiImporter()
    {
    }

    public string GetConnectionString()
    {
        return connectionString;
    }

    public void SetConnectionString(string value)
    {
        connectionString = value;
    }

    public string GetWorkingDirectory()
    {
        return workingDirectory;
    }

    public void SetWorkingDirectory(string value)
    {
        workingDirectory = value;
    }

    /// <summary>
    /// Returns an empty string once the file opens for reading, and a looked-up message on timeout
    /// or when the file is missing.
    /// </summary>
    private string WaitForFileAccess(string path)
    {
        // Clears a cancel left over from an earlier wait, so a past tick cannot end this wait at
        // once.
        fileWaitCancelled = false;
        fileWaitTimer.Interval = 10000;
        fileWaitTimer.Start();
        // The deadline matches the timer interval, so the wall clock still ends the loop after ten
        // seconds if no tick arrives.
        DateTime deadline = DateTime.Now.AddMilliseconds(fileWaitTimer.Interval);
        bool waiting = true;
        while (waiting)
        {
            try
            {
                if (fileWaitCancelled || DateTime.Now >= deadline)
                {
                    fileWaitTimer.Stop();
                    return StringLookup.wk(996496351);
                }
                if (!File.Exists(path))
                {
                    fileWaitTimer.Stop();
                    return StringLookup.wk(996496351);
                }
                // A successful open shows no other process still blocks reading; any exception is
                // swallowed and the loop tries again at once, with no delay.
                FileStream stream = File.OpenRead(path);
                waiting = false;
                stream.Close();
            }
            catch
            {
            }
        }
        // Reached only after the file opened, so success gives back an empty string.
        fileWaitTimer.Stop();
        return string.Empty;
    }

    private void OnWaitTimerTick(object sender, EventArgs e)
    {
        fileWaitCancelled = true;
        fileWaitTimer.Stop();
    }

    private string JoinStrings(List<string> values)
    {
        string result = string.Empty;
        // The early return keeps Substring from running on an empty result, where a length of -1
        // would throw.
        if (values.Count == 0)
        {
            return string.Empty;
        }
        foreach (string value in values)
        {
            result = string.Format(StringLookup.wk(996496363), result, value);
        }
        // Each pass formats the running text together with the next value, and this drops the
        // first character of the combined string.
        return result.Substring(1, result.Length - 1);
    }

    private CLS_SATProcess_DAL.SATBooks CreateSatBooks(DataTable content, string bookName)
    {
        CLS_SATProcess_DAL.SATBooks books = new CLS_SATProcess_DAL.SATBooks();
        // The table passed in is assigned by reference, so clearing its rows here also empties the
        // caller's table, while its columns stay.
        books.DataContent = content;
        books.DataContent.Rows.Clear();
        books.BookName = bookName;
        return books;
    }
}
