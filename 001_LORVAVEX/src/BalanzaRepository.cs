/*
 * Writes and removes trial-balance records (CLS_BalanzaComprobacion_v1_3.Balanza) in book "350",
 * which is stored as a header table plus a detail table. Insert and update flatten a balance into
 * column/value pairs for the header, plus one list per account for the detail rows, and hand both
 * to Functions for the write. DeleteBalanzaRows instead composes raw SQL against the header and
 * detail table names the constructor resolves through CLS_MAESTRA. The connection string comes
 * from the global configuration at construction and can be replaced later, but the table names are
 * resolved only once, in the constructor.
 */
using System;
using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ContabilidadElectronica;
using LORVAVEX.PROCNASA.DataAccess;


internal sealed class BalanzaRepository {
    
    /// <summary>
    /// Created only when the constructor finds a connection string; otherwise it stays null, along
    /// with tableH and tableD.
    /// </summary>
    public CLS_MAESTRA Maestra;
    
    /// <summary>
    /// Header table name for book "350"; it stays null when no connection string existed at
    /// construction, and DeleteBalanzaRows then does nothing.
    /// </summary>
    private string tableH;
    
    /// <summary>
    /// Detail table name for the same book; DeleteBalanzaRows links its rows to header rows through
    /// NUM_DOC.
    /// </summary>
    private string tableD;

    private string _ConnectionString;

    /// <summary>
    /// The field is still null at this point, so the first check always passes and the global
    /// SystemConnectionString is taken whenever it is non-empty. Calling SetConnectionString
    /// afterwards does not load Maestra or the table names.
    /// </summary>
    public BalanzaRepository() {
        //Asignamos la cadena de conexión
        if (string.IsNullOrEmpty(GetConnectionString()) && !string.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
        {
            SetConnectionString(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString);
        }

        if (!string.IsNullOrEmpty(GetConnectionString()))
        {
            Maestra = new CLS_MAESTRA();
            this.tableH = Maestra.GetHeaderTableName("350");
            this.tableD = Maestra.GetDetailTableName("350");
        }

    }

    public string GetConnectionString()
    {
        return this._ConnectionString;
    }

    public void SetConnectionString(string value)
    {
        this._ConnectionString = value;
    }

    /// <summary>
    /// Returns what Functions.InsertinBook returns, or 0 for a null balance without touching
    /// storage. Any failure, including one inside Functions, is rethrown as a new Exception that
    /// carries only the original message text.
    /// </summary>
    public int InsertBalanza(CLS_BalanzaComprobacion_v1_3.Balanza _Balanza)
    {
        int result;
        try
        {
            if (_Balanza != null)
            {
                //Armar cabecera.
                List<CLS_FieldValues> _headerInfo = null;
                List<List<CLS_FieldValues>> _itemInfo = null;


                //Proceso de carga de la cabecera
                _headerInfo = new List<CLS_FieldValues>();
                // Anio goes to [252] and Mes to [250]; DeleteBalanzaRows later finds a month's
                // rows by these same two columns.
                _headerInfo.Add(new CLS_FieldValues("[252]", _Balanza.Anio, ModEnums.FieldType.INT));
                _headerInfo.Add(new CLS_FieldValues("[250]", _Balanza.Mes, ModEnums.FieldType.STRING));
                _headerInfo.Add(new CLS_FieldValues("[036]", _Balanza.RFC, ModEnums.FieldType.RFC));
                _headerInfo.Add(new CLS_FieldValues("[315]", _Balanza.TipoEnvio, ModEnums.FieldType.STRING));
                _headerInfo.Add(new CLS_FieldValues("[024]", _Balanza.Certificado, ModEnums.FieldType.STRING));//Certificado.
                _headerInfo.Add(new CLS_FieldValues("[022]", _Balanza.NoCertificado, ModEnums.FieldType.STRING));//NoCert.
                _headerInfo.Add(new CLS_FieldValues("[021]", _Balanza.Sello, ModEnums.FieldType.STRING));//Sello.
                _headerInfo.Add(new CLS_FieldValues("[113]", _Balanza.Version, ModEnums.FieldType.STRING));//Version.
                _headerInfo.Add(new CLS_FieldValues("[174]", _Balanza.XMLSAT, ModEnums.FieldType.STRING));//XMLSAT.

                //Proceso de carga de las cuentas de la balanza.
                if (_Balanza.Ctas != null && _Balanza.Ctas.Count > 0)
                {
                    _itemInfo = new List<List<CLS_FieldValues>>();
                    //Iterar cada una de las cuentas y cargar en la lista que contiene los registros del detalle.
                    foreach (LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ContabilidadElectronica.CLS_BalanzaComprobacion_v1_3.Ctas item in _Balanza.Ctas)
                    {
                        // Each account becomes one inner list with the same five columns in the
                        // same order, and each inner list is one detail row.
                        List<CLS_FieldValues> itemValues = new List<CLS_FieldValues>();
                        itemValues.Add(new CLS_FieldValues("[421]", item.SaldoIni, ModEnums.FieldType.INT));
                        itemValues.Add(new CLS_FieldValues("[914]", item.SaldoFin, ModEnums.FieldType.INT));
                        itemValues.Add(new CLS_FieldValues("[373]", item.Haber, ModEnums.FieldType.INT));
                        itemValues.Add(new CLS_FieldValues("[384]", item.Debe, ModEnums.FieldType.INT));
                        itemValues.Add(new CLS_FieldValues("[843]", item.NumCta, ModEnums.FieldType.RFC));
                        _itemInfo.Add(itemValues);
                    }
                }

                // The book code "350" must match the one the constructor used to resolve table
                // names, because DeleteBalanzaRows works on those tables directly.
                result = Functions.InsertinBook("350", _headerInfo, _itemInfo, GetConnectionString());
            }
            else
            {
                result = 0;
            }
        }
        catch (Exception ex)
        {
            throw new Exception(string.Format("No fue posible registrar el Balanza de Comprobación 1.3 en el Sistema. El error presentado es: [{0}]", ex.Message));
        }
        return result;
    }

    /// <summary>
    /// Builds exactly the same header and detail lists as InsertBalanza, then passes _Balanza.Id so
    /// UpdateinBook targets the existing record. Returns 0 for a null balance. Column changes need
    /// to be made in both methods so that inserted and updated records keep the same layout.
    /// </summary>
    public int UpdateBalanza(CLS_BalanzaComprobacion_v1_3.Balanza _Balanza)
    {
        int result;
        try
        {
            if (_Balanza != null)
            {
                //Armar cabecera.
                List<CLS_FieldValues> _headerInfo;
                List<List<CLS_FieldValues>> _itemInfo = null;


                //Proceso de carga de la cabecera
                _headerInfo = new List<CLS_FieldValues>();
                _headerInfo.Add(new CLS_FieldValues("[252]", _Balanza.Anio, ModEnums.FieldType.INT));
                _headerInfo.Add(new CLS_FieldValues("[250]", _Balanza.Mes, ModEnums.FieldType.STRING));
                _headerInfo.Add(new CLS_FieldValues("[036]", _Balanza.RFC, ModEnums.FieldType.RFC));
                _headerInfo.Add(new CLS_FieldValues("[315]", _Balanza.TipoEnvio, ModEnums.FieldType.STRING));
                _headerInfo.Add(new CLS_FieldValues("[024]", _Balanza.Certificado, ModEnums.FieldType.STRING));//Certificado.
                _headerInfo.Add(new CLS_FieldValues("[022]", _Balanza.NoCertificado, ModEnums.FieldType.STRING));//NoCert.
                _headerInfo.Add(new CLS_FieldValues("[021]", _Balanza.Sello, ModEnums.FieldType.STRING));//Sello.
                _headerInfo.Add(new CLS_FieldValues("[113]", _Balanza.Version, ModEnums.FieldType.STRING));//Version.
                _headerInfo.Add(new CLS_FieldValues("[174]", _Balanza.XMLSAT, ModEnums.FieldType.STRING));//XMLSAT.

                //Proceso de carga de las cuentas de la balanza.
                if (_Balanza.Ctas != null && _Balanza.Ctas.Count > 0)
                {
                    List<CLS_FieldValues> itemValues;
                    _itemInfo = new List<List<CLS_FieldValues>>();
                    //Iterar cada una de las cuentas y armar los valores del detalle.
                    foreach (LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ContabilidadElectronica.CLS_BalanzaComprobacion_v1_3.Ctas item in _Balanza.Ctas)
                    {
                        //Nuevo registro.
                        itemValues = new List<CLS_FieldValues>();

                        itemValues.Add(new CLS_FieldValues("[421]", item.SaldoIni, ModEnums.FieldType.INT));
                        itemValues.Add(new CLS_FieldValues("[914]", item.SaldoFin, ModEnums.FieldType.INT));
                        itemValues.Add(new CLS_FieldValues("[373]", item.Haber, ModEnums.FieldType.INT));
                        itemValues.Add(new CLS_FieldValues("[384]", item.Debe, ModEnums.FieldType.INT));
                        itemValues.Add(new CLS_FieldValues("[843]", item.NumCta, ModEnums.FieldType.RFC));
                        _itemInfo.Add(itemValues);
                    }
                }

                // The record is identified by _Balanza.Id, which is not among the header values
                // themselves.
                result = Functions.UpdateinBook("350", _headerInfo, _itemInfo, _Balanza.Id, GetConnectionString());

            }
            else
            {
                result = 0;
            }
        }
        catch (Exception ex)
        {
            throw new Exception(string.Format("No fue posible registrar el Balanza de Comprobación 1.3 en el Sistema. El error presentado es: [{0}]", ex.Message));
        }
        return result;
    }

    /// <summary>
    /// Deletes every record of one month by matching [250] against month and [252] against year.
    /// Nothing runs when year is not positive, when month is empty, or when the table names were
    /// not resolved. Example: year 5 with month "0'3" produces the literal '0''3', and 5 is written
    /// unquoted.
    /// </summary>
    public void DeleteBalanzaRows(int year, string month)
    {
        string sqlText;


        try
        {
            if (year > 0 && !string.IsNullOrEmpty(month) && !string.IsNullOrEmpty(tableH) && !string.IsNullOrEmpty(tableD))
            {
                // Doubling single quotes keeps the month inside its quoted SQL literal; the int
                // year needs no escaping.
                string safeMonth = month.Replace("'", "''");

                //Elimina el detalle.
                sqlText = String.Format("Delete BCH FROM [{0}] BCH Inner join [{1}] BC on BCH.[NUM_DOC] = BC.[NUM_DOC] Where BC.{2} = '{4}'  AND BC.{3} = {5}",
                    tableD, tableH, "[250]", "[252]", safeMonth, year);
                // Detail rows go first because they are found by joining to the header on NUM_DOC;
                // once the header rows were gone, those detail rows could no longer be matched.
                SqlHelper.ExecuteScalar(sqlText, GetConnectionString(), 0);

                //Eliminar la cabecera.
                sqlText = String.Format("DELETE FROM [{0}] Where {1} = '{3}' AND {2} = {4}", tableH, "[250]", "[252]", safeMonth, year);
                // Header rows are removed only after their detail rows.
                SqlHelper.ExecuteScalar(sqlText, GetConnectionString(), 0);
            }
        }
        catch (Exception ex)
        {
            // Rewraps the failure, keeping only the original message text.
            throw new Exception(string.Format("{0}", ex.Message));
        }
    }
}
