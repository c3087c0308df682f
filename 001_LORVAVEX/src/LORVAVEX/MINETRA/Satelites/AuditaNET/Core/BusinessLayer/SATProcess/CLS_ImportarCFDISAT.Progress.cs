/*
 * Records per-invoice import outcomes in a DataTable keyed by UUID, tracks import progress, and
 * picks the import routine. AddRowToImported creates the table and its schema on first use, then
 * appends a complete row for a successfully imported record. SetResultToImported reads dtImported
 * with no null check and uses Rows.Find, so it needs AddRowToImported to have run at least once to
 * create the table and its primary key. IncrementProgress adds up fractional steps and publishes
 * only whole-number changes. WS_Import chooses overwrite or bulk import from the request settings.
 */
using System;
using System.Data;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess {
    partial class CLS_ImportarCFDISAT {
        #region "Properties"
        /// <summary>
        /// Agregar un registro a la tabla de Importados
        /// </summary>
        /// <param name="_MaestraInfo"></param>
        public void AddRowToImported(CLS_gMaestraInfo _MaestraInfo) {
            if (dtImported == null) { dtImported = new DataTable(); }
            // The schema is built only while the table has no columns, so later calls reuse it.
            // Calling AddRowToImported(null) just prepares the table without adding a row.
            if (dtImported.Columns.Count == 0) {
                dtImported.Columns.Add(new DataColumn("UUID", typeof(string)));
                dtImported.Columns.Add(new DataColumn("RFCEmisor", typeof(string)));
                dtImported.Columns.Add(new DataColumn("RazonSocialEmisor", typeof(string)));
                dtImported.Columns.Add(new DataColumn("RFCReceptor", typeof(string)));
                dtImported.Columns.Add(new DataColumn("RazonSocialReceptor", typeof(string)));
                dtImported.Columns.Add(new DataColumn("FechaEmision", typeof(DateTime)));
                dtImported.Columns.Add(new DataColumn("FechaTimbrado", typeof(DateTime)));
                dtImported.Columns.Add(new DataColumn("Total", typeof(decimal)));
                dtImported.Columns.Add(new DataColumn("Origen", typeof(string)));
                dtImported.Columns.Add(new DataColumn("TipoComprobante", typeof(string)));
                dtImported.Columns.Add(new DataColumn("Estado", typeof(bool)));
                dtImported.Columns.Add(new DataColumn("Descargado", typeof(bool)));
                dtImported.Columns.Add(new DataColumn("Importado", typeof(bool)));
                dtImported.Columns.Add(new DataColumn("Resultado", typeof(string)));
                // The UUID primary key is what Rows.Find looks up. It also makes Rows.Add throw a
                // ConstraintException if the same UUID is added twice.
                dtImported.PrimaryKey = new DataColumn[] { dtImported.Columns["UUID"] };
            }
            if(_MaestraInfo != null) {
                DataRow _nRow = dtImported.NewRow();
                _nRow["UUID"] = _MaestraInfo.uuid;
                _nRow["RFCEmisor"] = _MaestraInfo.RFCEmisor;
                _nRow["RazonSocialEmisor"] = _MaestraInfo.RazonSocialEmisor;
                _nRow["RFCReceptor"] = _MaestraInfo.RFCReceptor;
                _nRow["RazonSocialReceptor"] = _MaestraInfo.RazonSocialReceptor;
                _nRow["FechaEmision"] = _MaestraInfo.FechaFacturacion;
                _nRow["FechaTimbrado"] = _MaestraInfo.FechaTimbrado;
                _nRow["Total"] = _MaestraInfo.Total;
                _nRow["Origen"] = _MaestraInfo.Origen;
                _nRow["TipoComprobante"] = _MaestraInfo.TipoComprobante;
                // Estado is true for an active invoice and false for a cancelled one.
                _nRow["Estado"] = !_MaestraInfo.Cancelado;
                _nRow["Descargado"] = true;
                _nRow["Importado"] = true;
                _nRow["Resultado"] = "OK";
                dtImported.Rows.Add(_nRow);
            }
        }
        /// <summary>
        /// Añadir o actualizar mensaje de Respuesta al UUID
        /// </summary>
        /// <param name="_uuid"></param>
        public void SetResultToImported(string _uuid, string _mssg, bool _imported) {
            // A UUID that is not in the table gets a minimal row. Its issuer, receiver, date and
            // total columns stay DBNull.
            if(dtImported.Rows.Find(_uuid) == null) {
                DataRow _nRow = dtImported.NewRow();
                _nRow["UUID"] = _uuid;
                _nRow["Descargado"] = true;
                _nRow["Importado"] = _imported;
                _nRow["Resultado"] = _mssg;
                dtImported.Rows.Add(_nRow);
            } else {
                // BeginEdit and EndEdit wrap the two column changes so they are applied as one row
                // edit.
                dtImported.Rows.Find(_uuid).BeginEdit();
                dtImported.Rows.Find(_uuid)["Resultado"] = _mssg;
                dtImported.Rows.Find(_uuid)["Importado"] = _imported;
                dtImported.Rows.Find(_uuid).EndEdit();
            }
        }
        /// <summary>
        /// Incrementar la progress Bar de la importación
        /// </summary>
        public void IncrementProgress() {
            ProgressCounter += ProgressAmount;
            // Only whole-number steps are published. For example, with ProgressAmount 0.4 the
            // counter goes 0.4, then 0.8, which rounds to 1 against 0, so ProgressImport becomes
            // 1. At 1.2 the rounded value is still 1 and nothing changes. At 1.6 it rounds to 2
            // and ProgressImport becomes 2.
            if (((int)Math.Round(ProgressCounter) - (int)Math.Round(ProgressCounterBack)) >= 1) {
                ProgressCounterBack = ProgressCounter;
                ProgressImport = (int)Math.Round(ProgressCounter);
            }
        }
        /// <summary>
        /// Webservice para Importar CFDIs
        /// </summary>
        /// <returns></returns>
        public string WS_Import() {
            // When Overwrite is set, the overwrite routine runs; otherwise the bulk routine runs.
            if (WSSolicitudInfo.Overwrite) {
                return WS_ImportOverwrite();
            } else {
                // Los importados entraron sin sobreescribir
                return WS_ImportBulk();
            }
        }
        #endregion
    }
}
