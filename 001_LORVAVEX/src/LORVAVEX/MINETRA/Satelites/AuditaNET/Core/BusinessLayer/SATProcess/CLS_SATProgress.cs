/*
 * Tracks progress of a download and validation process identified by a process id, turning the
 * caller's Refresh calls and periodic database counts into percentage and caption strings. The
 * first Refresh calls mvarTimer_Tick, which fixes the total number of work units, either seconds
 * across the global date range times the document types or the RFC count, and starts a ten-second
 * WinForms timer. Each Refresh adds its share to the running percent and then runs the validation
 * tick directly; the timer runs the same tick. In normal mode the tick reads aggregated counters
 * from XOR_SatelitesDownload and blends three stages into a global percent; in cancelled-search
 * mode it only accumulates FoundCancelled. All percent and caption values stay in private fields.
 */
using System;
using LORVAVEX.PROCNASA.DataAccess;
using System.Windows.Forms;
using System.Data;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    public class CLS_SATProgress
    {
        #region Vars
        private int mvarProcessId = 0;
        private string mvarText = string.Empty;
        private string mvarSubText = string.Empty;
        private string mvarTotalCounterText = string.Empty;
        private string mvarXMLJustificationRequestCounter = string.Empty;
        private string mvarXMLCancelCounterText = string.Empty;
        private string mvarRFCText = string.Empty;
        private string mvarPercent = string.Empty;
        /// <summary>
        /// Running overall percent, grown by each Refresh; the validation tick does nothing until
        /// it is above zero.
        /// </summary>
        private double mvarTOTALPercent = 0;
        /// <summary>
        /// Holds the XMLP count of validated items read from the database, clamped to
        /// mvarOtherRecords, not a percentage.
        /// </summary>
        private double mvarXMLPercent = 0;
        private string mvarOtherTOTALPercent = string.Empty;
        private string mvarCFDIPercent = string.Empty;
        private string mvarXMLText = string.Empty;
        private string mvarGlobalPercent = string.Empty;
        private DateTime mvarGlobalStartDate;
        private DateTime mvarGlobalEndDate;
        private string mvarConnectionString = string.Empty;
        /// <summary>
        /// Denominator for every Refresh step: seconds times type count, or the RFC count; zero
        /// makes both Refresh overloads do nothing.
        /// </summary>
        private double mvarTotalCounter = 0;
        private double mvarCFDIRecords = 0;
        private double mvarCFDIProcessed = 0;
        private double mvarOtherFound = 0;
        private double mvarXMLRecords = 0;
        private double mvarXMLProcessed = 0;
        private double mvarXMLFound = 0;
        private double mvarXMLNotFound = 0;
        private double mvarOtherRecords = 0;
        private int mvarRFCCounter = 0;
        /// <summary>
        /// The three stop flags come from the CFDIT, XMLT and CFDIO columns; polling stops only
        /// when all three are true.
        /// </summary>
        private bool mvarStopProcessCFD = false;
        private bool mvarStopProcessXML = false;
        private bool mvarStopProcessOther = false;
        private bool mvarSearchCancelled = false;
        private bool mvarSearchBothCFDIType = false;
        private bool mvarSearchCancelledInProcess = false;
        private int mvarFoundCancelled = 0;
        private int mvarSearchWhitRFC = 0;
        /// <summary>
        /// Created lazily on the first Refresh; its null state is what tells Refresh to compute the
        /// totals.
        /// </summary>
        private System.Windows.Forms.Timer mvarTimer;
        #endregion

        #region Constructores
        public CLS_SATProgress(int ProcessId, DateTime GlobalStartDate, DateTime GlobalEndDate)
        {
            // The backing field starts as an empty string, so for a new instance this branch
            // always runs and takes the system connection string.
            if (string.IsNullOrEmpty(ConnectionString))
            {
                ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString;
            }
            mvarProcessId = ProcessId;
            mvarGlobalStartDate = GlobalStartDate;
            mvarGlobalEndDate = GlobalEndDate;
        }
        #endregion

        #region Propiedades
        public string ConnectionString
        {
            get { return mvarConnectionString; }
            set { mvarConnectionString = value; }
        }

        public bool SearchCancelled
        {
            get { return mvarSearchCancelled; }
            set { mvarSearchCancelled = value; }
        }

        public bool SearchBothCFDIType
        {
            get { return mvarSearchBothCFDIType; }
            set { mvarSearchBothCFDIType = value; }
        }

        public bool SearchCancelledInProcess
        {
            get { return mvarSearchCancelledInProcess; }
            set { mvarSearchCancelledInProcess = value; }
        }

        public int FoundCancelled
        {
            get { return mvarFoundCancelled; }
            set { mvarFoundCancelled = value; }
        }

        public int SearchByRFC
        {
            get { return mvarSearchWhitRFC; }
            set { mvarSearchWhitRFC = value; }
        }
        #endregion

        #region Timer Methods
        /// <summary>
        /// Called directly by Refresh with null arguments, not through a timer event; it sets the
        /// total once and then starts the timer that drives the validation tick.
        /// </summary>
        private void mvarTimer_Tick(object sender, EventArgs e)
        {
            try
            {
                mvarPercent = "0%";
                mvarCFDIPercent = "0%";
                mvarOtherTOTALPercent = "0%";
                if (mvarSearchCancelled)
                {
                    // Each enabled option doubles the type count: both CFDI types and the
                    // in-process search give 2 × 2 = 4.
                    var number_types = (SearchBothCFDIType ? 2 : 1) * (SearchCancelledInProcess ? 2 : 1);

                    if (this.SearchByRFC > 0)
                    {
                        mvarTotalCounter = SearchByRFC;
                    }
                    else
                    {
                        // Whole days are counted inclusively. Example: start 1 Jan and end 2 Jan
                        // give 3 Jan minus 1 Jan = 172,800 seconds, times 4 types = 691,200 units.
                        mvarTotalCounter = (mvarGlobalEndDate.Date.AddDays(1) - mvarGlobalStartDate.Date).TotalSeconds * number_types;
                    }
                }
                else
                {
                    if (this.SearchByRFC > 0)
                    {
                        mvarTotalCounter = SearchByRFC;
                    }
                    else
                    {
                        // GetCountCFDITypes returns 1 on a query failure but 0 when no matching
                        // params exist, and 0 leaves the total at zero so no progress is ever
                        // added.
                        mvarTotalCounter = (mvarGlobalEndDate.Date.AddDays(1) - mvarGlobalStartDate.Date).TotalSeconds * (GetCountCFDITypes(mvarProcessId));
                    }
                }
                mvarTimer = new Timer();
                mvarTimer.Tick += new EventHandler(mvarTimer_Validacion_Tick);
                // 10,000 ms, so database counts are polled every ten seconds in addition to the
                // direct call from each Refresh.
                mvarTimer.Interval = 10000;
                mvarTimer.Start();
            }
            catch { }
        }
        void mvarTimer_Validacion_Tick(object sender, EventArgs e)
        {
            try
            {
                // Skips until the total is set and at least one Refresh has added progress.
                if (mvarTotalCounter > 0 && mvarTOTALPercent > 0)
                {
                    if (!mvarSearchCancelled)
                    {
                        // Polling continues while any of the three stages is not yet reported
                        // finished; once all are, the timer is stopped and only the blended
                        // percent is recomputed.
                        if (mvarStopProcessCFD == false || mvarStopProcessXML == false || mvarStopProcessOther == false)
                        {
                            DataTable dtReturn = GetCountProcessed(mvarProcessId);
                            if (dtReturn.Rows.Count > 0)
                            {
                                // A DBNull in any of these count columns makes Convert.ToInt32
                                // throw, which the outer catch absorbs, ending the tick quietly.
                                mvarXMLRecords = Convert.ToInt32(dtReturn.Rows[0]["CFDIR"]);
                                mvarXMLFound = Convert.ToInt32(dtReturn.Rows[0]["CFDIE"]);
                                mvarXMLNotFound = Convert.ToInt32(dtReturn.Rows[0]["CFDIN"]);
                                mvarOtherFound = Convert.ToInt32(dtReturn.Rows[0]["TOTALO"]);
                                if (dtReturn.Rows[0]["CFDIT"].Equals(DBNull.Value))
                                {
                                    return;
                                }
                                if (dtReturn.Rows[0]["XMLT"].Equals(DBNull.Value))
                                {
                                    return;
                                }
                                if (dtReturn.Rows[0]["CFDIO"].Equals(DBNull.Value))
                                {
                                    return;
                                }
                                // Convert.ToBoolean turns any non-zero count into true.
                                mvarStopProcessCFD = System.Convert.ToBoolean(dtReturn.Rows[0]["CFDIT"]);
                                mvarStopProcessXML = System.Convert.ToBoolean(dtReturn.Rows[0]["XMLT"]);
                                mvarStopProcessOther = System.Convert.ToBoolean(dtReturn.Rows[0]["CFDIO"]);
                                mvarXMLCancelCounterText = string.Format("{0} - Revisados", mvarXMLFound);
                                mvarXMLJustificationRequestCounter = string.Format("{0} - Solicitudes", mvarXMLNotFound);
                                mvarTotalCounterText = string.Format("{0} - Otros", mvarOtherFound);
                                if (mvarXMLRecords > 0)
                                {
                                    // The processed count is refreshed only while it is below the
                                    // record count and is clamped to it, so the first stage never
                                    // shows more than 100%.
                                    if (mvarCFDIRecords < mvarXMLRecords)
                                    {
                                        mvarCFDIRecords = Convert.ToInt32(dtReturn.Rows[0]["CFDIP"]);
                                        if (mvarCFDIRecords > mvarXMLRecords)
                                        {
                                            mvarCFDIRecords = mvarXMLRecords;
                                        }
                                        // The third stage's denominator is the processed records
                                        // plus the Records sum reported as TOTALO.
                                        mvarOtherRecords = mvarCFDIRecords + mvarOtherFound;
                                    }
                                    // All operands are doubles, so there is no integer division.
                                    // Example: 10 of 40 records gives 100 / 40 × 10 = 25, shown as
                                    // "25.0 %".
                                    mvarCFDIProcessed = 100 / mvarXMLRecords * mvarCFDIRecords;
                                    mvarCFDIPercent = mvarCFDIProcessed.ToString("0.0#") + " %";
                                    mvarRFCText = string.Format("{0} de {1} registros", mvarCFDIRecords.ToString(), mvarXMLRecords.ToString());
                                }
                                if (mvarOtherRecords > 0)
                                {
                                    if (mvarXMLPercent < mvarOtherRecords)
                                    {
                                        mvarXMLPercent = Convert.ToInt32(dtReturn.Rows[0]["XMLP"]);
                                        if (mvarXMLPercent > mvarOtherRecords)
                                        {
                                            mvarXMLPercent = mvarOtherRecords;
                                        }
                                    }
                                    mvarXMLProcessed = 100 / mvarOtherRecords * mvarXMLPercent;
                                    mvarOtherTOTALPercent = mvarXMLProcessed.ToString("0.0#") + " %";
                                    mvarXMLText = string.Format("{0} de {1} cfdi's", mvarXMLPercent.ToString(), mvarOtherRecords.ToString());
                                }
                            }
                            else
                            {
                                return;
                            }
                        }
                        else
                        {
                            mvarTimer.Stop();
                        }
                        double _cfdi = mvarTOTALPercent;
                        // Each later stage is scaled by the one before it. Example: total 80,
                        // processed 50 and validated 50 give 80, 40 and 20, averaged to 46.67,
                        // shown as "46.67 %".
                        double _xml = _cfdi * mvarCFDIProcessed / 100;
                        double _other = _xml * mvarXMLProcessed / 100;
                        double _global = (_cfdi + _xml + _other) / 3;
                        mvarGlobalPercent = _global.ToString("0.0#") + " %";
                        if (mvarStopProcessCFD)
                        {
                            mvarSubText = "Finalizado";
                            mvarPercent = Math.Round(mvarTOTALPercent).ToString("0.0#") + " %";
                        }
                    }
                    else
                    {
                        // FoundCancelled is moved into the reviewed count and reset to zero, so
                        // each value is added here once; Refresh has already added the same value
                        // to mvarXMLNotFound or mvarOtherFound before calling this tick.
                        mvarXMLFound += FoundCancelled;
                        FoundCancelled = 0;
                        mvarXMLCancelCounterText = string.Format("{0} - Revisados", mvarXMLFound);
                        mvarXMLJustificationRequestCounter = string.Format("{0} - Solicitudes", mvarXMLNotFound);
                        mvarTotalCounterText = string.Format("{0} - Otros", mvarOtherFound);
                        mvarGlobalPercent = mvarTOTALPercent.ToString("0.0#") + " %";
                        // Rounding means 99.5 or more already counts as finished.
                        if (Math.Round(mvarTOTALPercent) >= 100)
                        {
                            mvarSubText = "Finalizado";
                            mvarPercent = Math.Round(mvarTOTALPercent).ToString("0.0#") + " %";
                        }
                    }
                }
            }
            catch { }
        }
        #endregion

        #region Methods
        /// <summary>
        /// Call once for each finished date window of one CFDI type. The window's share is its
        /// seconds plus one over the total. Example: 00:00:00 to 23:59:59 is 86,399 + 1 = 86,400
        /// seconds, which against a 172,800 total adds 50%.
        /// </summary>
        public void Refresh(DateTime StartDate, DateTime EndDate, int CFDIType)
        {
            try
            {
                if (mvarTimer == null)
                {
                    mvarTimer_Tick(null, null);
                }
                if (mvarTotalCounter > 0)
                {

                    mvarTOTALPercent += 100 / mvarTotalCounter * ((EndDate - StartDate).TotalSeconds + 1);
                    mvarPercent = mvarTOTALPercent.ToString("0.0#") + " %";
                    // Types other than 0 and 1 still add to the percent, but the method returns
                    // before updating the captions or running the tick.
                    switch (CFDIType)
                    {
                        case 0:
                            {
                                mvarText = "Emitidos";
                                break;
                            }
                        case 1:
                            {
                                mvarText = "Recibidos";
                                break;
                            }
                        default:
                            return;
                    }
                    if (SearchCancelled)
                    {
                        mvarText += " - Cancelados";
                        if (CFDIType == 0)
                        {
                            mvarXMLNotFound += FoundCancelled;
                        }
                        else
                        {
                            mvarOtherFound += FoundCancelled;
                        }
                    }
                    // Dates are compared in their short string form, so a window inside one day
                    // gets the single-date caption.
                    if (StartDate.ToShortDateString() != EndDate.ToShortDateString())
                    {
                        mvarSubText = string.Format("{0} del {1} al {2}", mvarText, StartDate.ToShortDateString(), EndDate.ToShortDateString());
                    }
                    else
                    {
                        mvarSubText = string.Format("{0} del {1}", mvarText, StartDate.ToShortDateString());
                    }
                    mvarTimer_Validacion_Tick(null, null);
                }
            }
            catch (Exception)
            {
            }
        }
        /// <summary>
        /// Used when progress is counted per RFC: each call adds 100 / total. With SearchByRFC at
        /// 250, each call adds 0.4%, and calls stop adding once the percent reaches 100.
        /// </summary>
        public void Refresh(string RFC, int CFDIType)
        {
            try
            {
                if (mvarTimer == null)
                {
                    mvarTimer_Tick(null, null);
                }
                if (mvarTotalCounter > 0 && mvarTOTALPercent < 100)
                {
                    mvarTOTALPercent += 100 / mvarTotalCounter;
                    mvarPercent = mvarTOTALPercent.ToString("0.0#") + " %";
                    switch (CFDIType)
                    {
                        case 0:
                            {
                                mvarText = "Emitidos";
                                break;
                            }
                        case 1:
                            {
                                mvarText = "Recibidos";
                                break;
                            }
                        default:
                            return;
                    }
                    if (SearchCancelled)
                    {
                        mvarText += " - Cancelados";
                        if (CFDIType == 0)
                        {
                            mvarXMLNotFound += FoundCancelled;
                        }
                        else
                        {
                            mvarOtherFound += FoundCancelled;
                        }
                    }
                    mvarRFCCounter++;
                    // Counter and total use thousands separators, for example "Emitidos
                    // 1,204/2,500 followed by the RFC".
                    mvarSubText = string.Format("{0} {1:#,##0}/{2:#,##0} {3}...", mvarText, mvarRFCCounter, mvarTotalCounter, RFC);
                    mvarTimer_Validacion_Tick(null, null);
                }
            }
            catch { }
        }

        public void HideWaitPanel()
        {

        }

        /// <summary>
        /// Returns one aggregate row for the process, or null if the query fails; the caller then
        /// throws on Rows, and that exception is absorbed. This query uses the system connection
        /// string, not the ConnectionString property.
        /// </summary>
        public DataTable GetCountProcessed(int ProcessId)
        {
            try
            {
                // Only the final Format call uses its arguments; in the earlier calls the extra
                // table-name argument has no placeholder and is ignored.
                string query = string.Empty + string.Format("SELECT COUNT(*) AS CFDIR, ", "XOR_SatelitesDownload");
                query += string.Format("IFNULL(SUM(Records), 0) AS TOTALO, ", "XOR_SatelitesDownload");
                query += string.Format("SUM(CASE WHEN Encontrado IS TRUE THEN 1 ELSE 0 END) AS CFDIE, ", "XOR_SatelitesDownload");
                query += string.Format("SUM(CASE WHEN Encontrado IS NULL THEN 1 ELSE 0 END) AS CFDIN, ", "XOR_SatelitesDownload");
                query += string.Format("SUM(CASE WHEN Validado IS TRUE THEN 1 ELSE 0 END) AS CFDIP, ", "XOR_SatelitesDownload");
                query += string.Format("COALESCE(SUM(Validados), 0) AS XMLP, ", "XOR_SatelitesDownload");
                query += string.Format("SUM(CASE WHEN Encontrado IS NULL AND SearchWithWildCard IS FALSE THEN 1 ELSE 0 END) AS CFDIT, SUM(CASE WHEN Validado IS NULL AND ATTACHMENT IS NULL AND Encontrado IS TRUE THEN 1 ELSE 0 END) AS XMLT, ", "XOR_SatelitesDownload");
                // CFDIO is 1 only when the Finish values add up to the row count; with no rows the
                // SUM is NULL, so the CASE yields 0.
                query += string.Format("CASE WHEN COUNT(*) = SUM (Finish) THEN 1 ELSE 0 END AS CFDIO FROM {0} WHERE ProcessId = {1};", "XOR_SatelitesDownload", ProcessId);
                return SqlHelper.ExecuteDatatable(query, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString);
            }
            catch(Exception) { return null; }
        }
        /// <summary>
        /// Counts parameter rows of type C or R for the process; this is used as the type
        /// multiplier for the total, and a failed query yields 1.
        /// </summary>
        public int GetCountCFDITypes(int ProcessId)
        {
            try
            {
                return System.Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format("SELECT Count(*) FROM {0} WHERE ProcessId = {1} AND Table_Type IN (\'C\', \'R\')", "XOR_SatelitesDownloadParams", ProcessId), ConnectionString));
            }
            catch(Exception) { return 1; }
        }
        #endregion
    }
}
