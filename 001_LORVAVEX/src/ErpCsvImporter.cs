/*
 * Loads every .csv file in a folder into the table mapped to the ERP configuration book, then
 * moves each file into a subfolder according to its outcome. ImportCsvFolder fetches an empty copy
 * of the table's schema and appends one row per qualifying CSV line from all files. It sends the
 * whole batch in one SqlBulkCopy. A file that throws while being read or mapped has its rows
 * removed and goes to DocDanados; the others go to ArchivosCargados only after the bulk copy. When
 * rows were loaded, ActualizaColumnasSat then runs one UPDATE against a SAT fiscal-regime table.
 * CountRecords and ImportCsvFolder both return 0 without touching the database when no table name
 * was resolved.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects;
using System.Data;
using LORVAVEX.PROCNASA.DataAccess;
using LORVAVEX.PROCNASA.GLOBAL;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.PROCNASA;
using LORVAVEX.PROCNASA.DataAccess.Old;
using System.Data.SqlClient;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using System.IO;

/// <summary>
/// Importa archivos CSV del ERP
/// </summary>
internal sealed class ErpCsvImporter
{
    #region Propiedades del Objeto

    /// <summary>
    /// CLS_MAESTRA
    /// </summary>
    public CLS_MAESTRA masterData;

    /// <summary>
    /// TableName
    /// </summary>
    private string _TableName;

    /// <summary>
    ///  CLS_ConfigERPInfo
    /// </summary>
    private CLS_ConfigERPInfo localCLS_ConfigElectronicInvoiceInfo;

    /// <summary>
    /// ConnectionString - Cadena de conexión.
    /// </summary>
    private String _ParentConnectionString;

    #endregion Propiedades del Objeto

    #region Constructor

    /// <summary>
    /// constructor
    /// </summary>
    public ErpCsvImporter()
    {
        // Without CONFIG.SystemConnectionString nothing is initialised, so _TableName stays null
        // and both public data methods return 0.
        if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
        {
            SetConnectionString(CONFIG.SystemConnectionString);

            this.masterData = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
            _TableName = this.masterData.GetHeaderTableName(CLS_ConfigERPInfo.s_BOOKNAME_s);
            localCLS_ConfigElectronicInvoiceInfo = new CLS_ConfigERPInfo();
        }
    }

    #endregion

    #region Metodos

    /// <summary>
    /// GetConnectionString
    /// </summary>
    public String GetConnectionString()
    {
        return _ParentConnectionString;
    }

    /// <summary>
    /// SetConnectionString
    /// </summary>
    public void SetConnectionString(string strCADENA)
    {
        _ParentConnectionString = strCADENA;
    }

    /// <summary>
    /// CountRecords: Recupera el total de registros
    /// </summary>
    public int CountRecords()
    {
        try
        {
            if (!string.IsNullOrEmpty(_TableName))
            {
                // Counts every row in the table, with no filter.
                return Convert.ToInt32(SqlHelper.ExecuteScalar(String.Format("SELECT COUNT(1) FROM {0}", _TableName), GetConnectionString()));
            }

            return 0;
        }
        catch (Exception ex)
        {
            // Failures are rethrown with a fixed "TotalPorId: " prefix followed by the inner
            // message.
            throw new Exception(string.Format("TotalPorId: {0}", ex.Message)); ;
        }

    }

    /// <summary>
    /// ImportCsvFolder
    /// </summary>
    public int ImportCsvFolder(String path)
    {
        try
        {
            if (!string.IsNullOrEmpty(_TableName))
            {
                DataTable DT = new DataTable();
                // Both destination folders sit under the path returned by Funciones.mod_path_, and
                // each is created only when a file is first moved into it.
                String loadedFolder = System.IO.Path.Combine(Funciones.mod_path_(path), "ArchivosCargados");
                String damagedFolder = System.IO.Path.Combine(Funciones.mod_path_(path), "DocDanados");
                DataRow localRow;
                // SELECT TOP 0 returns no rows but the table's full column set, so the in-memory
                // batch has the same columns in the same order as the destination for the bulk
                // copy.
                DT = SqlHelper.ExecuteDatatable(string.Format("SELECT TOP 0  * FROM {0}", _TableName), GetConnectionString());
                String nameFile = "";
                List<string> loadedFiles = new List<string>();
                // Only the top-level *.csv files are scanned, because GetFiles without a
                // SearchOption does not recurse.
                foreach (var item in Directory.GetFiles(Funciones.mod_path_(path), "*.csv"))
                {
                    // The row count before this file is recorded so that a failure partway through
                    // removes only this file's rows and keeps the rows of earlier files.
                    int fileFirstRow = DT.Rows.Count;
                    try
                    {
                        foreach (DataRow dr in LORVAVEX.PROCNASA.BusinessLayer.CLS_Excel.GetCSVFileData(item).Rows)
                        {
                            // A line is kept only if column 2 is non-empty, does not contain "RFC"
                            // and is at most 13 characters long. For example, a 12- or
                            // 13-character value passes, while an empty cell or a line whose
                            // column 2 reads RFC is dropped.
                            if (!string.IsNullOrEmpty(dr[2].ToString()) && !dr[2].ToString().Contains("RFC") && dr[2].ToString().Length <= 13)
                            {
           
                                localRow = DT.NewRow();
                                // Id is the row's 1-based position in this call's batch. After a
                                // rolled-back file, the freed numbers are reused: if rows 1–5 are
                                // kept and the next file fails after adding rows 6–7, the
                                // following file starts again at 6.
                                localRow["Id"] = (DT.Rows.Count + 1).ToString();
                                // CSV columns 1 to 19 are copied by position into the named
                                // columns in order, and column 0 is not copied. A line with fewer
                                // than 20 columns throws, which sends the whole file down the
                                // failure path.
                                localRow["Amortizacion"] = dr[1].ToString();
                                localRow["RFC"] = dr[2].ToString();
                                localRow["Empresa"] = dr[3].ToString();
                                localRow["CreditoInfonavitAnterior"] = dr[4].ToString();
                                localRow["Importe"] = dr[5].ToString();
                                localRow["TipoMovimientoSUA"] = dr[6].ToString();
                                localRow["TipoCreditoCGUAN"] = dr[7].ToString();
                                localRow["IMSS1Porciento"] = dr[8].ToString();
                                localRow["Inscripcion"] = dr[9].ToString();
                                localRow["ImporteVivComp"] = dr[10].ToString();
                                localRow["ImporteIMSS"] = dr[11].ToString();
                                localRow["ImporteRetiro"] = dr[12].ToString();
                                localRow["ImporteCesantiaVejez"] = dr[13].ToString();
                                localRow["ImporteInfonavit"] = dr[14].ToString();
                                localRow["ImporteSUMAT"] = dr[15].ToString();
                                localRow["ImporteFPGC"] = dr[16].ToString();
                                localRow["Importe1Porciento"] = dr[17].ToString();
                                localRow["ImporteTotal"] = dr[18].ToString();
                                // The name of the last target column comes from StringLookup.wk.
                                localRow[StringLookup.wk(996499550)] = dr[19].ToString();

                                DT.Rows.Add(localRow);
                            }
                        }

                        // A file counts as loaded only once all of its lines are mapped; it is
                        // moved after the bulk copy, not here.
                        loadedFiles.Add(item);
                    }
                    catch
                    {
                        while (DT.Rows.Count > fileFirstRow) DT.Rows.RemoveAt(fileFirstRow);
                        // The exception is not rethrown, so the loop continues with the next file.
                        // This file is moved into DocDanados, replacing any earlier file there
                        // with the same name.
                        nameFile = System.IO.Path.GetFileName(item);

                        if (!Directory.Exists(damagedFolder))
                        {
                            Directory.CreateDirectory(damagedFolder);
                        }

                        if (File.Exists(System.IO.Path.Combine(damagedFolder, nameFile))) { File.Delete(System.IO.Path.Combine(damagedFolder, nameFile)); }
                        File.Move(item, System.IO.Path.Combine(damagedFolder, nameFile));

                    }


                }

                if (DT != null)
                {
                    if (DT.Rows.Count > 0)
                    {
                        // All files' rows go to the server in a single bulk copy. If it throws,
                        // the outer catch rethrows and no loaded file is moved, so those files
                        // stay in the input folder.
                        BulkCopy(DT, _TableName);
                    }

                    // Loaded files are moved even if every one of their lines was filtered out; an
                    // existing file of the same name in ArchivosCargados is replaced.
                    foreach (var loaded in loadedFiles)
                    {
                        nameFile = System.IO.Path.GetFileName(loaded);

                        if (!Directory.Exists(loadedFolder))
                        {
                            Directory.CreateDirectory(loadedFolder);
                        }

                        if (File.Exists(System.IO.Path.Combine(loadedFolder, nameFile))) { File.Delete(System.IO.Path.Combine(loadedFolder, nameFile)); }
                        File.Move(loaded, System.IO.Path.Combine(loadedFolder, nameFile));
                    }

                    // The SAT column update runs only when at least one row was bulk copied in
                    // this call.
                    if (DT.Rows.Count > 0)
                    {
                        ActualizaColumnasSat();

                    }
                }
            }
            // Every path that does not throw returns 0, so the return value carries no count of
            // rows or files.
            return 0;
        }
        catch (Exception ex)
        {
            // Any failure, including one from the bulk copy or the SAT update, is rethrown with an
            // "error: " prefix and only the inner message.
            throw new Exception(string.Format("error: {0}", ex.Message));

        }
    }

    /// <summary>
    /// No column mappings are set, so SqlBulkCopy matches source and destination columns by
    /// ordinal, which the TOP 0 schema query keeps aligned with the destination table.
    /// </summary>
    private void BulkCopy(DataTable table, string TableName)
    {
        using (SqlBulkCopy sqlSBC = new SqlBulkCopy(GetConnectionString()))
        {
            sqlSBC.DestinationTableName = TableName;
            sqlSBC.WriteToServer(table);
            sqlSBC.Close();
        }
    }

    private void ActualizaColumnasSat()
    {
        // Resolves the physical table of the Sat_catRegimenFiscal_s book and its numeric book id,
        // which the statement below embeds as text.
        string _TableNameUPDATE = masterData.GetHeaderTableName("Sat_catRegimenFiscal_s");

        int tableid = masterData.GetBookIdbyTableName(_TableNameUPDATE);
        // The statement is built by concatenating, in this order, the UPDATE/SET prefix,
        // StringLookup fragments, this importer's table name, the SAT table name and the book id,
        // so changing any piece or its position changes the SQL.
        string queryDAO = "UPDATE " + _TableNameUPDATE+ " SET ";
        queryDAO += StringLookup.wk(996611265);
        queryDAO += StringLookup.wk(996611173);
        queryDAO += StringLookup.wk(996611528);
        queryDAO = queryDAO + StringLookup.wk(996611337) + this._TableName + StringLookup.wk(996611387) + _TableNameUPDATE + StringLookup.wk(996611367);
        queryDAO = queryDAO + StringLookup.wk(996635073) + _TableNameUPDATE + StringLookup.wk(996611828) + tableid.ToString() + StringLookup.wk(996611722);
        queryDAO += StringLookup.wk(996611710);
        queryDAO += StringLookup.wk(996611968);
        queryDAO = queryDAO + StringLookup.wk(996610243) + _TableNameUPDATE + StringLookup.wk(996610124) + this._TableName + StringLookup.wk(996610166);



        // By this point the rows are already bulk copied and the files moved, so a failure here
        // leaves that work in place while ImportCsvFolder rethrows.
        SqlHelper.ExecuteNonQuery(queryDAO, GetConnectionString());
    }

    #endregion
}
