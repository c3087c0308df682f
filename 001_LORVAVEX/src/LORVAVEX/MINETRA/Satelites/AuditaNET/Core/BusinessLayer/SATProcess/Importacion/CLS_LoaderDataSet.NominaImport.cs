/*
 * Imports payroll egress vouchers into the class's in-memory DataSet. ImportNominaRows reads the
 * importable row at a 1-based position and acts only when its voucher type equals ct.dbTipoEgreso.
 * It brings a 3.2, 3.3 or 4.0 voucher into the 3.2 model, using the two Load...to32 converters for
 * the newer versions. It then asks one of two book builders for a list of DataTables, choosing the
 * builder by a value in the related-documents table of dsfnc. The first table overwrites totals
 * and identifiers on existing importable and detail rows, and each later table becomes a new
 * document through InsertGenericDOC, which shares the sequence and day counters by ref, while
 * every row of every table is copied column by column into the detail-lines table.
 */
using System;
using System.Collections.Generic;
using System.Data;
using static LORVAVEX.PROCNASA.GLOBAL;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion;
using System.Linq;
//DOCUMENTOS XML DE IMPORTACIÓN
using CFDlibSerializer.Entities.Cfd32;

using System.Data.OleDb;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        /// <summary>
        /// numegreso and dtarel are 1-based positions into the importables and details tables of
        /// dataSet, so 1 means Rows[0]; a value below 1 or past the row count makes the row lookups
        /// throw. The three voucher parameters are alternatives, and only the one matching the
        /// row's version column is read. When dsfnc is null or lacks the related table, its rows or
        /// the version column, nothing is written.
        /// </summary>
        private void ImportNominaRows(string sourcefilefullpath, Comprobante oComprobanteCfd32, CFDlibSerializer.Entities.Cfd33.Comprobante oComprobanteCfd33, CFDlibSerializer.Entities.Cfd40.Comprobante oComprobanteCfd40, int numegreso, int dtarel, DataSet dsfnc)
        {
            try
            {
                // Starts as an empty 3.2 voucher, so a row whose version matches none of the three
                // constants still reaches the builders with this blank object rather than null.
                CFDlibSerializer.Entities.Cfd32.Comprobante xmlCFD32Egreso = new CFDlibSerializer.Entities.Cfd32.Comprobante();
                // A row of any other voucher type leaves through the else return below before any
                // table is touched.
                if (dataSet.Tables[ct.dbImportablesTable].Rows[numegreso - 1][ct.dbTipoComprobanteField].ToString() == ct.dbTipoEgreso)
                {
                    // These are separate ifs rather than else-if, each comparing the same column
                    // to a different version constant; a converter runs only on the branch that
                    // matches, so the unmatched voucher parameters are never read.
                    if (dataSet.Tables[ct.dbImportablesTable].Rows[numegreso - 1][ct.dbXMLVersionField].ToString() == ct.dbCFD32Version)
                        xmlCFD32Egreso = oComprobanteCfd32;
                    if (dataSet.Tables[ct.dbImportablesTable].Rows[numegreso - 1][ct.dbXMLVersionField].ToString() == ct.dbCFD33Version)
                        xmlCFD32Egreso = LoadComprobanteNomina33to32(oComprobanteCfd33);
                    if (dataSet.Tables[ct.dbImportablesTable].Rows[numegreso - 1][ct.dbXMLVersionField].ToString() == ct.dbCFD40Version)
                        xmlCFD32Egreso = LoadComprobanteNomina40to32(oComprobanteCfd40);
                }
                else return;
                // Local copies because InsertGenericDOC takes both by ref and may change them; the
                // detail lines below read these copies, while rowdoc is still located through the
                // untouched dtarel.
                int numSec = numegreso;
                int dia = dtarel;
                // Empty by default, so when the guard below fails the docs.Count check skips all
                // writing.
                List<DataTable> docs = new System.Collections.Generic.List<DataTable>();
                // All four conditions must hold before Rows[0] and the version column are read; &&
                // stops at the first failure, so a null dsfnc is never dereferenced.
                if(dsfnc!=null && dsfnc.Tables.Contains(ct.xdRelacionadosTable) && dsfnc.Tables[ct.xdRelacionadosTable].Rows.Count>0 &&
                    dsfnc.Tables[ct.xdRelacionadosTable].Columns.Contains(ct.dbXMLVersionField))
                {
                    // Only the first related row is inspected. Its version column is compared with
                    // ct.dbTipoPago to choose the builder, and both builders receive the 3.2
                    // voucher plus the importable row's identifier.
                    if(dsfnc.Tables[ct.xdRelacionadosTable].Rows[0][ct.dbXMLVersionField].ToString()== ct.dbTipoPago)
                    {
                        // Only this builder also receives the source file path.
                        docs = GetNomina12BookDataSet_List(sourcefilefullpath,xmlCFD32Egreso, dataSet.Tables[ct.dbImportablesTable].Rows[numegreso - 1][ct.dbImpGNIdentifierField].ToString());
                    }
                    else
                    {
                        docs = GetNominaBookDataSet_List(xmlCFD32Egreso, dataSet.Tables[ct.dbImportablesTable].Rows[numegreso - 1][ct.dbImpGNIdentifierField].ToString());
                    }                    
                }  
                // Each DataTable in docs is one document; cont separates the first, which updates
                // existing rows, from the rest, which create new ones.
                if (docs.Count > 0)
                {
                    int cont = 1;
                    foreach (DataTable documento in docs)
                    {
                        // Looked up again on every pass but always the same importable row; its
                        // identifier names the extra documents created below.
                        DataRow rowegr = dataSet.Tables[ct.dbImportablesTable].Rows[numegreso - 1];
                        // The details row at dtarel receives the first document's total and IVA.
                        DataRow rowdoc = dataSet.Tables[ct.dbDetails].Rows[dtarel - 1];
                        // Header values come only from the first row of each table, so a table
                        // with no rows throws here; DBNull becomes an empty string.
                        string uuid = documento.Rows[0][ct.dbUUIDField] != DBNull.Value ? documento.Rows[0][ct.dbUUIDField].ToString() : string.Empty;
                        string tce = documento.Rows[0][ct.dbTipoCmpFiscalField] != DBNull.Value ? documento.Rows[0][ct.dbTipoCmpFiscalField].ToString() : string.Empty;
                        string date;
                        // A null date stays an empty string; otherwise the value is parsed with
                        // Convert.ToDateTime and rewritten with ct.dbFechaCFDIFormat, the same
                        // format used for the capture stamp below.
                        if (documento.Rows[0][ct.dbFechaCFDIField] == System.DBNull.Value) date = string.Empty;
                        else
                        {
                            DateTime dtval = Convert.ToDateTime(documento.Rows[0][ct.dbFechaCFDIField]);
                            date = dtval.ToString(ct.dbFechaCFDIFormat);
                        }
                        string serieFolio = documento.Rows[0][ct.dbSerieFolioField] != DBNull.Value ? documento.Rows[0][ct.dbSerieFolioField].ToString() : string.Empty;
                        double ivaActual = documento.Rows[0][ct.dbIVAField] != DBNull.Value ? Convert.ToDouble(documento.Rows[0][ct.dbIVAField].ToString()) : 0;
                        double totalActual = documento.Rows[0][ct.dbGranTotalField] != DBNull.Value ? Convert.ToDouble(documento.Rows[0][ct.dbGranTotalField].ToString()) : 0;
                        // Subtotal is derived rather than read: a total of 1160 with IVA 160 gives
                        // 1000, and a missing IVA makes the subtotal equal the total.
                        double subTotActual = totalActual - ivaActual;
                        // The first document writes into the rows that already exist for this
                        // egress instead of adding new ones.
                        if (cont == 1)
                        {
                            // Overwrites the importable row's totals and header fields with the
                            // first document's values.
                            rowegr[ct.dbGranTotalField] = totalActual;
                            rowegr[ct.dbIVAField] = ivaActual;
                            rowegr[ct.dbSubTotalField] = subTotActual;

                            rowegr[ct.dbUUIDField] = uuid;
                            rowegr[ct.dbTipoCmpFiscalField] = tce;
                            rowegr[ct.dbSerieFolioField] = serieFolio;
                            rowegr[ct.dbFechaCFDIField] = date;
                            // AcceptChanges commits every pending change in the whole importables
                            // table, not only this row, and marks those rows Unchanged.
                            dataSet.Tables[ct.dbImportablesTable].AcceptChanges();
                            // The detail row gets only total and IVA; its subtotal, UUID and other
                            // header fields stay as they were.
                            rowdoc[ct.dbGranTotalField] = totalActual;
                            rowdoc[ct.dbIVAField] = ivaActual;
                            // Likewise commits all pending changes in the details table.
                            dataSet.Tables[ct.dbDetails].AcceptChanges();
                        }
                        else
                        {
                                // The second document gets suffix 1, the third 2 and so on, since
                                // cont - 1 is passed with the importable row's identifier to
                                // Constants.formatoDoc.
                                string doc = string.Format(Constants.formatoDoc, rowegr[ct.dbImpGNIdentifierField].ToString(), cont - 1);
                                // Creates the extra document with this table's totals, UUID, type,
                                // series-folio and date. numSec and dia go by ref, so whatever
                                // values it leaves are the ones stamped on this document's lines
                                // below; DateTime.MinValue, decimal.Zero and the empty string fill
                                // the remaining arguments.
                                InsertGenericDOC(ref numSec, ref dia, rowegr[ct.dbImpGNIdentifierField].ToString(), doc, true,
                                totalActual, ivaActual, subTotActual, uuid, tce, false, DateTime.MinValue,decimal.Zero, string.Empty, serieFolio, date);
                        }
                        // Every row of the table, including the first one already read for the
                        // header, becomes a detail line.
                        foreach (DataRow row in documento.Rows)
                        {
                            // The consecutive number follows the table's current row count: with 0
                            // rows the first line gets 1, and since each Add raises the count, the
                            // next line gets 2.
                            int id = dataSet.Tables[ct.dbDetailsLines].Rows.Count;
                            DataRow r = dataSet.Tables[ct.dbDetailsLines].NewRow();
                            r[ct.dbConsecutivo] = id + 1;
                            // The capture stamp is the local clock, formatted like the CFDI dates.
                            r[ct.dbCaptura] = DateTime.Now.ToString(ct.dbFechaCFDIFormat);
                            r[ct.dbIniciales] = gUsuario.Iniciales;
                            // Fixed starting flags for each imported line: status 0, export 0,
                            // related 1.
                            r[ct.dbStatus] = 0;
                            r[ct.dbExportar] = 0;
                            r[ct.dbRelacionados] = 1;
                            // The UUID is the document's header UUID, so all lines of one document
                            // share it whatever their own rows hold.
                            r[ct.dbUUIDField] = uuid;

                            // For the first document dia and numSec still equal dtarel and
                            // numegreso; for later ones they hold what InsertGenericDOC left.
                            r[ct.dbDia] = dia;
                            // Each copied column follows one rule: the value is taken only if the
                            // source table has that column, otherwise DBNull is stored. The target
                            // table must still define every column, since the DataRow indexer
                            // throws ArgumentException on an unknown name.
                            r[ct.dbTipoCmpFiscalField] = row.Table.Columns.Contains(ct.dbTipoCmpFiscalField) ? row[ct.dbTipoCmpFiscalField] : DBNull.Value;
                            r[ct.dbRFCField] = row.Table.Columns.Contains(ct.dbRFCField) ? row[ct.dbRFCField] : DBNull.Value;
                            r[ct.dbIEPSField] = row.Table.Columns.Contains(ct.dbIEPSField) ? row[ct.dbIEPSField] : DBNull.Value;
                            r[ct.dbJ0Field] = row.Table.Columns.Contains(ct.dbJ0Field) ? row[ct.dbJ0Field] : DBNull.Value;
                            r[ct.dbRetIVAField] = row.Table.Columns.Contains(ct.dbRetIVAField) ? row[ct.dbRetIVAField] : DBNull.Value;
                            r[ct.dbRetISRField] = row.Table.Columns.Contains(ct.dbRetISRField) ? row[ct.dbRetISRField] : DBNull.Value;
                            r[ct.dbRetZonaField] = row.Table.Columns.Contains(ct.dbRetZonaField) ? row[ct.dbRetZonaField] : DBNull.Value;
                            r[ct.dbXMLVersionField] = row.Table.Columns.Contains(ct.dbXMLVersionField) ? row[ct.dbXMLVersionField] : DBNull.Value;
                            r[ct.dbTipoCambioField] = row.Table.Columns.Contains(ct.dbTipoCambioField) ? row[ct.dbTipoCambioField] : DBNull.Value;
                            r[ct.dbExchangeField] = row.Table.Columns.Contains(ct.dbExchangeField) ? row[ct.dbExchangeField] : DBNull.Value;
                            r[ct.dbItemNoField] = row.Table.Columns.Contains(ct.dbItemNoField) ? row[ct.dbItemNoField] : DBNull.Value;
                            r[ct.dbIESDescripField] = row.Table.Columns.Contains(ct.dbIESDescripField) ? row[ct.dbIESDescripField] : DBNull.Value;
                            r[ct.dbVARPIOField] = row.Table.Columns.Contains(ct.dbVARPIOField) ? row[ct.dbVARPIOField] : DBNull.Value;
                            r[ct.dbRatePerUnitField] = row.Table.Columns.Contains(ct.dbRatePerUnitField) ? row[ct.dbRatePerUnitField] : DBNull.Value;
                            r[ct.dbImportFactorField] = row.Table.Columns.Contains(ct.dbImportFactorField) ? row[ct.dbImportFactorField] : DBNull.Value;
                            // The sequence number comes from the local counter, not from the
                            // source row.
                            r[ct.dbNumeroSecuencia] = numSec;
                            r[ct.xdDocumentField] = row.Table.Columns.Contains(ct.xdDocumentField) ? row[ct.xdDocumentField] : DBNull.Value;
                            r[ct.dbUOMField] = row.Table.Columns.Contains(ct.dbUOMField) ? row[ct.dbUOMField] : DBNull.Value;
                            r[ct.dbCentralCode] = row.Table.Columns.Contains(ct.dbCentralCode) ? row[ct.dbCentralCode] : DBNull.Value;
                            r[ct.dbStatus_Ing] = row.Table.Columns.Contains(ct.dbStatus_Ing) ? row[ct.dbStatus_Ing] : DBNull.Value;
                            r[ct.dbExportCode] = row.Table.Columns.Contains(ct.dbExportCode) ? row[ct.dbExportCode] : DBNull.Value;
                            r[ct.dbTaxableToPercentageField] = row.Table.Columns.Contains(ct.dbTaxableToPercentageField) ? row[ct.dbTaxableToPercentageField] : DBNull.Value;
                            r[ct.dbSerieFolioOriginal] = row.Table.Columns.Contains(ct.dbSerieFolioOriginal) ? row[ct.dbSerieFolioOriginal] : DBNull.Value;
                            r[ct.xdSupervisorField] = row.Table.Columns.Contains(ct.xdSupervisorField) ? row[ct.xdSupervisorField] : DBNull.Value;
                            r[ct.dbCodeField] = row.Table.Columns.Contains(ct.dbCodeField) ? row[ct.dbCodeField] : DBNull.Value;
                            r[ct.dbIESCodeField] = row.Table.Columns.Contains(ct.dbIESCodeField) ? row[ct.dbIESCodeField] : DBNull.Value;
                            r[ct.dbSerieFolioAnteriorField] = row.Table.Columns.Contains(ct.dbSerieFolioAnteriorField) ? row[ct.dbSerieFolioAnteriorField] : DBNull.Value;
                            r[ct.dbSerieFolioFiscal] = row.Table.Columns.Contains(ct.dbSerieFolioFiscal) ? row[ct.dbSerieFolioFiscal] : DBNull.Value;
                            r[ct.dbUnitPriceField] = row.Table.Columns.Contains(ct.dbUnitPriceField) ? row[ct.dbUnitPriceField] : DBNull.Value;
                            r[ct.dbAccountField] = row.Table.Columns.Contains(ct.dbAccountField) ? row[ct.dbAccountField] : DBNull.Value;
                            r[ct.dbCuentaPorCobrar] = row.Table.Columns.Contains(ct.dbCuentaPorCobrar) ? row[ct.dbCuentaPorCobrar] : DBNull.Value;
                            r[ct.dbExportDateField] = row.Table.Columns.Contains(ct.dbExportDateField) ? row[ct.dbExportDateField] : DBNull.Value;
                            r[ct.dbSerieFolioField] = row.Table.Columns.Contains(ct.dbSerieFolioField) ? row[ct.dbSerieFolioField] : DBNull.Value;
                            r[ct.dbExportTimeField] = row.Table.Columns.Contains(ct.dbExportTimeField) ? row[ct.dbExportTimeField] : DBNull.Value;
                            r[ct.dbUPC] = row.Table.Columns.Contains(ct.dbUPC) ? row[ct.dbUPC] : DBNull.Value;
                            r[ct.dbName_FAField] = row.Table.Columns.Contains(ct.dbName_FAField) ? row[ct.dbName_FAField] : DBNull.Value;
                            r[ct.dbClienteDesc] = row.Table.Columns.Contains(ct.dbClienteDesc) ? row[ct.dbClienteDesc] : DBNull.Value;
                            r[ct.dbExportDate] = row.Table.Columns.Contains(ct.dbExportDate) ? row[ct.dbExportDate] : DBNull.Value;
                            r[ct.dbExportTime] = row.Table.Columns.Contains(ct.dbExportTime) ? row[ct.dbExportTime] : DBNull.Value;
                            r[ct.dbExportVersion] = row.Table.Columns.Contains(ct.dbExportVersion) ? row[ct.dbExportVersion] : DBNull.Value;
                            r[ct.dbExportFactor] = row.Table.Columns.Contains(ct.dbExportFactor) ? row[ct.dbExportFactor] : DBNull.Value;
                            r[ct.dbImportVersion] = row.Table.Columns.Contains(ct.dbImportVersion) ? row[ct.dbImportVersion] : DBNull.Value;
                            r[ct.dbImportDateField] = row.Table.Columns.Contains(ct.dbImportDateField) ? row[ct.dbImportDateField] : DBNull.Value;
                            r[ct.dbImportTimeField] = row.Table.Columns.Contains(ct.dbImportTimeField) ? row[ct.dbImportTimeField] : DBNull.Value;
                            r[ct.dbSupervisorDateField] = row.Table.Columns.Contains(ct.dbSupervisorDateField) ? row[ct.dbSupervisorDateField] : DBNull.Value;
                            r[ct.dbRetPriceField] = row.Table.Columns.Contains(ct.dbRetPriceField) ? row[ct.dbRetPriceField] : DBNull.Value;
                            r[ct.dbTotalField] = row.Table.Columns.Contains(ct.dbTotalField) ? row[ct.dbTotalField] : DBNull.Value;
                            r[ct.dbFiscalSubTotal] = row.Table.Columns.Contains(ct.dbFiscalSubTotal) ? row[ct.dbFiscalSubTotal] : DBNull.Value;
                            r[ct.dbFiscalIVA] = row.Table.Columns.Contains(ct.dbFiscalIVA) ? row[ct.dbFiscalIVA] : DBNull.Value;
                            r[ct.dbFiscalGranTotal] = row.Table.Columns.Contains(ct.dbFiscalGranTotal) ? row[ct.dbFiscalGranTotal] : DBNull.Value;
                            r[ct.dbFiscalRetIVA] = row.Table.Columns.Contains(ct.dbFiscalRetIVA) ? row[ct.dbFiscalRetIVA] : DBNull.Value;
                            r[ct.dbFiscalRetISR] = row.Table.Columns.Contains(ct.dbFiscalRetISR) ? row[ct.dbFiscalRetISR] : DBNull.Value;
                            r[ct.dbFiscalRetZona] = row.Table.Columns.Contains(ct.dbFiscalRetZona) ? row[ct.dbFiscalRetZona] : DBNull.Value;
                            r[ct.dbFiscalIVAReal] = row.Table.Columns.Contains(ct.dbFiscalIVAReal) ? row[ct.dbFiscalIVAReal] : DBNull.Value;
                            r[ct.dbEfectoIVA] = row.Table.Columns.Contains(ct.dbEfectoIVA) ? row[ct.dbEfectoIVA] : DBNull.Value;
                            r[ct.dbEfectoRetIVA] = row.Table.Columns.Contains(ct.dbEfectoRetIVA) ? row[ct.dbEfectoRetIVA] : DBNull.Value;
                            // The CFDI date is copied as is, unlike the header date above, which
                            // was reformatted.
                            r[ct.dbFechaCFDIField] = row.Table.Columns.Contains(ct.dbFechaCFDIField) ? row[ct.dbFechaCFDIField] : DBNull.Value;
                            r[ct.dbCFDDateField] = row.Table.Columns.Contains(ct.dbCFDDateField) ? row[ct.dbCFDDateField] : DBNull.Value;
                            // When a CFD date was copied, it is reread from the source row, parsed
                            // and stored again as text in ct.dbFechaCFDIFormat, replacing the raw
                            // value.
                            if (r[ct.dbCFDDateField] != DBNull.Value)
                                r[ct.dbCFDDateField] = Convert.ToDateTime(row[ct.dbCFDDateField]).ToString(ct.dbFechaCFDIFormat);
                            r[ct.dbEfectoRetISR] = row.Table.Columns.Contains(ct.dbEfectoRetISR) ? row[ct.dbEfectoRetISR] : DBNull.Value;
                            r[ct.dbEfectoJ0] = row.Table.Columns.Contains(ct.dbEfectoJ0) ? row[ct.dbEfectoJ0] : DBNull.Value;
                            r[ct.dbEfectoPorRetZona] = row.Table.Columns.Contains(ct.dbEfectoPorRetZona) ? row[ct.dbEfectoPorRetZona] : DBNull.Value;
                            r[ct.dbTotalRatePerUnitField] = row.Table.Columns.Contains(ct.dbTotalRatePerUnitField) ? row[ct.dbTotalRatePerUnitField] : DBNull.Value;
                            r[ct.dbMontoIVA] = row.Table.Columns.Contains(ct.dbMontoIVA) ? row[ct.dbMontoIVA] : DBNull.Value;
                            r[ct.dbUserField] = row.Table.Columns.Contains(ct.dbUserField) ? row[ct.dbUserField] : DBNull.Value;
                            // IVA and grand total here are the line's own values from its source
                            // row, independent of the header figures written earlier.
                            r[ct.dbIVAField] = row.Table.Columns.Contains(ct.dbIVAField) ? row[ct.dbIVAField] : DBNull.Value;
                            r[ct.dbTokenField] = row.Table.Columns.Contains(ct.dbTokenField) ? row[ct.dbTokenField] : DBNull.Value;
                            r[ct.dbTokenStorageField] = row.Table.Columns.Contains(ct.dbTokenStorageField) ? row[ct.dbTokenStorageField] : DBNull.Value;
                            r[ct.dbGranTotalField] = row.Table.Columns.Contains(ct.dbGranTotalField) ? row[ct.dbGranTotalField] : DBNull.Value;
                            r[ct.dbCFDIFactorField] = row.Table.Columns.Contains(ct.dbCFDIFactorField) ? row[ct.dbCFDIFactorField] : DBNull.Value;
                            r[ct.dbCFDIVersionField] = row.Table.Columns.Contains(ct.dbCFDIVersionField) ? row[ct.dbCFDIVersionField] : DBNull.Value;
                            r[ct.dbCFDIDateField] = row.Table.Columns.Contains(ct.dbCFDIDateField) ? row[ct.dbCFDIDateField] : DBNull.Value;
                            r[ct.dbDateTimeField] = row.Table.Columns.Contains(ct.dbDateTimeField) ? row[ct.dbDateTimeField] : DBNull.Value;
                            r[ct.dbCancelacionFechaField] = row.Table.Columns.Contains(ct.dbCancelacionFechaField) ? row[ct.dbCancelacionFechaField] : DBNull.Value;
                            r[ct.dbXmlField] = row.Table.Columns.Contains(ct.dbXmlField) ? row[ct.dbXmlField] : DBNull.Value;
                            r[ct.dbSerieFolioDetalleField] = row.Table.Columns.Contains(ct.dbSerieFolioDetalleField) ? row[ct.dbSerieFolioDetalleField] : DBNull.Value;
                            r[ct.dbRelacionConceptoField] = row.Table.Columns.Contains(ct.dbRelacionConceptoField) ? row[ct.dbRelacionConceptoField] : DBNull.Value;
                            r[ct.dbcargoField] = row.Table.Columns.Contains(ct.dbcargoField) ? row[ct.dbcargoField] : DBNull.Value;
                            r[ct.dbabonoField] = row.Table.Columns.Contains(ct.dbabonoField) ? row[ct.dbabonoField] : DBNull.Value;
                            r[ct.dbPolizaField] = row.Table.Columns.Contains(ct.dbPolizaField) ? row[ct.dbPolizaField] : DBNull.Value;
                            r[ct.dbCFDIFolioFiscalField] = row.Table.Columns.Contains(ct.dbCFDIFolioFiscalField) ? row[ct.dbCFDIFolioFiscalField] : DBNull.Value;
                            r[ct.dbCFDIRFCField] = row.Table.Columns.Contains(ct.dbCFDIRFCField) ? row[ct.dbCFDIRFCField] : DBNull.Value;
                            r[ct.dbCFDITotalField] = row.Table.Columns.Contains(ct.dbCFDITotalField) ? row[ct.dbCFDITotalField] : DBNull.Value;
                            r[ct.dbCFDIIVAField] = row.Table.Columns.Contains(ct.dbCFDIIVAField) ? row[ct.dbCFDIIVAField] : DBNull.Value;
                            r[ct.dbCFDIRetIVAField] = row.Table.Columns.Contains(ct.dbCFDIRetIVAField) ? row[ct.dbCFDIRetIVAField] : DBNull.Value;
                            r[ct.dbCFDIRetISRField] = row.Table.Columns.Contains(ct.dbCFDIRetISRField) ? row[ct.dbCFDIRetISRField] : DBNull.Value;
                            r[ct.dbCFDIRetZonaField] = row.Table.Columns.Contains(ct.dbCFDIRetZonaField) ? row[ct.dbCFDIRetZonaField] : DBNull.Value;
                            r[ct.dbCFDIJ0Field] = row.Table.Columns.Contains(ct.dbCFDIJ0Field) ? row[ct.dbCFDIJ0Field] : DBNull.Value;
                            r[ct.dbCFDITPUField] = row.Table.Columns.Contains(ct.dbCFDITPUField) ? row[ct.dbCFDITPUField] : DBNull.Value;
                            r[ct.dbCFDIEfectoIVAField] = row.Table.Columns.Contains(ct.dbCFDIEfectoIVAField) ? row[ct.dbCFDIEfectoIVAField] : DBNull.Value;
                            r[ct.dbCFDIEfectoRetIVAField] = row.Table.Columns.Contains(ct.dbCFDIEfectoRetIVAField) ? row[ct.dbCFDIEfectoRetIVAField] : DBNull.Value;
                            r[ct.dbCFDIEfectoRetISRField] = row.Table.Columns.Contains(ct.dbCFDIEfectoRetISRField) ? row[ct.dbCFDIEfectoRetISRField] : DBNull.Value;
                            r[ct.dbCFDIEfectoJ0Field] = row.Table.Columns.Contains(ct.dbCFDIEfectoJ0Field) ? row[ct.dbCFDIEfectoJ0Field] : DBNull.Value;
                            r[ct.dbCFDIEfectoRetZonaField] = row.Table.Columns.Contains(ct.dbCFDIEfectoRetZonaField) ? row[ct.dbCFDIEfectoRetZonaField] : DBNull.Value;
                            r[ct.dbCFDITPUTotalField] = row.Table.Columns.Contains(ct.dbCFDITPUTotalField) ? row[ct.dbCFDITPUTotalField] : DBNull.Value;
                            r[ct.dbCFDImontoIVAField] = row.Table.Columns.Contains(ct.dbCFDImontoIVAField) ? row[ct.dbCFDImontoIVAField] : DBNull.Value;
                            r[ct.dbondocFolioFiscalField] = row.Table.Columns.Contains(ct.dbondocFolioFiscalField) ? row[ct.dbondocFolioFiscalField] : DBNull.Value;
                            r[ct.dbondocRfcField] = row.Table.Columns.Contains(ct.dbondocRfcField) ? row[ct.dbondocRfcField] : DBNull.Value;
                            r[ct.dbondocTotalField] = row.Table.Columns.Contains(ct.dbondocTotalField) ? row[ct.dbondocTotalField] : DBNull.Value;
                            r[ct.dbondocIvaField] = row.Table.Columns.Contains(ct.dbondocIvaField) ? row[ct.dbondocIvaField] : DBNull.Value;
                            r[ct.dbondocRetIvaField] = row.Table.Columns.Contains(ct.dbondocRetIvaField) ? row[ct.dbondocRetIvaField] : DBNull.Value;
                            // The line is added without AcceptChanges, so it stays in the Added
                            // state, unlike the header rows committed above.
                            dataSet.Tables[ct.dbDetailsLines].Rows.Add(r);
                        }
                        // Advanced after the lines, so the next table is treated as an additional
                        // document.
                        cont++;
                    }
                }
            }
            catch (Exception err)
            {
                // Any failure in the import, such as an out-of-range row position or a bad
                // conversion, surfaces as a plain Exception carrying only the original message.
                throw new Exception(err.Message);
            }
        }
        
        /// <summary>
        /// Builds a 3.2 voucher from a 3.3 one so the payroll builders work on one model. It copies
        /// the complement's Any content, issuer and receiver RFC and name, series, folio, currency,
        /// exchange rate, payment fields, totals and six fields of each concept; taxes and other
        /// 3.3 data are not carried over. A null complement, issuer, receiver or concept list makes
        /// the access throw, and the catch rewraps it.
        /// </summary>
        public Comprobante LoadComprobanteNomina33to32(CFDlibSerializer.Entities.Cfd33.Comprobante Comprobante33)
        {
            try
            {
                Comprobante Comprobante32 = new Comprobante();
                Comprobante32.Complemento = new ComprobanteComplemento();
                // The complement content is assigned directly from the 3.3 voucher.
                Comprobante32.Complemento.Any = Comprobante33.Complemento.Any;
                Comprobante32.Emisor = new ComprobanteEmisor();
                Comprobante32.Emisor.rfc = Comprobante33.Emisor.Rfc;
                Comprobante32.Emisor.nombre = Comprobante33.Emisor.Nombre;
                Comprobante32.Receptor = new ComprobanteReceptor();
                Comprobante32.Receptor.rfc = Comprobante33.Receptor.Rfc;
                Comprobante32.Receptor.nombre = Comprobante33.Receptor.Nombre;
                // The 3.2 receiver address is created with every part set to an empty string,
                // since the 3.3 receiver supplies no address here.
                Comprobante32.Receptor.Domicilio = new CFDlibSerializer.Entities.Cfd32.t_Ubicacion();
                Comprobante32.Receptor.Domicilio.calle = string.Empty;
                Comprobante32.Receptor.Domicilio.noExterior = string.Empty;
                Comprobante32.Receptor.Domicilio.noInterior = string.Empty;
                Comprobante32.Receptor.Domicilio.referencia = string.Empty;
                Comprobante32.Receptor.Domicilio.colonia = string.Empty;
                Comprobante32.Receptor.Domicilio.localidad = string.Empty;
                Comprobante32.Receptor.Domicilio.municipio = string.Empty;
                Comprobante32.Receptor.Domicilio.estado = string.Empty;
                Comprobante32.Receptor.Domicilio.pais = string.Empty;
                Comprobante32.Receptor.Domicilio.codigoPostal = string.Empty;
                Comprobante32.serie = Comprobante33.Serie;
                Comprobante32.folio = Comprobante33.Folio;
                Comprobante32.Moneda = Comprobante33.Moneda;
                // The exchange rate becomes text through ToString.
                Comprobante32.TipoCambio = Comprobante33.TipoCambio.ToString();
                Comprobante32.metodoDePago = Comprobante33.MetodoPago;
                Comprobante32.condicionesDePago = Comprobante33.CondicionesDePago;
                Comprobante32.formaDePago = Comprobante33.FormaPago;
                Comprobante32.subTotal = Comprobante33.SubTotal;
                Comprobante32.total = Comprobante33.Total;
                Comprobante32.Conceptos = new List<ComprobanteConcepto>();
                // Concepts are mapped one for one in order; the 3.2 unit is taken from
                // ClaveUnidad.
                foreach (CFDlibSerializer.Entities.Cfd33.ComprobanteConcepto concepto in Comprobante33.Conceptos)
                {
                    ComprobanteConcepto conc = new ComprobanteConcepto();
                    conc.cantidad = concepto.Cantidad;
                    conc.descripcion = concepto.Descripcion;
                    conc.importe = concepto.Importe;
                    conc.noIdentificacion = concepto.NoIdentificacion;
                    conc.unidad = concepto.ClaveUnidad;
                    conc.valorUnitario = concepto.ValorUnitario;
                    Comprobante32.Conceptos.Add(conc);
                }
                // Reads index 0 of both lists, so a voucher without concepts throws here and the
                // catch adds the egress-file prefix.
                Comprobante32.Conceptos[0].descripcion = Comprobante33.Conceptos[0].Descripcion;
                return Comprobante32;
            }
            catch (Exception err)
            {
                // Prefixes the message so the caller can tell the failure came from converting the
                // egress voucher.
                throw new Exception("Archivo Comprobante de Egreso: " + err.Message);
            }
        }
        /// <summary>
        /// Same mapping as the 3.3 converter, applied to a 4.0 voucher. The differences are that
        /// the complement content goes through ToList and payment method and form are turned into
        /// strings with ToString.
        /// </summary>
        public Comprobante LoadComprobanteNomina40to32(CFDlibSerializer.Entities.Cfd40.Comprobante Comprobante40)
        {
            try
            {
                Comprobante Comprobante32 = new Comprobante();
                Comprobante32.Complemento = new ComprobanteComplemento();
                // ToList builds a new List from the 4.0 complement's sequence, and that list is
                // what the 3.2 Complemento.Any receives.
                Comprobante32.Complemento.Any = Comprobante40.Complemento.Any.ToList();
                Comprobante32.Emisor = new ComprobanteEmisor();
                Comprobante32.Emisor.rfc = Comprobante40.Emisor.Rfc;
                Comprobante32.Emisor.nombre = Comprobante40.Emisor.Nombre;
                Comprobante32.Receptor = new ComprobanteReceptor();
                Comprobante32.Receptor.rfc = Comprobante40.Receptor.Rfc;
                Comprobante32.Receptor.nombre = Comprobante40.Receptor.Nombre;
                // Empty address parts, as in the 3.3 converter.
                Comprobante32.Receptor.Domicilio = new CFDlibSerializer.Entities.Cfd32.t_Ubicacion();
                Comprobante32.Receptor.Domicilio.calle = string.Empty;
                Comprobante32.Receptor.Domicilio.noExterior = string.Empty;
                Comprobante32.Receptor.Domicilio.noInterior = string.Empty;
                Comprobante32.Receptor.Domicilio.referencia = string.Empty;
                Comprobante32.Receptor.Domicilio.colonia = string.Empty;
                Comprobante32.Receptor.Domicilio.localidad = string.Empty;
                Comprobante32.Receptor.Domicilio.municipio = string.Empty;
                Comprobante32.Receptor.Domicilio.estado = string.Empty;
                Comprobante32.Receptor.Domicilio.pais = string.Empty;
                Comprobante32.Receptor.Domicilio.codigoPostal = string.Empty;
                Comprobante32.serie = Comprobante40.Serie;
                Comprobante32.folio = Comprobante40.Folio;
                
                Comprobante32.Moneda = Comprobante40.Moneda;

                Comprobante32.TipoCambio = Comprobante40.TipoCambio.ToString();
                // Method and form of payment are converted with ToString before being stored in
                // the 3.2 string fields.
                Comprobante32.metodoDePago = Comprobante40.MetodoPago.ToString();
                Comprobante32.condicionesDePago = Comprobante40.CondicionesDePago;
                Comprobante32.formaDePago = Comprobante40.FormaPago.ToString();
                Comprobante32.subTotal = Comprobante40.SubTotal;
                Comprobante32.total = Comprobante40.Total;
                Comprobante32.Conceptos = new List<ComprobanteConcepto>();
                // Same per-concept mapping as for 3.3, with the unit from ClaveUnidad.
                foreach (CFDlibSerializer.Entities.Cfd40.ComprobanteConcepto concepto in Comprobante40.Conceptos)
                {
                    ComprobanteConcepto conc = new ComprobanteConcepto();
                    conc.cantidad = concepto.Cantidad;
                    conc.descripcion = concepto.Descripcion;
                    conc.importe = concepto.Importe;
                    conc.noIdentificacion = concepto.NoIdentificacion;
                    conc.unidad = concepto.ClaveUnidad;
                    conc.valorUnitario = concepto.ValorUnitario;
                    Comprobante32.Conceptos.Add(conc);
                }
                // An empty concept list throws here too.
                Comprobante32.Conceptos[0].descripcion = Comprobante40.Conceptos[0].Descripcion;
                return Comprobante32;
            }
            catch (Exception err)
            {
                // Same prefix as the 3.3 converter, so callers see one message form for both
                // versions.
                throw new Exception("Archivo Comprobante de Egreso: " + err.Message);
            }
        }
    }
}
