/*
 * Builds and maintains a result table with one row per invoice, keyed by its uuid column, and
 * reports import progress. AddInvoiceRow creates the table and its columns on first use. UpsertRow
 * then adds or updates rows by uuid, so it needs the table and primary key to exist already.
 * AdvanceProgress accumulates fractional steps and reports only whole-number changes.
 * ImportRequest picks the import path from the request's Overwrite flag.
 */
#region Espacios de nombres

using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using System;
using System.Data;

#endregion

internal sealed partial class CfdiImporter
{
    #region Funciones públicas
    /// <summary>
    /// Creates the table and defines its columns only while it has none, so later calls just append
    /// rows. A null invoice still sets up the table and schema but adds no row.
    /// </summary>
    public void AddInvoiceRow(CLS_gMaestraInfo invoice)
    {
        if (GetResultTable() == null)
        {
            SetResultTable(new DataTable());
        }

        if (GetResultTable().Columns.Count == 0)
        {
            GetResultTable().Columns.Add(new DataColumn(StringLookup.wk(996438229), typeof(string)));
            GetResultTable().Columns.Add(new DataColumn(StringLookup.wk(996446743), typeof(string)));
            GetResultTable().Columns.Add(new DataColumn(StringLookup.wk(996486177), typeof(string)));
            GetResultTable().Columns.Add(new DataColumn(StringLookup.wk(996486601), typeof(string)));
            GetResultTable().Columns.Add(new DataColumn(StringLookup.wk(996486647), typeof(string)));
            GetResultTable().Columns.Add(new DataColumn(StringLookup.wk(996486557), typeof(DateTime)));
            GetResultTable().Columns.Add(new DataColumn(StringLookup.wk(996417977), typeof(DateTime)));
            GetResultTable().Columns.Add(new DataColumn(StringLookup.wk(996438165), typeof(decimal)));
            GetResultTable().Columns.Add(new DataColumn(StringLookup.wk(996436257), typeof(string)));
            GetResultTable().Columns.Add(new DataColumn(StringLookup.wk(996440297), typeof(string)));
            GetResultTable().Columns.Add(new DataColumn(StringLookup.wk(996415695), typeof(bool)));
            GetResultTable().Columns.Add(new DataColumn(StringLookup.wk(996486538), typeof(bool)));
            GetResultTable().Columns.Add(new DataColumn(StringLookup.wk(996499901), typeof(bool)));
            GetResultTable().Columns.Add(new DataColumn(StringLookup.wk(996471425), typeof(string)));

            // The key on the first column is what lets UpsertRow use Rows.Find. Adding a second
            // row with the same uuid throws a ConstraintException.
            GetResultTable().PrimaryKey = new[] { GetResultTable().Columns[StringLookup.wk(996438229)] };
        }

        if (invoice != null)
        {
            var row = GetResultTable().NewRow();
            row[StringLookup.wk(996438229)] = invoice.uuid;
            row[StringLookup.wk(996446743)] = invoice.RFCEmisor;
            row[StringLookup.wk(996486177)] = invoice.RazonSocialEmisor;
            row[StringLookup.wk(996486601)] = invoice.RFCReceptor;
            row[StringLookup.wk(996486647)] = invoice.RazonSocialReceptor;
            row[StringLookup.wk(996486557)] = invoice.FechaFacturacion;
            row[StringLookup.wk(996417977)] = invoice.FechaTimbrado;
            row[StringLookup.wk(996438165)] = invoice.Total;
            row[StringLookup.wk(996436257)] = invoice.Origen;
            row[StringLookup.wk(996440297)] = invoice.TipoComprobante;
            // The stored flag is the inverse of Cancelado, so a canceled invoice gets false.
            row[StringLookup.wk(996415695)] = !invoice.Cancelado;
            // Both flags start as true and the message column gets a fixed initial text, which
            // UpsertRow may later replace together with the second flag.
            row[StringLookup.wk(996486538)] = true;
            row[StringLookup.wk(996499901)] = true;
            row[StringLookup.wk(996471425)] = StringLookup.wk(996439139);

            GetResultTable().Rows.Add(row);
        }
    }

    /// <summary>
    /// Without an existing table and primary key, Find fails. A new row sets only the uuid, two
    /// flags and the message, and its other columns stay DBNull.
    /// </summary>
    public void UpsertRow(string uuid, string message, bool valid)
    {
        if (GetResultTable().Rows.Find(uuid) == null)
        {
            var newRow = GetResultTable().NewRow();
            newRow[StringLookup.wk(996438229)] = uuid;
            newRow[StringLookup.wk(996486538)] = true;
            newRow[StringLookup.wk(996499901)] = valid;
            newRow[StringLookup.wk(996471425)] = message;

            GetResultTable().Rows.Add(newRow);
        }
        else
        {
            // BeginEdit and EndEdit group the message and flag changes into a single edit of the
            // same found row.
            GetResultTable().Rows.Find(uuid).BeginEdit();

            GetResultTable().Rows.Find(uuid)[StringLookup.wk(996471425)] = message;
            GetResultTable().Rows.Find(uuid)[StringLookup.wk(996499901)] = valid;

            GetResultTable().Rows.Find(uuid).EndEdit();
        }
    }


    /// <summary>
    /// Función para actualizar el progreso de la barra.
    /// </summary>
    public void AdvanceProgress()
    {
        // With a step of 0.4, the values 0.4, 0.8, 1.2 and 1.6 round to 0, 1, 1 and 2. Progress is
        // reported only at 0.8 and 1.6, where the rounded difference reaches 1.
        progressValue += progressStep;
        if (((int)Math.Round(progressValue) - (int)Math.Round(reportedProgress)) >= 1)
        {
            reportedProgress = progressValue;
            SetProgress((int)Math.Round(progressValue));
        }
    }

    /// <summary>
    /// Overwrite false uses the bulk path, and true uses the overwrite path. The string result
    /// comes from whichever one runs.
    /// </summary>
    public string ImportRequest()
    {
        if (!GetRequestInfo().Overwrite)
        {
            return ImportRequestBulk();
        }
        return ImportRequestOverwrite();
    }
    #endregion
}
