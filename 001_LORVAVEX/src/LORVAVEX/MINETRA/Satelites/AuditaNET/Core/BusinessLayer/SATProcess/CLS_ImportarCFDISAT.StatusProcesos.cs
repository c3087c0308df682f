/*
 * Reads and updates the rows that track one import run, keyed by SesionId: the run's row in
 * SATProcess, its per-document rows in SATProcessCFDI, and cancellation flags in the master table.
 * Every write builds a T-SQL batch that wraps its statements in BEGIN TRY and BEGIN TRANSACTION,
 * with a CATCH block that rolls back if a transaction is still open. The batch is then sent
 * through SqlHelper.ExecuteNonQuery with the shared ConnectionString. UpdateSATProcessCFDI and
 * ImportCFDIFinish share one text convention: the first appends an "Importado:" marker to a
 * document's URL, and the second counts the session's rows that still lack it. Two routines at the
 * end load a fixed XML file from disk to exercise validation and the version 3.3 to 3.2 payroll
 * mapping.
 */
using CFDLib.Entities.Complementos.Nomina12;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3;
using LORVAVEX.PROCNASA;
using LORVAVEX.PROCNASA.DataAccess;
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    partial class CLS_ImportarCFDISAT
    {
        /// <summary>
        /// Returns the current run's SATProcess row, which holds the phase flags, the import
        /// options, the overwrite and keep-files settings and the date range. If the query throws,
        /// the empty DataTable created first is returned, so callers see zero rows instead of an
        /// exception.
        /// </summary>
        DataTable CargarStatusProcesos()
        {
            DataTable dtProceso = new DataTable();
            try
            {
                #region BEGIN
                string strSql = string.Format("SELECT SearchFinished,DownloadFinished,ImportClients,ImportSuppliers,ImportProducts,ImportEmployes,ImportSuplierProduct,ImportEmployesProduct,Overwrite,InitialDate,FinalDate,KeepFiles FROM {0} WHERE ProcessId={1}", "SATProcess", SesionId);
                dtProceso = SqlHelper.ExecuteDatatable(strSql, ConnectionString);

                #endregion
                return dtProceso;
            }
            catch (Exception ex)
            {
                return dtProceso;
            }
        }

        bool ImportCFDIFinish()
        {
            // Counts the session's SATProcessCFDI rows whose URL does not yet contain
            // "Importado:". A row only gains that text through UpdateSATProcessCFDI.
            string strSql = string.Format("SELECT count(SessionId) as cont FROM {0} WHERE SessionId={1} and URL not like '%Importado:%' ", "SATProcessCFDI", SesionId);
            DataTable dt = SqlHelper.ExecuteDatatable(strSql, ConnectionString);
            // The count is the single cell of the first row. For example, 3 pending documents
            // gives false and 0 gives true, so a session with no rows at all also reports
            // finished.
            if (int.Parse(dt.Rows[0][0].ToString()) > 0)
                return false;
            else
                return true;
        }

        /// <summary>
        /// Sets Imported for the document whose UUID is UUIDACT and appends "|Importado:" plus
        /// Mensaje to its URL, which takes the row out of ImportCFDIFinish's pending count. Both
        /// strings pass through Funciones.sqlEscape before being placed in the SQL text.
        /// Client-side exceptions are caught and ignored, so the caller gets no signal and the row
        /// stays pending.
        /// </summary>
        void UpdateSATProcessCFDI(bool EstatusImportacion, string Mensaje, string UUIDACT)
        {
            try
            {
                string strSql = string.Empty;
                // An error raised inside the TRY sends control to CATCH, which rolls back and does
                // not rethrow. The batch therefore ends without returning that SQL error to the
                // client.
                strSql += string.Format("BEGIN TRY {0}", "\n");
                strSql += string.Format("  BEGIN TRANSACTION {0}", "\n");
                strSql += string.Format("    UPDATE {0} SET Imported={1}, URL=(URL + '|Importado:{2}') where UUID='{3}' {4}", "SATProcessCFDI", EstatusImportacion ? 1 : 0, Funciones.sqlEscape(Mensaje), Funciones.sqlEscape(UUIDACT), "\n");
                strSql += string.Format("  COMMIT TRANSACTION {0}", "\n");
                strSql += string.Format("END TRY {0}", "\n");

                strSql += string.Format("BEGIN CATCH {0}", "\n");
                strSql += string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n");
                strSql += string.Format("END CATCH {0}", "\n");

                SqlHelper.ExecuteNonQuery(strSql, ConnectionString);
            }
            catch (Exception ex)
            {

            }
        }

        /// <summary>
        /// Writes the given value into ImportFinished of the current run's SATProcess row.
        /// Client-side failures are rethrown with the "UpdateSATProcess:" prefix. Errors raised
        /// inside the SQL are absorbed by the CATCH block.
        /// </summary>
        void UpdateSATProcess(int EstatusImportacion)
        {
            try
            {
                string strSql = string.Empty;
                strSql += string.Format("BEGIN TRY {0}", "\n");
                strSql += string.Format("  BEGIN TRANSACTION {0}", "\n");
                strSql += string.Format("    UPDATE {0} SET ImportFinished={1} where ProcessId={2} {3}", "SATProcess", EstatusImportacion, SesionId, "\n");
                strSql += string.Format("  COMMIT TRANSACTION {0}", "\n");
                strSql += string.Format("END TRY {0}", "\n");

                strSql += string.Format("BEGIN CATCH {0}", "\n");
                strSql += string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n");
                strSql += string.Format("END CATCH {0}", "\n");

                SqlHelper.ExecuteNonQuery(strSql, ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("UpdateSATProcess: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Updates the run's import status in the column pair chosen by T and decides whether to
        /// reset that pair's retry column.
        /// </summary>
        void UpdateImportSATProcess(int EstatusImportacion, int T, String ErrorMessage)
        {
            try
            {
                // T equal to 0 selects ImportFinished and RetryImport. Any other value, for
                // example 1, selects ImportFinished2 and RetryImportReceived.
                string field = (T == 0) ? "ImportFinished" : "ImportFinished2";
                string fieldr = (T == 0) ? "RetryImport" : "RetryImportReceived";
                string strSql = string.Empty;
                strSql += string.Format("BEGIN TRY {0}", "\n");
                strSql += string.Format("  BEGIN TRANSACTION {0}", "\n");
                // With no error message, the status is written and the retry column is reset to 0
                // in one statement.
                if (string.IsNullOrEmpty(ErrorMessage))
                    strSql += string.Format("    UPDATE {0} SET {4}={1}, {5}=0 where ProcessId={2} {3}", "SATProcess", EstatusImportacion, SesionId, "\n", field, fieldr);
                else
                {
                    // When an error message is given, its text is not stored anywhere. It only
                    // switches to this branch, which reads the run's state into T-SQL variables
                    // within the same transaction.
                    strSql += string.Format("  DECLARE @SEARCH AS BIT {0}", "\n");
                    strSql += string.Format("  DECLARE @DOWNLOAD AS BIT {0}", "\n");
                    strSql += string.Format("  DECLARE @COMMENTS AS NVARCHAR(4000) {0}", "\n");
                    strSql += string.Format("  SELECT TOP 1 @SEARCH = SearchFinished, @DOWNLOAD=DownloadFinished, @COMMENTS=Comments FROM {0} WHERE ProcessId = {1} {2} ", "SATProcess", SesionId, "\n");
                    // The retry column is left unchanged only when search and download both
                    // finished and Comments is NULL or empty. For example, flags 1 and 1 with
                    // Comments NULL update only the status, while any text in Comments also resets
                    // retry to 0. If no row matches, the variables stay NULL, so the ELSE branch
                    // runs and its UPDATE matches nothing.
                    strSql += string.Format("  IF @SEARCH=1 AND @DOWNLOAD=1 AND ISNULL(@COMMENTS,'')='' BEGIN {0}", "\n");
                    strSql += string.Format("      UPDATE {0} SET {4}={1} where ProcessId={2} {3}", "SATProcess", EstatusImportacion, SesionId, "\n", field);
                    strSql += string.Format("  END ELSE BEGIN {0}", "\n");
                    strSql += string.Format("      UPDATE {0} SET {4}={1}, {5}=0 where ProcessId={2} {3}", "SATProcess", EstatusImportacion, SesionId, "\n", field, fieldr);
                    strSql += string.Format("  END {0}", "\n");
                }
                strSql += string.Format("  COMMIT TRANSACTION {0}", "\n");
                strSql += string.Format("END TRY {0}", "\n");

                strSql += string.Format("BEGIN CATCH {0}", "\n");
                strSql += string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n");
                strSql += string.Format("END CATCH {0}", "\n");

                SqlHelper.ExecuteNonQuery(strSql, ConnectionString);
            }
            catch (Exception ex)
            {
                // The rethrown message carries the same "UpdateSATProcess:" prefix as
                // UpdateSATProcess.
                throw new Exception(String.Format("UpdateSATProcess: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Marks as cancelled each master record whose chosen date lies in the run's range and
        /// whose UUID is flagged Cancelled=1 among this session's SATProcessCFDI rows.
        /// </summary>
        public void UpdatagMaestraCancelado()
        {
            try
            {
                string FecField = string.Empty;
                // The header table name is resolved at run time through gMaestraDAl, not written
                // as a literal.
                string nomTable = gMaestraDAl.GetHeaderTableName("gMaestraSAT");
                // Only the exact string "Fecha de Facturación" selects the invoice date column.
                // Any other TipoFecha value, including an empty one, compares the stamping date
                // instead.
                if (ConfGeneralInfo.TipoFecha == "Fecha de Facturación")
                    FecField = "FechaFacturacionSAT";
                else
                    FecField = "FechaTimbradoSAT";
                string strSql = string.Empty;

                strSql += string.Format("BEGIN TRY {0}", "\n");
                strSql += string.Format("  BEGIN TRANSACTION {0}", "\n");
                strSql += string.Format("      DECLARE @FHAINI DATE {0}", "\n");
                strSql += string.Format("      DECLARE @FHAFINAL DATE {0}", "\n");

                // The range is read from the run's SATProcess row inside the same batch, so the
                // filter and the update use the same values.
                strSql += string.Format("      SELECT @FHAINI=InitialDate,@FHAFINAL=FinalDate FROM SATProcess WHERE ProcessId={0} {1}", SesionId, "\n");
                // The dateadd(DD, DATEDIFF(DD,0,x), 0) form truncates a value to midnight. A
                // record stamped late on the final day still falls in range because the value and
                // both ends are compared as whole days. FechaCambioEstatusSAT is written only
                // while it is NULL, using the client's local time, so the first change time is
                // kept.
                strSql += string.Format("      UPDATE {0} SET CanceladoSAT=1,InformacionSAT='Cancelado', FechaCambioEstatusSAT = case when FechaCambioEstatusSAT is null then '{4}' else FechaCambioEstatusSAT end WHERE (dateadd(DD,DATEDIFF(DD,0,{1}),0) BETWEEN dateadd(DD,DATEDIFF(DD,0,@FHAINI),0) AND dateadd(DD,DATEDIFF(DD,0,@FHAFINAL),0) ) AND (UUIDSAT IN (select UUID from SATProcessCFDI where SessionId={2} AND Cancelled=1)) {3}", nomTable, FecField, SesionId, "\n", DateTime.Now.ToString("yyyy-MM-dd H:mm:ss"));

                strSql += string.Format("  COMMIT TRANSACTION {0}", "\n");
                strSql += string.Format("END TRY {0}", "\n");

                strSql += string.Format("BEGIN CATCH {0}", "\n");
                strSql += string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n");
                strSql += string.Format("END CATCH {0}", "\n");

                SqlHelper.ExecuteNonQuery(strSql, ConnectionString);
            }
            catch (Exception ex)
            {

            }
        }

        /// <summary>
        /// Cancels the master records named in a comma-separated UUID string, with no date-range or
        /// session filter.
        /// </summary>
        public void UpdatagMaestraCancelado(string UUIDs)
        {
            try
            {
                if (string.IsNullOrEmpty(UUIDs))
                    return;
                List<string> lstUUID = new List<string>();
                foreach (string item in UUIDs.Split(','))
                {
                    // Spaces and single quotes are trimmed from each piece, so the input "'a', b
                    // ,," yields 'a' and 'b', and empty pieces are skipped. Each surviving UUID is
                    // escaped and re-quoted for the IN list.
                    string uuid = item.Trim().Trim('\'').Trim();
                    if (!string.IsNullOrEmpty(uuid))
                        lstUUID.Add(string.Format("'{0}'", Funciones.sqlEscape(uuid)));
                }
                // Returning here when nothing survives avoids building an empty IN () clause.
                if (lstUUID.Count < 1)
                    return;
                string FecField = string.Empty;
                
                if (ConfGeneralInfo.TipoFecha == "Fecha de Facturación")
                    FecField = "FechaFacturacionSAT";
                else
                    FecField = "FechaTimbradoSAT";
                string strSql = string.Empty;

                strSql += string.Format("BEGIN TRY {0}", "\n");
                strSql += string.Format("  BEGIN TRANSACTION {0}", "\n");

                    // All listed UUIDs are updated in a single statement against the literal table
                    // gMaestraSat. The first-change date is set only where it is still NULL.
                    strSql += string.Format("      UPDATE {0} SET CanceladoSAT=1,InformacionSAT='Cancelado', FechaCambioEstatusSAT = case when FechaCambioEstatusSAT is null then '{4}' else FechaCambioEstatusSAT end WHERE UUIDSAT IN ({5}) {3}", "gMaestraSat", FecField, SesionId, "\n", DateTime.Now.ToString("yyyy-MM-dd H:mm:ss"), string.Join(",", lstUUID));

                strSql += string.Format("  COMMIT TRANSACTION {0}", "\n");
                strSql += string.Format("END TRY {0}", "\n");

                strSql += string.Format("BEGIN CATCH {0}", "\n");
                strSql += string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n");
                strSql += string.Format("END CATCH {0}", "\n");

                SqlHelper.ExecuteNonQuery(strSql, ConnectionString);
            }
            catch (Exception ex)
            {

            }
        }

        /// <summary>
        /// Cancels master records from pairs in which element 0 is the UUID and element 1 is an
        /// optional cancellation date.
        /// </summary>
        public void UpdatagMaestraCancelado (List<string[]> UUIDs)
        {
            try
            {
                if (UUIDs == null || UUIDs.Count < 1)
                    return;

                string FecField = string.Empty;
                
                if (ConfGeneralInfo.TipoFecha == "Fecha de Facturación")
                    FecField = "FechaFacturacionSAT";
                else
                    FecField = "FechaTimbradoSAT";
                string strSql = string.Empty;

                strSql += string.Format("BEGIN TRY {0}", "\n");
                strSql += string.Format("  BEGIN TRANSACTION {0}", "\n");

                foreach (string[] uuid in UUIDs)
                {
                    // A non-empty date is parsed with Convert.ToDateTime under the current culture
                    // and rewritten as "yyyy-MM-dd H:mm:ss". Text that cannot be parsed throws
                    // before anything is sent, and so does an array with fewer than two elements.
                    // The catch below then rethrows with the "UpdatagMaestraCancelado:" prefix.
                    string fecCan = (string.IsNullOrEmpty(uuid[1])) ? "" : string.Format(", FechaCancelacionSAT = '{0}'", Convert.ToDateTime(uuid[1].ToString().Trim()).ToString("yyyy-MM-dd H:mm:ss"));

                    // One UPDATE per pair is added to the same transaction, so an SQL error rolls
                    // back every pair together.
                    strSql += string.Format("      UPDATE {0} SET CanceladoSAT=1,InformacionSAT='Cancelado', FechaCambioEstatusSAT = case when FechaCambioEstatusSAT is null then '{4}' else FechaCambioEstatusSAT end {6}  WHERE UUIDSAT='{5}' {3}", "gMaestraSat", FecField, SesionId, "\n", DateTime.Now.ToString("yyyy-MM-dd H:mm:ss"), Funciones.sqlEscape(uuid[0]), fecCan);

                }
                
                strSql += string.Format("  COMMIT TRANSACTION {0}", "\n");
                strSql += string.Format("END TRY {0}", "\n");

                strSql += string.Format("BEGIN CATCH {0}", "\n");
                strSql += string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", "\n");
                strSql += string.Format("END CATCH {0}", "\n");

                SqlHelper.ExecuteNonQuery(strSql, ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("UpdatagMaestraCancelado: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Calls IsXmlValid 150000 times on one fixed file path without using its result, then
        /// shows a message box reading "fin".
        /// </summary>
        public void test_fileValid()
        {
            for (int i = 0; i < 150000; i++)
            {
                string sPath = @"C:\Users\usuario1\Desktop\IO\Entradas\AuditaNET\test\nominas\D51B40D8-0CDA-4DDE-B09E-028C6D92FC5C.xml";
                IsXmlValid(sPath);
            }
            MessageBox.Show("fin");
        }

        /// <summary>
        /// Loads one fixed XML file and runs it through the import mapping. The steps are the
        /// validity check, the raw text into gMaestra.XML, parsing as a 3.3 Comprobante, extracting
        /// header info, taxes and payments, and resolving table names. Nothing here writes to the
        /// database.
        /// </summary>
        public void testfilexml()
        {

            String archivo = @"C:\Users\usuario2\Desktop\Prueba Import XMl\P\08AABC5F-A552-4509-8C49-91F6864D995B.xml";
            CLS_BitacoraInfo Bitacora = new CLS_BitacoraInfo();
            CLS_CompaniaBAL ComBAL = new CLS_CompaniaBAL();
            CLS_CompaniaInfo Compania = ComBAL.GetCompaniaInfo();
            Comprobante Comp = new Comprobante();
            CLS_gMaestraInfo gMaestra = new CLS_gMaestraInfo();
            CLS_IoXML_BAL CLSGenCFDI = new CLS_IoXML_BAL() { FacturakInfo = Compania };
            // The result of IsValid is not checked, so loading and parsing continue even for a
            // file it rejects.
            CLSGenCFDI.IsValid(archivo);

            gMaestra.XML = CLSGenCFDI.ReadTextFile(archivo, null);
            Comp = Comprobante.LoadFromFile(archivo);
            gMaestra = CLSGenCFDI.GetXMLInfo3_3(gMaestra, Comp, Bitacora);

            List<CLS_ImpuestosTrasladosInfo> lstImpuestosTrasladados = CLSGenCFDI.GetImpuestosTrasladados();
            List<CLS_ImpuestosRetencionesInfo> lstImpuestosRetenidos = CLSGenCFDI.GetImpuestosRetenidos();
            // These lists come from the same CLSGenCFDI instance after GetXMLInfo3_3 has run,
            // which suggests they depend on that call having processed Comp.
            List<CLS_PagoSATInfo> lstPagos = CLSGenCFDI.GetPagos();

            string ComplImpNomTable = gMaestraDAl.GetHeaderTableName("Aud_ImpuestosTraslados");
            string ComplImpRetTable = gMaestraDAl.GetHeaderTableName("Aud_ImpuestosRetenciones");
            string ComplCompNominasTable = gMaestraDAl.GetHeaderTableName("gComprobanteSATENC");
            string ComplCompNominasTabled = gMaestraDAl.GetDetailTableName("gComprobanteSATENC");
            string ComplPagosPagoSAT = gMaestraDAl.GetHeaderTableName("ComplementosPagosPagoSAT");
            string ComplPagosDoctoRelSAT = gMaestraDAl.GetHeaderTableName("ComplementosPagosDoctoRelacionadoSAT");
            string ComplPagosImpuestosSAT = gMaestraDAl.GetHeaderTableName("ComplementosPagosImpuestosSAT");
            string ComplPagosRetencionSAT = gMaestraDAl.GetHeaderTableName("ComplementosPagosRetencionSAT");
            string ComplPagosTrasladoSAT = gMaestraDAl.GetHeaderTableName("ComplementosPagosTrasladoSAT");


            string ComplRecibosTable = gMaestraDAl.GetHeaderTableName("gRecibosSAT");
            CLS_ReciboSAT_BAL rBack = new CLS_ReciboSAT_BAL();
            LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante CompR = new Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante();
            NominaEntity NominasR = new NominaEntity();
            // The gComprobante object is first built from gMaestra and then filled with 3.3 data
            // from the parsed Comp and the file path.
            var gComprobanteInfo = Zalrevik.Core.BusinessLayer.CLS_IoXMLBAL.CreategComprobanteObject(null, gMaestra, 0);
            CLS_IoXMLBAL xml = new Zalrevik.Core.BusinessLayer.CLS_IoXMLBAL();
            gComprobanteInfo = xml.CreategComprobanteObject3_3(gComprobanteInfo, Comp, archivo);
            string NewGUIDRecibo = gMaestra.uuid;
            Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante CompRecibo = new Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante();
            // Only when Origen is exactly "Recibos de Nómina" is the 3.3 document copied into a
            // 3.2-shaped object for payroll processing.
            if (gMaestra.Origen == "Recibos de Nómina")
            {
                CompR.Complemento = new Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteComplemento();
                CompR.Complemento.Any = Comp.Complemento.Any;
                CompR.Emisor = new Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteEmisor();
                CompR.Emisor.rfc = Comp.Emisor.Rfc;
                CompR.Emisor.nombre = Comp.Emisor.Nombre;
                CompR.Receptor = new Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteReceptor();
                CompR.Receptor.rfc = Comp.Receptor.Rfc;
                CompR.Receptor.nombre = Comp.Receptor.Nombre;
                // The receptor address is set to empty strings field by field, so every field is
                // non-null even though none is copied.
                CompR.Receptor.Domicilio = new Zalrevik.Core.EntityObjects.cfdv3_2.t_Ubicacion();
                CompR.Receptor.Domicilio.calle = "";
                CompR.Receptor.Domicilio.noExterior = "";
                CompR.Receptor.Domicilio.noInterior = "";
                CompR.Receptor.Domicilio.referencia = "";
                CompR.Receptor.Domicilio.colonia = "";
                CompR.Receptor.Domicilio.localidad = "";
                CompR.Receptor.Domicilio.municipio = "";
                CompR.Receptor.Domicilio.estado = "";
                CompR.Receptor.Domicilio.pais = "";
                CompR.Receptor.Domicilio.codigoPostal = "";
                CompR.serie = Comp.Serie;
                CompR.folio = Comp.Folio;
                CompR.Moneda = Comp.Moneda;
                // TipoCambio becomes text here, because the 3.2 shape holds it as a string.
                CompR.TipoCambio = Comp.TipoCambio.ToString();
                CompR.metodoDePago = Comp.MetodoPago;
                CompR.condicionesDePago = Comp.CondicionesDePago;
                CompR.formaDePago = Comp.FormaPago;
                CompR.subTotal = Comp.SubTotal;
                CompR.total = Comp.Total;
                CompR.Conceptos = new List<Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteConcepto>();
                // Each 3.3 concept is copied field by field, with ClaveUnidad going into the 3.2
                // unidad field.
                foreach (LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3.ComprobanteConcepto c in Comp.Conceptos)
                {
                    Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteConcepto cb = new Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteConcepto();
                    cb.cantidad = c.Cantidad;
                    cb.descripcion = c.Descripcion;
                    cb.importe = c.Importe;
                    cb.noIdentificacion = c.NoIdentificacion;
                    cb.unidad = c.ClaveUnidad;
                    cb.valorUnitario = c.ValorUnitario;
                    CompR.Conceptos.Add(cb);
                }
                // This reads the first concept again, so a document with no concepts throws here.
                CompR.Conceptos[0].descripcion = Comp.Conceptos[0].Descripcion;
                DataSet oDs = new DataSet();
                // The same file is read a second time into a DataSet. Together with CompR, that
                // DataSet feeds CreateNomina12Object3_3 to build the payroll entity.
                oDs.ReadXml(archivo);
                NominasR = rBack.CreateNomina12Object3_3(oDs, CompR);
            }

            CLS_gMaestraSAT_DAL g = new CLS_gMaestraSAT_DAL();

        }
    }
}
