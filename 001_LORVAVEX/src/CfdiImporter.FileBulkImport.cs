/*
 * Imports a CFDI XML file, chosen through an options prompt, into in-memory book tables held by a
 * CLS_SATProcess_DAL object, then hands them to InsertBooksSAT. ImportSatFiles first loads table
 * schemas and book ids into satProcess, then in each do-while pass rebuilds the book list, zeroes
 * the counters that act as row ids, and parses the file as either a cfdv3_3 or a cfdv3_2
 * comprobante. Payments are split into one BuildDataSATBooks call each. Payroll documents add
 * receipt rows, and for every receipt after the first they add cloned master and comprobante rows
 * that rely on the same counters. The cleanup step for the file reports its status through
 * UpdateProcessCfdi, moves failed files (other than duplicates) to a folder derived from the
 * issued-invoices setting, and adds a log row.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Threading;
using CLS_BookDataset = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset;
using cfdv3_2 = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2;
using cfdv3_3 = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3;

internal sealed partial class CfdiImporter
{
	/// <summary>
	/// Parameter nombreArchivoCompleto only seeds param. The path actually imported is the first
	/// field of the options string. Anything thrown before the try block, such as a short options
	/// string or a flag that Convert.ToBoolean cannot parse, reaches the caller without being
	/// recorded against the process.
	/// </summary>
	public void ImportSatFiles(string nombreArchivoCompleto)
	{
		string param = string.Empty;
		CLS_SATProcess_DAL satProcess = null;
		string mensaje = string.Empty;

		// xmlT keeps the Invoice value throughout and is only used as the process type passed to
		// UpdateImportProcess in the final block.
		CLS_SATProcess.CFDIType xmlT = CLS_SATProcess.CFDIType.Invoice;

		param = nombreArchivoCompleto;

		// An empty or null answer from the prompt ends the call here, before the connection
		// string, processId or any counters are touched.
		string opciones = PromptForImportOptions(StringLookup.wk(996483578));
		if (string.IsNullOrEmpty(opciones))
		{
			return;
		}
		// The options string is read as pipe-separated fields. Field 0 is the file path, field 1
		// the folder kept in vl_ruta_archivoPendientes, and fields 2 and 3 are two booleans. Fewer
		// than four fields raises IndexOutOfRangeException, outside the try.
		string[] parametros = opciones.Split('|');
		param = parametros[0].ToString();

		string vl_ruta_archivoPendientes = null;
		vl_ruta_archivoPendientes = parametros[1].ToString();

		var vl_ruta_Procesados = string.Empty;
		// With an empty folder field vl_ruta_Procesados stays empty. Otherwise it becomes a
		// subfolder of that folder whose name is formatted from the current time.
		if (string.IsNullOrEmpty(vl_ruta_archivoPendientes))
		{ }
		else
		{
			DateTime dt = DateTime.Now;
			vl_ruta_Procesados = Path.Combine(vl_ruta_archivoPendientes, string.Format(StringLookup.wk(996483567), dt.ToString(StringLookup.wk(996483486))));
		}
		// Convert.ToBoolean accepts only text that parses as true or false, ignoring case and
		// surrounding spaces. Any other text throws FormatException.
		Boolean vl_Organiza_AUX = Convert.ToBoolean(parametros[2]);
		Boolean vl_mover_Archivos = Convert.ToBoolean(parametros[3]);

		try
		{
			// processId is fixed at 10. It is embedded in the four working folder paths below and
			// is the key passed to AddMssgToProcess and UpdateImportProcess.
			processId = 10;
			// The connection string is set before satProcess and the BAL objects below are
			// created.
			SetConnectionString(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString);
			satProcess = new CLS_SATProcess_DAL();

			CLS_BitacoraInfo bitacora_Info = new CLS_BitacoraInfo();

			CLS_gMaestraInfo maestra_Info = new CLS_gMaestraInfo();
			CLS_gMaestraSAT_BAL maestraBAL = new CLS_gMaestraSAT_BAL();
			CLS_gMaestraSAT_DAL maestraDAL = new CLS_gMaestraSAT_DAL();

			CLS_CompaniaBAL compania = new CLS_CompaniaBAL();
			// DatosFactura is read once and handed to the CLS_IoXML_BAL instance created for the
			// file.
			CLS_CompaniaInfo DatosFactura = compania.GetCompaniaInfo();

			// These info objects live outside the loop. Parsing reassigns them, and a branch that
			// does not reassign one leaves its earlier value in place.
			var addendaNumOrdenInfo = new CLS_AddendaNumOrden_Info();
			CLS_ValesDeDespensa_Info valesInfo = new CLS_ValesDeDespensa_Info();
			var estadoInfo = new CLS_EstadoDeCuentaCombustibleInfo();

			// generalConfig is loaded here to build the folder paths, and loaded again at the
			// start of each pass.
			generalConfig = generalConfigBal.GetGeneralConfigInfo();

			// Each folder follows the same rule. When the configured folder equals a lookup value,
			// the path is the working directory, the folder name and processId joined by the
			// separator lookup. Otherwise the configured value is the base. Example: base B with
			// processId 10 gives B, separator, 10, separator.
			issuedInvoicesFolder = generalConfig.FolderFacturasEmitidas == StringLookup.wk(996496258) ? string.Concat(GetWorkingDirectory() + StringLookup.wk(996496219) + generalConfig.FolderFacturasEmitidas + StringLookup.wk(996496219) + processId + StringLookup.wk(996496219)) : string.Concat(generalConfig.FolderFacturasEmitidas + StringLookup.wk(996496219) + processId + StringLookup.wk(996496219));
			receivedInvoicesFolder = generalConfig.FolderFacturasRecibidas == StringLookup.wk(996496211) ? string.Concat(GetWorkingDirectory() + StringLookup.wk(996496219) + generalConfig.FolderFacturasRecibidas + StringLookup.wk(996496219) + processId + StringLookup.wk(996496219)) : string.Concat(generalConfig.FolderFacturasRecibidas + StringLookup.wk(996496219) + processId + StringLookup.wk(996496219));
			issuedRetentionsFolder = generalConfig.FolderRetencionesEmitidas == StringLookup.wk(996496235) ? string.Concat(GetWorkingDirectory() + StringLookup.wk(996496219) + generalConfig.FolderRetencionesEmitidas + StringLookup.wk(996496219) + processId + StringLookup.wk(996496219)) : string.Concat(generalConfig.FolderRetencionesEmitidas + StringLookup.wk(996496219) + processId);
			receivedRetentionsFolder = generalConfig.FolderRetencionesRecibidas == StringLookup.wk(996496129) ? string.Concat(GetWorkingDirectory() + StringLookup.wk(996496219) + generalConfig.FolderRetencionesRecibidas + StringLookup.wk(996496219) + processId + StringLookup.wk(996496219)) : string.Concat(generalConfig.FolderRetencionesRecibidas + StringLookup.wk(996496219) + processId + StringLookup.wk(996496219));

			// Constructing DirectoryInfo only wraps the path; it neither creates nor checks the
			// folder.
			var directoryFExt = new DirectoryInfo(issuedInvoicesFolder);
			var directoryFRec = new DirectoryInfo(receivedInvoicesFolder);

			// GetTableSchema runs once per book before the loop. The resulting tables are passed
			// to CreateSatBooks on every pass, and the payroll code adds receipt rows straight
			// into reciboTable.
			var maestra_Table = maestraBAL.GetTableSchema(StringLookup.wk(996495903), StringLookup.wk(996436818));
			var comprobante_Table = maestraBAL.GetTableSchema(StringLookup.wk(996428319), StringLookup.wk(996436818));
			// Same book key as comprobante_Table but a different second argument, giving a
			// separate table for that book. ValesDespensa_Det_Table below is built the same way
			// from the vales key.
			var journalComprobante_Table = maestraBAL.GetTableSchema(StringLookup.wk(996428319), StringLookup.wk(996459588));

			var impuestos_Table = maestraBAL.GetTableSchema(StringLookup.wk(996417701), StringLookup.wk(996436818));

			var rimpuestos_Table = maestraBAL.GetTableSchema(StringLookup.wk(996419517), StringLookup.wk(996436818));

			var pagos_Table = maestraBAL.GetTableSchema(StringLookup.wk(996428768), StringLookup.wk(996436818));
			var pagoDoctoRelacionado_Table = maestraBAL.GetTableSchema(StringLookup.wk(996428673), StringLookup.wk(996436818));
			var PagoImpuesto_Table = maestraBAL.GetTableSchema(StringLookup.wk(996428630), StringLookup.wk(996436818));
			var pagoTraslado_Table = maestraBAL.GetTableSchema(StringLookup.wk(996428558), StringLookup.wk(996436818));
			var pagoRetencion_Table = maestraBAL.GetTableSchema(StringLookup.wk(996428658), StringLookup.wk(996436818));
			var concentrado_Table = maestraBAL.GetTableSchema(StringLookup.wk(996459661), StringLookup.wk(996436818));

			var reciboTable = maestraBAL.GetTableSchema(StringLookup.wk(996423436), StringLookup.wk(996436818));

			var comercioExterior_Table = maestraBAL.GetTableSchema(StringLookup.wk(996423834), StringLookup.wk(996436818));
			var comercioExteriorMercancia_Table = maestraBAL.GetTableSchema(StringLookup.wk(996423808), StringLookup.wk(996436818));
			var mercanciaDescripcion_Table = maestraBAL.GetTableSchema(StringLookup.wk(996456362), StringLookup.wk(996436818));
			var addendaNum_Table = maestraBAL.GetTableSchema(StringLookup.wk(996426103), StringLookup.wk(996436818));

			var ValesDespensa_Table = maestraBAL.GetTableSchema(StringLookup.wk(996416179), StringLookup.wk(996436818));
			var ValesDespensa_Det_Table = maestraBAL.GetTableSchema(StringLookup.wk(996416179), StringLookup.wk(996459588));

			var impuestoProducto_Table = maestraBAL.GetTableSchema(StringLookup.wk(996498646), StringLookup.wk(996436818));
			var EstadoDeCuentaCombustible_Table = maestraBAL.GetTableSchema(StringLookup.wk(996498683), StringLookup.wk(996436818));

			// The GetBook lookups copy each book's Id and table names into satProcess. The receipt
			// and log rows in this method read Cve_Recibo, Cve_Comprobante and Cve_Bitacora from
			// there.
			CLS_Book bookBAL = new CLS_Book();
			CLS_BookInfo bibInfo = new CLS_BookInfo();

			bibInfo = bookBAL.GetBook(StringLookup.wk(996426103));
			satProcess.Cve_numOrden = bibInfo.Id;
			satProcess.numOrdenTableName = bibInfo.HeaderTableName;

			bibInfo = bookBAL.GetBook(StringLookup.wk(996495903));
			satProcess.Cve_Maestra = bibInfo.Id;
			satProcess.MaestraTableName = bibInfo.HeaderTableName;

			// Comprobante is one of two lookups that also store a detail table name. The vales
			// lookup is the other, and it stores the same Id under both its header and detail
			// properties.
			bibInfo = bookBAL.GetBook(StringLookup.wk(996428319));
			satProcess.Cve_Comprobante = bibInfo.Id;
			satProcess.ComprobanteTableName = bibInfo.HeaderTableName;
			satProcess.ComprobanteDETTableName = bibInfo.DetailTableName;

			bibInfo = bookBAL.GetBook(StringLookup.wk(996417701));
			satProcess.Cve_ImpuestoTras = bibInfo.Id;
			satProcess.ImpuestoTrasTableName = bibInfo.HeaderTableName;

			bibInfo = bookBAL.GetBook(StringLookup.wk(996419517));
			satProcess.Cve_ImpuestoRet = bibInfo.Id;
			satProcess.ImpuestoRetTableName = bibInfo.HeaderTableName;

			bibInfo = bookBAL.GetBook(StringLookup.wk(996428768));
			satProcess.Cve_Pago = bibInfo.Id;
			satProcess.PagoTableName = bibInfo.HeaderTableName;

			bibInfo = bookBAL.GetBook(StringLookup.wk(996428673));
			satProcess.Cve_PagoDocto = bibInfo.Id;
			satProcess.PagoDoctoTableName = bibInfo.HeaderTableName;

			bibInfo = bookBAL.GetBook(StringLookup.wk(996428630));
			satProcess.Cve_PagoImpuesto = bibInfo.Id;
			satProcess.PagoImpuestoTableName = bibInfo.HeaderTableName;

			bibInfo = bookBAL.GetBook(StringLookup.wk(996428558));
			satProcess.Cve_PagoTras = bibInfo.Id;
			satProcess.PagoTrasTableName = bibInfo.HeaderTableName;

			bibInfo = bookBAL.GetBook(StringLookup.wk(996428658));
			satProcess.Cve_PagoRet = bibInfo.Id;
			satProcess.PagoRetTableName = bibInfo.HeaderTableName;

			bibInfo = bookBAL.GetBook(StringLookup.wk(996423436));
			satProcess.Cve_Recibo = bibInfo.Id;
			satProcess.ReciboTableName = bibInfo.HeaderTableName;

			bibInfo = bookBAL.GetBook(StringLookup.wk(996459661));
			satProcess.Cve_Bitacora = bibInfo.Id;
			satProcess.BitacoraTableName = bibInfo.HeaderTableName;

			bibInfo = bookBAL.GetBook(StringLookup.wk(996423834));
			satProcess.Cve_ComercioExteriorSAT = bibInfo.Id;
			satProcess.ComercioExteriorSATTableName = bibInfo.HeaderTableName;

			bibInfo = bookBAL.GetBook(StringLookup.wk(996423808));
			satProcess.Cve_ComercioExteriorMercanciaSAT = bibInfo.Id;
			satProcess.ComercioExteriorMercanciaSATTableName = bibInfo.HeaderTableName;

			bibInfo = bookBAL.GetBook(StringLookup.wk(996456362));
			satProcess.Cve_MercanciaDescripcionEspecificaSAT = bibInfo.Id;
			satProcess.MercanciaDescripcionEspecificaSATTableName = bibInfo.HeaderTableName;

			bibInfo = bookBAL.GetBook(StringLookup.wk(996498646));
			satProcess.Cve_ImpuestoProducto = bibInfo.Id;
			satProcess.ImpuestoProductoTableName = bibInfo.HeaderTableName;

			bibInfo = bookBAL.GetBook(StringLookup.wk(996426103));
			satProcess.Cve_numOrden = bibInfo.Id;
			satProcess.numOrdenTableName = bibInfo.HeaderTableName;

			bibInfo = bookBAL.GetBook(StringLookup.wk(996416179));
			satProcess.Cve_ValesDeDespensa = bibInfo.Id;
			satProcess.ValesDeDespensaTableName = bibInfo.HeaderTableName;
			satProcess.Cve_ValesDeDespensaDET = bibInfo.Id;
			satProcess.ValesDeDespensaTableNameDET = bibInfo.DetailTableName;

			bibInfo = bookBAL.GetBook(StringLookup.wk(996498683));
			satProcess.Cve_EstadoDeCuentaCombustible = bibInfo.Id;
			satProcess.EstadoDeCuentaCombustibleTableName = bibInfo.HeaderTableName;

			GetProcessTable();
			// conservarArchivos is true and nothing in this method changes it, so the success
			// branch of the cleanup step leaves the source file in place.
			bool conservarArchivos = true;
			// Runs once, after the book ids are loaded and before the loop that later passes
			// clientsBook and the other book fields by ref to FillAdditionalBooks.
			InitializeBookDatasets(maestraBAL);

			// xmlsNames collects UUIDs of files that parsed and built without error, and a
			// non-empty list is what triggers InsertBooksSAT. xmlsAcuseNames collects the UUID
			// recorded for each failed file.
			var xmlsNames = new List<string>();
			var xmlsAcuseNames = new List<string>();
			int syncItems = 0;
			string msm;

			// Each pass builds a new book list and zeroes the counters used as row ids before
			// handling the file.
			do
			{
				satProcess.BooksList = new List<CLS_SATProcess_DAL.SATBooks>();

				// Each entry pairs a schema table with a book name. Several names differ from the
				// key used to fetch the schema (the payment tables, for example), so the name
				// given here stands on its own.
				satProcess.BooksList.Add(CreateSatBooks(maestra_Table, StringLookup.wk(996495903)));
				satProcess.BooksList.Add(CreateSatBooks(comprobante_Table, StringLookup.wk(996428319)));
				satProcess.BooksList.Add(CreateSatBooks(journalComprobante_Table, StringLookup.wk(996459613)));
				satProcess.BooksList.Add(CreateSatBooks(impuestos_Table, StringLookup.wk(996417701)));
				satProcess.BooksList.Add(CreateSatBooks(rimpuestos_Table, StringLookup.wk(996419517)));
				satProcess.BooksList.Add(CreateSatBooks(pagos_Table, StringLookup.wk(996498897)));
				satProcess.BooksList.Add(CreateSatBooks(pagoDoctoRelacionado_Table, StringLookup.wk(996498933)));
				satProcess.BooksList.Add(CreateSatBooks(PagoImpuesto_Table, StringLookup.wk(996498829)));
				satProcess.BooksList.Add(CreateSatBooks(pagoTraslado_Table, StringLookup.wk(996498860)));
				satProcess.BooksList.Add(CreateSatBooks(pagoRetencion_Table, StringLookup.wk(996498764)));
				satProcess.BooksList.Add(CreateSatBooks(reciboTable, StringLookup.wk(996423436)));
				satProcess.BooksList.Add(CreateSatBooks(concentrado_Table, StringLookup.wk(996459661)));
				satProcess.BooksList.Add(CreateSatBooks(comercioExterior_Table, StringLookup.wk(996423834)));
				satProcess.BooksList.Add(CreateSatBooks(comercioExteriorMercancia_Table, StringLookup.wk(996423808)));
				satProcess.BooksList.Add(CreateSatBooks(mercanciaDescripcion_Table, StringLookup.wk(996456362)));
				satProcess.BooksList.Add(CreateSatBooks(impuestoProducto_Table, StringLookup.wk(996498646)));
				satProcess.BooksList.Add(CreateSatBooks(addendaNum_Table, StringLookup.wk(996426103)));
				satProcess.BooksList.Add(CreateSatBooks(ValesDespensa_Table, StringLookup.wk(996416179)));
				satProcess.BooksList.Add(CreateSatBooks(ValesDespensa_Det_Table, StringLookup.wk(996498795)));
				satProcess.BooksList.Add(CreateSatBooks(EstadoDeCuentaCombustible_Table, StringLookup.wk(996498683)));

				// Counters start at 0 each pass and serve both as the next row id and as the row
				// count of their book. The code below reads the last added row as Rows[counter -
				// 1]. Adding a row without raising its counter, or the reverse, breaks that
				// indexing.
				satProcess.IdMaestra = 0;
				satProcess.IdComprobante = 0;
				satProcess.IdImpuestoTras = 0;
				satProcess.IdImpuestoRet = 0;

				satProcess.IdPago = 0;
				satProcess.IdPagoDocto = 0;
				satProcess.IdPagoImpuesto = 0;
				satProcess.IdPagoRet = 0;
				satProcess.IdPagoTras = 0;
				satProcess.IdRecibo = 0;

				satProcess.IdBitacora = 0;

				satProcess.IdComercioExteriorSAT = 0;
				satProcess.IdComercioExteriorMercanciaSAT = 0;
				satProcess.IdMercanciaDescripcionEspecificaSAT = 0;
				satProcess.IdImpuestoProducto = 0;

				satProcess.IdnumOrden = 0;
				satProcess.IdValesDeDespensa = 0;
				satProcess.IdValesDeDespensaDET = 0;

				satProcess.IdEstadoDeCuentaCombustible = 0;

				// Reset per pass, so InsertBooksSAT depends only on files handled in this pass.
				xmlsNames = new List<string>();
				xmlsAcuseNames = new List<string>();

				// The pass handles a single path, the one from the prompt, so the foreach body
				// runs once.
				var xmls = new List<string>();
				xmls.Add(param);

				// Reloaded each pass so the folder and fuel-statement settings read below reflect
				// the current configuration.
				generalConfig = generalConfigBal.GetGeneralConfigInfo();

				foreach (var file in xmls)
				{
					// filesProcessed is a field and counts attempts, including files that fail.
					filesProcessed++;
					mensaje = string.Empty;
					// result becomes false only for a missing file. It selects which branch of the
					// cleanup step runs.
					var result = true;

					try
					{
						// currentUuid is the text between the last separator lookup and the last
						// occurrence of a second lookup in the path. If the second marker is
						// missing or comes before the separator, Substring gets a negative length
						// and throws. The catch then records the failure under whatever
						// currentUuid held before.
						currentUuid = file.Substring(file.LastIndexOf(StringLookup.wk(996496219)) + 1, file.LastIndexOf(StringLookup.wk(996499159)) - file.LastIndexOf(StringLookup.wk(996496219)) - 1);
						// A missing file sets result to false before throwing. The cleanup step
						// then skips the move logic and reports the file through UpdateProcessCfdi
						// with false.
						if (!File.Exists(file))
						{
							result = false;
							throw new Exception(StringLookup.wk(996496351));
						}

						// A UUID that already has a master row throws a dedicated lookup message.
						// The cleanup step compares mensaje with that same lookup, treats the file
						// as a duplicate rather than an error, passes true to UpdateProcessCfdi
						// and leaves the file unmoved.
						if (satProcess.ExistgMaestra(currentUuid))
						{
							throw new Exception(StringLookup.wk(996499151));
						}
						// bitacora_Info is fresh for the file and is passed to the GetXMLInfo
						// calls. maestra_Info is cleared only here, after the existence and
						// duplicate checks, so on those two failures it still holds the earlier
						// object.
						bitacora_Info = new CLS_BitacoraInfo();
						maestra_Info = null;

						CLS_IoXML_BAL xml = new CLS_IoXML_BAL
						{
							FacturakInfo = DatosFactura
						};
						// IsValid gates all parsing. A false result throws the literal message in
						// the else branch, and the file is handled as a failure.
						if (xml.IsValid(file))
						{
							maestra_Info = new CLS_gMaestraInfo();
							maestra_Info.XML = xml.ReadTextFile(file);

							// A base comprobante object is built from the still mostly empty
							// maestra_Info. It is then passed to the version-specific builder,
							// whose return value is used from there on.
							CLS_gComprobanteInfo comprobante_Info = CLS_IoXMLBAL.CreategComprobanteObject(null, maestra_Info, 0);

							cfdv3_3.Comprobante inComprobante = new cfdv3_3.Comprobante();
							cfdv3_2.Comprobante COMComprobante = new cfdv3_2.Comprobante();

							// The version is read from the raw XML text. Only an exact match with
							// the lookup value takes the cfdv3_3 path; every other version,
							// including an unrecognised one, is loaded with the cfdv3_2 types.
							var versionCFDI = maestraBAL.GetVersionComprobante(maestra_Info.XML);

							if (versionCFDI == StringLookup.wk(996471509))
							{
								inComprobante = cfdv3_3.Comprobante.LoadFromFile(file);

								// GetXMLInfo3_3 returns the maestra_Info used from here on.
								// SetRetencionesLocales33 and the comprobante builder then read
								// the same loaded document.
								maestra_Info = xml.GetXMLInfo3_3(maestra_Info, inComprobante, bitacora_Info);
								xml.SetRetencionesLocales33(inComprobante);
								comprobante_Info = xml.CreategComprobanteObject3_3(comprobante_Info, inComprobante, file);

								// currentUuid is replaced by the UUID from the document. The name
								// taken from the path therefore matters only for the duplicate
								// check and for failures before this point.
								currentUuid = maestra_Info.uuid;
								addendaNumOrdenInfo = ExtractNumOrden(maestra_Info, addendaNumOrdenInfo);
								// valesInfo is parsed only on this branch. The cfdv3_2 branch
								// leaves the value from construction or from an earlier file.
								valesInfo = ParseVoucher(maestra_Info);

								// The fuel statement is parsed only when the configuration enables
								// it. A null result raises IsNullEstadoDeCuentaCombustible on
								// satProcess, and the null is still passed to BuildDataSATBooks.
								if (generalConfig.EstadoDeCuentaCombustible)
								{
									estadoInfo = ParseFuelStatement(maestra_Info);

									if (estadoInfo == null)
									{
										satProcess.IsNullEstadoDeCuentaCombustible = true;
									}
								}
							}
							else
							{
								COMComprobante = cfdv3_2.Comprobante.LoadFromFile(file);

								maestra_Info = xml.GetXMLInfo(maestra_Info, COMComprobante, bitacora_Info);

								// SetImpuestoISH takes maestra_Info by ref, so it can replace the
								// object as well as change its fields.
								xml.SetImpuestoISH(ref maestra_Info, COMComprobante);

								comprobante_Info = CLS_IoXMLBAL.CreategComprobanteObject(comprobante_Info, COMComprobante, file);

								currentUuid = maestra_Info.uuid;
								addendaNumOrdenInfo = ExtractNumOrden(maestra_Info, addendaNumOrdenInfo);

								if (generalConfig.EstadoDeCuentaCombustible)
								{
									estadoInfo = ParseFuelStatement(maestra_Info);

									if (estadoInfo == null)
									{
										satProcess.IsNullEstadoDeCuentaCombustible = true;
									}
								}
							}

							// These tax, payment and foreign-trade lists come from the same xml
							// instance that parsed this file.
							var impuestosTrasladados = xml.GetImpuestosTrasladados();
							var impuestosRetenidos = xml.GetImpuestosRetenidos();

							var pagos = xml.GetPagos();
							var comercioExterior = xml.GetComercioExteriorList();

							// Without payments the whole document goes to BuildDataSATBooks in one
							// call. A non-empty error string becomes an exception for the per-file
							// catch.
							if (pagos.Count == 0)
							{
								var buildError = satProcess.BuildDataSATBooks(maestra_Info, comprobante_Info, impuestosTrasladados,
																	 impuestosRetenidos,
																	 pagos,
																	 comercioExterior,
																	 addendaNumOrdenInfo, valesInfo,
																	 estadoInfo);

								if (!string.IsNullOrEmpty(buildError))
								{
									throw new Exception(buildError);
								}
							}
							else
							{
								// relUUID keeps the original UUID because maestra_Info.uuid is
								// overwritten for later payments.
								var relUUID = maestra_Info.uuid;

								// Each payment gets its own BuildDataSATBooks call with a
								// one-element list, sharing the same maestra_Info,
								// comprobante_Info and tax lists. With three payments, i = 0 keeps
								// the original UUID, while i = 1 and i = 2 use the UUID formatted
								// with 1 and 2. After the loop maestra_Info.uuid holds the last
								// formatted value, which the payroll code reads.
								for (int i = 0; i < pagos.Count; i++)
								{
									var pagos2 = new List<CLS_PagoSATInfo>();
									pagos2.Add(pagos[i]);

									if (i > 0)
									{
										maestra_Info.uuid = string.Format(StringLookup.wk(996499184), relUUID, i.ToString());
										comprobante_Info.UUID = string.Format(StringLookup.wk(996499184), relUUID, i.ToString());
									}

									var buildError = satProcess.BuildDataSATBooks(maestra_Info,
																		 comprobante_Info,
																		 impuestosTrasladados,
																		 impuestosRetenidos,
																		 pagos2,
																		 comercioExterior,
																		 addendaNumOrdenInfo,
																		 valesInfo,
																		 estadoInfo);

									// A failed payment ends the loop through the exception, so the
									// remaining payments are not built.
									if (!string.IsNullOrEmpty(buildError))
									{
										throw new Exception(buildError);
									}
								}
							}

							// Documents whose Origen equals this lookup get payroll handling:
							// receipt rows, plus copied master and comprobante rows for each
							// receipt after the first.
							if (maestra_Info.Origen == StringLookup.wk(996471523))
							{
								CLS_ReciboSAT_BAL reciboBAL = new CLS_ReciboSAT_BAL();

								// The receipt BAL methods take a cfdv3_2 comprobante. A cfdv3_3
								// document is therefore copied field by field into one, while a
								// cfdv3_2 document is used as loaded.
								cfdv3_2.Comprobante nominaComprobante = new cfdv3_2.Comprobante();
								if (versionCFDI == StringLookup.wk(996471509))
								{
									nominaComprobante.Complemento = new cfdv3_2.ComprobanteComplemento();
									nominaComprobante.Complemento.Any = inComprobante.Complemento.Any;

									nominaComprobante.Emisor = new cfdv3_2.ComprobanteEmisor();
									nominaComprobante.Emisor.rfc = inComprobante.Emisor.Rfc;
									nominaComprobante.Emisor.nombre = inComprobante.Emisor.Nombre;

									nominaComprobante.Receptor = new cfdv3_2.ComprobanteReceptor();
									nominaComprobante.Receptor.rfc = inComprobante.Receptor.Rfc;
									nominaComprobante.Receptor.nombre = inComprobante.Receptor.Nombre;
									// Every receptor address field is set to an empty string
									// rather than taken from the document.
									nominaComprobante.Receptor.Domicilio = new cfdv3_2.t_Ubicacion();
									nominaComprobante.Receptor.Domicilio.calle = string.Empty;
									nominaComprobante.Receptor.Domicilio.noExterior = string.Empty;
									nominaComprobante.Receptor.Domicilio.noInterior = string.Empty;
									nominaComprobante.Receptor.Domicilio.referencia = string.Empty;
									nominaComprobante.Receptor.Domicilio.colonia = string.Empty;
									nominaComprobante.Receptor.Domicilio.localidad = string.Empty;
									nominaComprobante.Receptor.Domicilio.municipio = string.Empty;
									nominaComprobante.Receptor.Domicilio.estado = string.Empty;
									nominaComprobante.Receptor.Domicilio.pais = string.Empty;
									nominaComprobante.Receptor.Domicilio.codigoPostal = string.Empty;

									nominaComprobante.serie = inComprobante.Serie;
									nominaComprobante.folio = inComprobante.Folio;
									nominaComprobante.Moneda = inComprobante.Moneda;
									// TipoCambio is text in the cfdv3_2 model, so the cfdv3_3
									// value is converted with ToString.
									nominaComprobante.TipoCambio = inComprobante.TipoCambio.ToString();

									nominaComprobante.metodoDePago = inComprobante.MetodoPago;
									nominaComprobante.condicionesDePago = inComprobante.CondicionesDePago;
									nominaComprobante.formaDePago = inComprobante.FormaPago;
									nominaComprobante.subTotal = inComprobante.SubTotal;
									nominaComprobante.total = inComprobante.Total;

									nominaComprobante.Conceptos = new List<cfdv3_2.ComprobanteConcepto>();

									// Each cfdv3_3 concept maps to a cfdv3_2 concept, with
									// ClaveUnidad going into unidad.
									foreach (var concepto33 in inComprobante.Conceptos)
									{
										var concepto32 = new cfdv3_2.ComprobanteConcepto();
										concepto32.cantidad = concepto33.Cantidad;
										concepto32.descripcion = concepto33.Descripcion;
										concepto32.importe = concepto33.Importe;
										concepto32.noIdentificacion = concepto33.NoIdentificacion;
										concepto32.unidad = concepto33.ClaveUnidad;
										concepto32.valorUnitario = concepto33.ValorUnitario;

										nominaComprobante.Conceptos.Add(concepto32);
									}

									// Indexing the first concept means a cfdv3_3 document without
									// concepts throws here and is recorded as a failed file.
									nominaComprobante.Conceptos[0].descripcion = inComprobante.Conceptos[0].Descripcion;
								}
								else
								{
									nominaComprobante = COMComprobante;
								}

								var reciboBooks = new List<CLS_BookDataset>();

								// The same file is also read into a generic DataSet, only to
								// inspect one table and column and choose which receipt reader to
								// call.
								var recibo = new DataSet();
								recibo.ReadXml(file);

								// All three conditions must hold: the table exists, it has at
								// least one row, and it has the column. Otherwise reciboBooks
								// stays empty and the receipt block below is skipped.
								if (recibo != null &&
									recibo.Tables.Contains(StringLookup.wk(996471473)) &&
									recibo.Tables[StringLookup.wk(996471473)].Rows.Count > 0 &&
									recibo.Tables[StringLookup.wk(996471473)].Columns.Contains(StringLookup.wk(996471460)))
								{
									// The first row's value picks the reader. A match with the
									// lookup uses GetNomina12BookDataSet_List; any other value
									// uses GetNominaBookDataSet_List. Both receive
									// maestra_Info.uuid, which after a multi-payment loop is the
									// last formatted UUID.
									if (recibo.Tables[StringLookup.wk(996471473)].Rows[0][StringLookup.wk(996471460)].ToString() == StringLookup.wk(996471435))
									{
										reciboBooks = reciboBAL.GetNomina12BookDataSet_List(file, nominaComprobante,
												maestra_Info.uuid);
									}
									else
									{
										reciboBooks = reciboBAL.GetNominaBookDataSet_List(file, nominaComprobante,
												maestra_Info.uuid);
									}
								}

								if (reciboBooks.Count > 0)
								{
									// q numbers the receipts of this file. For q = 0 the values go
									// into the master and comprobante rows already at the
									// counters; each later receipt first adds copies of them.
									var q = 0;

									foreach (var reciboBook in reciboBooks)
									{
										// Header values are read from row 0 of each receipt's
										// HeaderTable, so that table needs at least one row or the
										// index throws.
										var concepto = reciboBook.HeaderTable.Rows[0][StringLookup.wk(996474011)] != DBNull.Value ? reciboBook.HeaderTable.Rows[0][StringLookup.wk(996474011)].ToString() : string.Empty;
										if (q > 0)
										{
											// For later receipts, the UUID inside concepto (with a
											// lookup substring removed) is replaced by the same
											// UUID formatted with q, so each copy carries its own
											// concept text.
											concepto = concepto.Replace(maestra_Info.uuid.Replace(StringLookup.wk(996499170), string.Empty), string.Format(StringLookup.wk(996499098), maestra_Info.uuid.Replace(StringLookup.wk(996499170), string.Empty), q.ToString()));
										}

										// A DBNull start date becomes an empty string. Any other
										// value must convert with Convert.ToDateTime and is
										// reformatted with the shared date format lookup.
										var fechainicialpago = reciboBook.HeaderTable.Rows[0][StringLookup.wk(996474738)] == DBNull.Value ? string.Empty : Convert.ToDateTime(reciboBook.HeaderTable.Rows[0][StringLookup.wk(996474738)]).ToString(StringLookup.wk(996439066));

										var desginacion = reciboBook.HeaderTable.Rows[0][StringLookup.wk(996474157)] != DBNull.Value ? reciboBook.HeaderTable.Rows[0][StringLookup.wk(996474157)].ToString() : string.Empty;

										var totaldeducciones = reciboBook.HeaderTable.Rows[0][StringLookup.wk(996441858)] != DBNull.Value ? Convert.ToDouble(reciboBook.HeaderTable.Rows[0][StringLookup.wk(996441858)].ToString()) : 0;
										var totalpercepciones = reciboBook.HeaderTable.Rows[0][StringLookup.wk(996429560)] != DBNull.Value ? Convert.ToDouble(reciboBook.HeaderTable.Rows[0][StringLookup.wk(996429560)].ToString()) : 0;
										// Net amount is perceptions minus deductions. For example,
										// 1500 and 300 give 1200, and when both columns are DBNull
										// the result is 0.
										var totalnomina = totalpercepciones - totaldeducciones;

										// Every header row becomes one receipt row with its own
										// IdRecibo, so IdRecibo rises by the number of header
										// rows.
										foreach (DataRow rowr in reciboBook.HeaderTable.Rows)
										{
											var row = reciboTable.NewRow();

											// Fixed columns come first: row id, the receipt and
											// comprobante book ids, a timestamp, the user's
											// initials and three constant values (0, 0, 1). The
											// log row written in the cleanup step follows the same
											// pattern.
											row[StringLookup.wk(996442011)] = satProcess.IdRecibo;
											row[StringLookup.wk(996471803)] = satProcess.Cve_Recibo;
											row[StringLookup.wk(996473060)] = satProcess.Cve_Comprobante;
											row[StringLookup.wk(996471788)] = DateTime.Now.ToString(StringLookup.wk(996439066));
											row[StringLookup.wk(996471709)] = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales;
											row[StringLookup.wk(996471695)] = 0;
											row[StringLookup.wk(996471741)] = 0;
											row[StringLookup.wk(996471726)] = 1;
											row[StringLookup.wk(996474011)] = concepto;
											// The link points at the comprobante row for this
											// receipt. For q = 0 that is the last row already
											// built, IdComprobante - 1. For q > 0 it is
											// IdComprobante itself, the index the comprobante copy
											// receives when it is appended later in this
											// iteration.
											row[StringLookup.wk(996472969)] = satProcess.IdComprobante - (q == 0 ? 1 : 0);
											// From here on, each column is copied from the source
											// row when its table has a column of that name, and
											// set to DBNull otherwise. A reader that returns fewer
											// columns still yields a complete row.
											row[StringLookup.wk(996471647)] = rowr.Table.Columns.Contains(StringLookup.wk(996471647)) ? rowr[StringLookup.wk(996471647)] : DBNull.Value;
											row[StringLookup.wk(996471627)] = rowr.Table.Columns.Contains(StringLookup.wk(996471627)) ? rowr[StringLookup.wk(996471627)] : DBNull.Value;
											row[StringLookup.wk(996471671)] = rowr.Table.Columns.Contains(StringLookup.wk(996471671)) ? rowr[StringLookup.wk(996471671)] : DBNull.Value;
											row[StringLookup.wk(996471648)] = rowr.Table.Columns.Contains(StringLookup.wk(996471648)) ? rowr[StringLookup.wk(996471648)] : DBNull.Value;
											row[StringLookup.wk(996471563)] = rowr.Table.Columns.Contains(StringLookup.wk(996471563)) ? rowr[StringLookup.wk(996471563)] : DBNull.Value;
											row[StringLookup.wk(996471605)] = rowr.Table.Columns.Contains(StringLookup.wk(996471605)) ? rowr[StringLookup.wk(996471605)] : DBNull.Value;
											row[StringLookup.wk(996474079)] = rowr.Table.Columns.Contains(StringLookup.wk(996474079)) ? rowr[StringLookup.wk(996474079)] : DBNull.Value;
											row[StringLookup.wk(996441907)] = rowr.Table.Columns.Contains(StringLookup.wk(996441907)) ? rowr[StringLookup.wk(996441907)] : DBNull.Value;
											row[StringLookup.wk(996474056)] = rowr.Table.Columns.Contains(StringLookup.wk(996474056)) ? rowr[StringLookup.wk(996474056)] : DBNull.Value;
											row[StringLookup.wk(996474097)] = rowr.Table.Columns.Contains(StringLookup.wk(996474097)) ? rowr[StringLookup.wk(996474097)] : DBNull.Value;
											row[StringLookup.wk(996473990)] = rowr.Table.Columns.Contains(StringLookup.wk(996473990)) ? rowr[StringLookup.wk(996473990)] : DBNull.Value;
											row[StringLookup.wk(996468165)] = rowr.Table.Columns.Contains(StringLookup.wk(996468165)) ? rowr[StringLookup.wk(996468165)] : DBNull.Value;
											row[StringLookup.wk(996474035)] = rowr.Table.Columns.Contains(StringLookup.wk(996474035)) ? rowr[StringLookup.wk(996474035)] : DBNull.Value;
											row[StringLookup.wk(996473951)] = rowr.Table.Columns.Contains(StringLookup.wk(996473951)) ? rowr[StringLookup.wk(996473951)] : DBNull.Value;
											row[StringLookup.wk(996473929)] = rowr.Table.Columns.Contains(StringLookup.wk(996473929)) ? rowr[StringLookup.wk(996473929)] : DBNull.Value;
											row[StringLookup.wk(996473973)] = rowr.Table.Columns.Contains(StringLookup.wk(996473973)) ? rowr[StringLookup.wk(996473973)] : DBNull.Value;
											row[StringLookup.wk(996442046)] = rowr.Table.Columns.Contains(StringLookup.wk(996442046)) ? rowr[StringLookup.wk(996442046)] : DBNull.Value;
											row[StringLookup.wk(996473952)] = rowr.Table.Columns.Contains(StringLookup.wk(996473952)) ? rowr[StringLookup.wk(996473952)] : DBNull.Value;
											row[StringLookup.wk(996473867)] = rowr.Table.Columns.Contains(StringLookup.wk(996473867)) ? rowr[StringLookup.wk(996473867)] : DBNull.Value;
											row[StringLookup.wk(996473897)] = rowr.Table.Columns.Contains(StringLookup.wk(996473897)) ? rowr[StringLookup.wk(996473897)] : DBNull.Value;
											row[StringLookup.wk(996474321)] = rowr.Table.Columns.Contains(StringLookup.wk(996474321)) ? rowr[StringLookup.wk(996474321)] : DBNull.Value;
											row[StringLookup.wk(996474364)] = rowr.Table.Columns.Contains(StringLookup.wk(996474364)) ? rowr[StringLookup.wk(996474364)] : DBNull.Value;
											row[StringLookup.wk(996474340)] = rowr.Table.Columns.Contains(StringLookup.wk(996474340)) ? rowr[StringLookup.wk(996474340)] : DBNull.Value;
											row[StringLookup.wk(996474254)] = rowr.Table.Columns.Contains(StringLookup.wk(996474254)) ? rowr[StringLookup.wk(996474254)] : DBNull.Value;
											row[StringLookup.wk(996441997)] = rowr.Table.Columns.Contains(StringLookup.wk(996441997)) ? rowr[StringLookup.wk(996441997)] : DBNull.Value;
											row[StringLookup.wk(996474300)] = rowr.Table.Columns.Contains(StringLookup.wk(996474300)) ? rowr[StringLookup.wk(996474300)] : DBNull.Value;
											row[StringLookup.wk(996474278)] = rowr.Table.Columns.Contains(StringLookup.wk(996474278)) ? rowr[StringLookup.wk(996474278)] : DBNull.Value;
											row[StringLookup.wk(996474201)] = rowr.Table.Columns.Contains(StringLookup.wk(996474201)) ? rowr[StringLookup.wk(996474201)] : DBNull.Value;
											row[StringLookup.wk(996474239)] = rowr.Table.Columns.Contains(StringLookup.wk(996474239)) ? rowr[StringLookup.wk(996474239)] : DBNull.Value;
											row[StringLookup.wk(996474214)] = rowr.Table.Columns.Contains(StringLookup.wk(996474214)) ? rowr[StringLookup.wk(996474214)] : DBNull.Value;
											row[StringLookup.wk(996474130)] = rowr.Table.Columns.Contains(StringLookup.wk(996474130)) ? rowr[StringLookup.wk(996474130)] : DBNull.Value;
											row[StringLookup.wk(996474173)] = rowr.Table.Columns.Contains(StringLookup.wk(996474173)) ? rowr[StringLookup.wk(996474173)] : DBNull.Value;
											row[StringLookup.wk(996474157)] = rowr.Table.Columns.Contains(StringLookup.wk(996474157)) ? rowr[StringLookup.wk(996474157)] : DBNull.Value;
											row[StringLookup.wk(996474579)] = rowr.Table.Columns.Contains(StringLookup.wk(996474579)) ? rowr[StringLookup.wk(996474579)] : DBNull.Value;
											row[StringLookup.wk(996474565)] = rowr.Table.Columns.Contains(StringLookup.wk(996474565)) ? rowr[StringLookup.wk(996474565)] : DBNull.Value;
											row[StringLookup.wk(996474601)] = rowr.Table.Columns.Contains(StringLookup.wk(996474601)) ? rowr[StringLookup.wk(996474601)] : DBNull.Value;
											row[StringLookup.wk(996474516)] = rowr.Table.Columns.Contains(StringLookup.wk(996474516)) ? rowr[StringLookup.wk(996474516)] : DBNull.Value;
											row[StringLookup.wk(996474496)] = rowr.Table.Columns.Contains(StringLookup.wk(996474496)) ? rowr[StringLookup.wk(996474496)] : DBNull.Value;
											row[StringLookup.wk(996474541)] = rowr.Table.Columns.Contains(StringLookup.wk(996474541)) ? rowr[StringLookup.wk(996474541)] : DBNull.Value;
											row[StringLookup.wk(996429512)] = rowr.Table.Columns.Contains(StringLookup.wk(996429512)) ? rowr[StringLookup.wk(996429512)] : DBNull.Value;
											row[StringLookup.wk(996474458)] = rowr.Table.Columns.Contains(StringLookup.wk(996474458)) ? rowr[StringLookup.wk(996474458)] : DBNull.Value;
											row[StringLookup.wk(996474439)] = rowr.Table.Columns.Contains(StringLookup.wk(996474439)) ? rowr[StringLookup.wk(996474439)] : DBNull.Value;
											row[StringLookup.wk(996474487)] = rowr.Table.Columns.Contains(StringLookup.wk(996474487)) ? rowr[StringLookup.wk(996474487)] : DBNull.Value;
											row[StringLookup.wk(996474472)] = rowr.Table.Columns.Contains(StringLookup.wk(996474472)) ? rowr[StringLookup.wk(996474472)] : DBNull.Value;
											row[StringLookup.wk(996474386)] = rowr.Table.Columns.Contains(StringLookup.wk(996474386)) ? rowr[StringLookup.wk(996474386)] : DBNull.Value;
											row[StringLookup.wk(996474372)] = rowr.Table.Columns.Contains(StringLookup.wk(996474372)) ? rowr[StringLookup.wk(996474372)] : DBNull.Value;
											row[StringLookup.wk(996474418)] = rowr.Table.Columns.Contains(StringLookup.wk(996474418)) ? rowr[StringLookup.wk(996474418)] : DBNull.Value;
											row[StringLookup.wk(996474401)] = rowr.Table.Columns.Contains(StringLookup.wk(996474401)) ? rowr[StringLookup.wk(996474401)] : DBNull.Value;
											row[StringLookup.wk(996474827)] = rowr.Table.Columns.Contains(StringLookup.wk(996474827)) ? rowr[StringLookup.wk(996474827)] : DBNull.Value;
											row[StringLookup.wk(996474876)] = rowr.Table.Columns.Contains(StringLookup.wk(996474876)) ? rowr[StringLookup.wk(996474876)] : DBNull.Value;
											row[StringLookup.wk(996474861)] = rowr.Table.Columns.Contains(StringLookup.wk(996474861)) ? rowr[StringLookup.wk(996474861)] : DBNull.Value;
											row[StringLookup.wk(996474782)] = rowr.Table.Columns.Contains(StringLookup.wk(996474782)) ? rowr[StringLookup.wk(996474782)] : DBNull.Value;
											row[StringLookup.wk(996474767)] = rowr.Table.Columns.Contains(StringLookup.wk(996474767)) ? rowr[StringLookup.wk(996474767)] : DBNull.Value;
											row[StringLookup.wk(996474807)] = rowr.Table.Columns.Contains(StringLookup.wk(996474807)) ? rowr[StringLookup.wk(996474807)] : DBNull.Value;
											row[StringLookup.wk(996474787)] = rowr.Table.Columns.Contains(StringLookup.wk(996474787)) ? rowr[StringLookup.wk(996474787)] : DBNull.Value;
											row[StringLookup.wk(996474700)] = rowr.Table.Columns.Contains(StringLookup.wk(996474700)) ? rowr[StringLookup.wk(996474700)] : DBNull.Value;
											row[StringLookup.wk(996474738)] = rowr.Table.Columns.Contains(StringLookup.wk(996474738)) ? rowr[StringLookup.wk(996474738)] : DBNull.Value;
											row[StringLookup.wk(996474655)] = rowr.Table.Columns.Contains(StringLookup.wk(996474655)) ? rowr[StringLookup.wk(996474655)] : DBNull.Value;

											// After copying, this one column is turned from a date
											// value into text in the shared date format. A DBNull
											// value is left as it is.
											if (row[StringLookup.wk(996474655)] != DBNull.Value)
												row[StringLookup.wk(996474655)] = Convert.ToDateTime(rowr[StringLookup.wk(996474655)]).ToString(StringLookup.wk(996439066));

											row[StringLookup.wk(996474624)] = rowr.Table.Columns.Contains(StringLookup.wk(996474624)) ? rowr[StringLookup.wk(996474624)] : DBNull.Value;
											row[StringLookup.wk(996474662)] = rowr.Table.Columns.Contains(StringLookup.wk(996474662)) ? rowr[StringLookup.wk(996474662)] : DBNull.Value;
											row[StringLookup.wk(996473038)] = rowr.Table.Columns.Contains(StringLookup.wk(996473038)) ? rowr[StringLookup.wk(996473038)] : DBNull.Value;
											row[StringLookup.wk(996473080)] = rowr.Table.Columns.Contains(StringLookup.wk(996473080)) ? rowr[StringLookup.wk(996473080)] : DBNull.Value;
											row[StringLookup.wk(996473010)] = rowr.Table.Columns.Contains(StringLookup.wk(996473010)) ? rowr[StringLookup.wk(996473010)] : DBNull.Value;
											row[StringLookup.wk(996472926)] = rowr.Table.Columns.Contains(StringLookup.wk(996472926)) ? rowr[StringLookup.wk(996472926)] : DBNull.Value;
											row[StringLookup.wk(996441858)] = rowr.Table.Columns.Contains(StringLookup.wk(996441858)) ? rowr[StringLookup.wk(996441858)] : DBNull.Value;
											row[StringLookup.wk(996472907)] = rowr.Table.Columns.Contains(StringLookup.wk(996472907)) ? rowr[StringLookup.wk(996472907)] : DBNull.Value;
											row[StringLookup.wk(996472946)] = rowr.Table.Columns.Contains(StringLookup.wk(996472946)) ? rowr[StringLookup.wk(996472946)] : DBNull.Value;
											row[StringLookup.wk(996429560)] = rowr.Table.Columns.Contains(StringLookup.wk(996429560)) ? rowr[StringLookup.wk(996429560)] : DBNull.Value;
											row[StringLookup.wk(996472860)] = rowr.Table.Columns.Contains(StringLookup.wk(996472860)) ? rowr[StringLookup.wk(996472860)] : DBNull.Value;
											row[StringLookup.wk(996472892)] = rowr.Table.Columns.Contains(StringLookup.wk(996472892)) ? rowr[StringLookup.wk(996472892)] : DBNull.Value;
											row[StringLookup.wk(996472864)] = rowr.Table.Columns.Contains(StringLookup.wk(996472864)) ? rowr[StringLookup.wk(996472864)] : DBNull.Value;
											row[StringLookup.wk(996473288)] = rowr.Table.Columns.Contains(StringLookup.wk(996473288)) ? rowr[StringLookup.wk(996473288)] : DBNull.Value;
											row[StringLookup.wk(996473332)] = rowr.Table.Columns.Contains(StringLookup.wk(996473332)) ? rowr[StringLookup.wk(996473332)] : DBNull.Value;
											row[StringLookup.wk(996473235)] = rowr.Table.Columns.Contains(StringLookup.wk(996473235)) ? rowr[StringLookup.wk(996473235)] : DBNull.Value;
											row[StringLookup.wk(996473275)] = rowr.Table.Columns.Contains(StringLookup.wk(996473275)) ? rowr[StringLookup.wk(996473275)] : DBNull.Value;
											row[StringLookup.wk(996473252)] = rowr.Table.Columns.Contains(StringLookup.wk(996473252)) ? rowr[StringLookup.wk(996473252)] : DBNull.Value;
											row[StringLookup.wk(996473168)] = rowr.Table.Columns.Contains(StringLookup.wk(996473168)) ? rowr[StringLookup.wk(996473168)] : DBNull.Value;
											row[StringLookup.wk(996473207)] = rowr.Table.Columns.Contains(StringLookup.wk(996473207)) ? rowr[StringLookup.wk(996473207)] : DBNull.Value;
											row[StringLookup.wk(996473119)] = rowr.Table.Columns.Contains(StringLookup.wk(996473119)) ? rowr[StringLookup.wk(996473119)] : DBNull.Value;
											row[StringLookup.wk(996473089)] = rowr.Table.Columns.Contains(StringLookup.wk(996473089)) ? rowr[StringLookup.wk(996473089)] : DBNull.Value;
											row[StringLookup.wk(996473125)] = rowr.Table.Columns.Contains(StringLookup.wk(996473125)) ? rowr[StringLookup.wk(996473125)] : DBNull.Value;
											row[StringLookup.wk(996473544)] = rowr.Table.Columns.Contains(StringLookup.wk(996473544)) ? rowr[StringLookup.wk(996473544)] : DBNull.Value;
											row[StringLookup.wk(996473580)] = rowr.Table.Columns.Contains(StringLookup.wk(996473580)) ? rowr[StringLookup.wk(996473580)] : DBNull.Value;
											row[StringLookup.wk(996473483)] = rowr.Table.Columns.Contains(StringLookup.wk(996473483)) ? rowr[StringLookup.wk(996473483)] : DBNull.Value;
											row[StringLookup.wk(996473523)] = rowr.Table.Columns.Contains(StringLookup.wk(996473523)) ? rowr[StringLookup.wk(996473523)] : DBNull.Value;
											row[StringLookup.wk(996473430)] = rowr.Table.Columns.Contains(StringLookup.wk(996473430)) ? rowr[StringLookup.wk(996473430)] : DBNull.Value;
											row[StringLookup.wk(996473470)] = rowr.Table.Columns.Contains(StringLookup.wk(996473470)) ? rowr[StringLookup.wk(996473470)] : DBNull.Value;
											row[StringLookup.wk(996473440)] = rowr.Table.Columns.Contains(StringLookup.wk(996473440)) ? rowr[StringLookup.wk(996473440)] : DBNull.Value;
											row[StringLookup.wk(996473344)] = rowr.Table.Columns.Contains(StringLookup.wk(996473344)) ? rowr[StringLookup.wk(996473344)] : DBNull.Value;
											row[StringLookup.wk(996473384)] = rowr.Table.Columns.Contains(StringLookup.wk(996473384)) ? rowr[StringLookup.wk(996473384)] : DBNull.Value;
											row[StringLookup.wk(996473803)] = rowr.Table.Columns.Contains(StringLookup.wk(996473803)) ? rowr[StringLookup.wk(996473803)] : DBNull.Value;
											row[StringLookup.wk(996473835)] = rowr.Table.Columns.Contains(StringLookup.wk(996473835)) ? rowr[StringLookup.wk(996473835)] : DBNull.Value;
											row[StringLookup.wk(996473741)] = rowr.Table.Columns.Contains(StringLookup.wk(996473741)) ? rowr[StringLookup.wk(996473741)] : DBNull.Value;
											row[StringLookup.wk(996473773)] = rowr.Table.Columns.Contains(StringLookup.wk(996473773)) ? rowr[StringLookup.wk(996473773)] : DBNull.Value;
											row[StringLookup.wk(996473684)] = rowr.Table.Columns.Contains(StringLookup.wk(996473684)) ? rowr[StringLookup.wk(996473684)] : DBNull.Value;
											row[StringLookup.wk(996473715)] = rowr.Table.Columns.Contains(StringLookup.wk(996473715)) ? rowr[StringLookup.wk(996473715)] : DBNull.Value;
											row[StringLookup.wk(996473618)] = rowr.Table.Columns.Contains(StringLookup.wk(996473618)) ? rowr[StringLookup.wk(996473618)] : DBNull.Value;
											row[StringLookup.wk(996473656)] = rowr.Table.Columns.Contains(StringLookup.wk(996473656)) ? rowr[StringLookup.wk(996473656)] : DBNull.Value;
											row[StringLookup.wk(996459731)] = rowr.Table.Columns.Contains(StringLookup.wk(996459731)) ? rowr[StringLookup.wk(996459731)] : DBNull.Value;
											row[StringLookup.wk(996459769)] = rowr.Table.Columns.Contains(StringLookup.wk(996459769)) ? rowr[StringLookup.wk(996459769)] : DBNull.Value;

											reciboTable.Rows.Add(row);
											satProcess.IdRecibo++;
										}

										// Receipts after the first get their own master and
										// comprobante rows, cloned from the current last rows, so
										// each receipt's totals and UUID variant sit on a separate
										// row.
										if (q > 0)
										{
											// CloneRow copies the row at IdMaestra - 1 from the
											// book returned by one predicate and appends it to the
											// book returned by another. IdMaestra is then raised
											// so that IdMaestra - 1 indexes the copy.
											satProcess.BooksList.Find(PredicateCache.Shared.qq).DataContent.Rows.Add(CloneRow(satProcess.BooksList.Find(PredicateCache.Shared.qr).DataContent, satProcess.IdMaestra - 1));

											satProcess.IdMaestra++;

											// The comprobante row at IdComprobante - 1 is cloned
											// the same way. Its counter is raised only after the
											// detail rows are copied, because the filter uses the
											// old value and the id assignment uses the value
											// before the increment.
											satProcess.BooksList.Find(PredicateCache.Shared.qs).DataContent.Rows.Add(CloneRow(satProcess.BooksList.Find(PredicateCache.Shared.qt).DataContent, satProcess.IdComprobante - 1));

											// Detail rows matching the filter for the old
											// comprobante index are copied column by column into
											// new rows. On each appended row the id column is set
											// to IdComprobante, which at this point equals the
											// index of the comprobante copy.
											foreach (DataRow rowc in satProcess.BooksList.Find(PredicateCache.Shared.qu).DataContent.Select(string.Format(StringLookup.wk(996499085), satProcess.IdComprobante - 1)))
											{
												var hdr = satProcess.BooksList.Find(PredicateCache.Shared.qv).DataContent.NewRow();

												foreach (DataColumn col in satProcess.BooksList.Find(PredicateCache.Shared.qw).DataContent.Columns)
												{
													hdr[col.ColumnName] = rowc[col.ColumnName];
												}

												satProcess.BooksList.Find(PredicateCache.Shared.qx).DataContent.Rows.Add(hdr);
												satProcess.BooksList.Find(PredicateCache.Shared.qy).DataContent.Rows[satProcess.BooksList.Find(PredicateCache.Shared.qz).DataContent.Rows.Count - 1].BeginEdit();
												satProcess.BooksList.Find(PredicateCache.Shared.ra).DataContent.Rows[satProcess.BooksList.Find(PredicateCache.Shared.rb).DataContent.Rows.Count - 1][StringLookup.wk(996442011)] = satProcess.IdComprobante;
												satProcess.BooksList.Find(PredicateCache.Shared.rc).DataContent.Rows[satProcess.BooksList.Find(PredicateCache.Shared.rd).DataContent.Rows.Count - 1].EndEdit();
											}

											satProcess.IdComprobante++;

											// With IdComprobante raised, Rows[IdComprobante - 1]
											// is the comprobante copy. It is linked to the master
											// copy at IdMaestra - 1 and given the UUID formatted
											// with q.
											satProcess.BooksList.Find(PredicateCache.Shared.re).DataContent.Rows[satProcess.IdComprobante - 1].BeginEdit();
											satProcess.BooksList.Find(PredicateCache.Shared.rf).DataContent.Rows[satProcess.IdComprobante - 1][StringLookup.wk(996426572)] = satProcess.IdMaestra - 1;
											satProcess.BooksList.Find(PredicateCache.Shared.rg).DataContent.Rows[satProcess.IdComprobante - 1][StringLookup.wk(996441955)] = string.Format(StringLookup.wk(996499184), maestra_Info.uuid, q.ToString());
											satProcess.BooksList.Find(PredicateCache.Shared.rh).DataContent.Rows[satProcess.IdComprobante - 1].EndEdit();
										}

										// These edits hit the current master row: the original for
										// q = 0, the copy for q > 0. Worked case with two receipts
										// and both counters at 1 after BuildDataSATBooks: q = 0
										// edits master row 0 and comprobante row 0. Then q = 1
										// clones both, the counters become 2, and rows 1 receive
										// the second receipt's values.
										satProcess.BooksList.Find(PredicateCache.Shared.ri).DataContent.Rows[satProcess.IdMaestra - 1].BeginEdit();
										satProcess.BooksList.Find(PredicateCache.Shared.rj).DataContent.Rows[satProcess.IdMaestra - 1][StringLookup.wk(996474011)] = concepto;
										satProcess.BooksList.Find(PredicateCache.Shared.rk).DataContent.Rows[satProcess.IdMaestra - 1][StringLookup.wk(996471647)] = nominaComprobante.Conceptos[0].descripcion;
										satProcess.BooksList.Find(PredicateCache.Shared.rl).DataContent.Rows[satProcess.IdMaestra - 1][StringLookup.wk(996474738)] = fechainicialpago;
										satProcess.BooksList.Find(PredicateCache.Shared.rm).DataContent.Rows[satProcess.IdMaestra - 1][StringLookup.wk(996474157)] = desginacion;
										// Only copies get the UUID formatted with q; the first
										// receipt's row keeps the UUID it already had.
										if (q > 0)
											satProcess.BooksList.Find(PredicateCache.Shared.rn).DataContent.Rows[satProcess.IdMaestra - 1][StringLookup.wk(996441955)] = string.Format(StringLookup.wk(996499184), maestra_Info.uuid, q.ToString());
										satProcess.BooksList.Find(PredicateCache.Shared.ro).DataContent.Rows[satProcess.IdMaestra - 1][StringLookup.wk(996441858)] = totaldeducciones;
										satProcess.BooksList.Find(PredicateCache.Shared.rp).DataContent.Rows[satProcess.IdMaestra - 1][StringLookup.wk(996429560)] = totalpercepciones;
										satProcess.BooksList.Find(PredicateCache.Shared.rq).DataContent.Rows[satProcess.IdMaestra - 1][StringLookup.wk(996441877)] = totalnomina;
										satProcess.BooksList.Find(PredicateCache.Shared.rr).DataContent.Rows[satProcess.IdMaestra - 1].EndEdit();

										// The same three totals go onto the matching comprobante
										// row, so the master and comprobante rows carry equal
										// amounts.
										satProcess.BooksList.Find(PredicateCache.Shared.rs).DataContent.Rows[satProcess.IdComprobante - 1].BeginEdit();
										satProcess.BooksList.Find(PredicateCache.Shared.rt).DataContent.Rows[satProcess.IdComprobante - 1][StringLookup.wk(996441858)] = totaldeducciones;
										satProcess.BooksList.Find(PredicateCache.Shared.ru).DataContent.Rows[satProcess.IdComprobante - 1][StringLookup.wk(996429560)] = totalpercepciones;
										satProcess.BooksList.Find(PredicateCache.Shared.rv).DataContent.Rows[satProcess.IdComprobante - 1][StringLookup.wk(996441877)] = totalnomina;
										satProcess.BooksList.Find(PredicateCache.Shared.rx).DataContent.Rows[satProcess.IdComprobante - 1].EndEdit();

										q++;
									}
								}
							}

							// Reached only when nothing above threw. The UUID added here is what
							// makes the pass call InsertBooksSAT.
							xmlsNames.Add(currentUuid);

							CLS_AdditionalComponentsBAL bookAdiicionalBAL = new CLS_AdditionalComponentsBAL();

							// FillAdditionalBooks receives the client, supplier, employee and
							// product book fields by ref. Any exception it throws is swallowed, so
							// a failure there does not mark the file as failed.
							try
							{
								bookAdiicionalBAL.FillAdditionalBooks(maestra_Info.Origen, file,
																	  ref clientsBook, ref suppliersBook,
																	  ref employeesBook, ref productsBook,
																	  ref supplierProductsBook, ref employeeProductsBook);
							}
							catch (Exception)
							{
							}
						}
						else
						{
							throw new Exception("El archivo XML no es válido");
						}
					}
					catch (Exception ex)
					{
						// The exception text is limited to 100 characters by StringLimit and
						// passed through sqlEscape before becoming mensaje, the value the cleanup
						// step reports.
						mensaje = LORVAVEX.PROCNASA.Funciones.sqlEscape(LORVAVEX.PROCNASA.Funciones.StringLimit(ex.Message, 100, StringLookup.wk(996499131)));

						// The failed file is listed under currentUuid as it stood at the failure.
						// That is the path-derived name unless parsing had already replaced it.
						xmlsAcuseNames.Add(currentUuid);
					}
					finally
					{
						// result is true for every outcome except a missing file, so this branch
						// covers success, duplicates and all other errors.
						if (result)
						{
							// The destination folder is formatted from FolderFacturasEmitidas and
							// created when absent. CreateDirectory also builds any missing parent
							// folders.
							var vl_dirDestino = string.Format(StringLookup.wk(996499121), generalConfig.FolderFacturasEmitidas);

							if (!Directory.Exists(vl_dirDestino))
							{
								Directory.CreateDirectory(vl_dirDestino);
							}

							// Any file already at fileDTE is deleted first because File.Move
							// throws when the destination exists.
							var fileDTE = Path.Combine(vl_dirDestino, string.Format(StringLookup.wk(996421103), currentUuid));

							if (File.Exists(fileDTE))
							{
								File.Delete(fileDTE);
							}

							// Success and the duplicate message leave the source file where it is,
							// since conservarArchivos is true. Any other error moves the file to
							// fileDTE.
							if (string.IsNullOrEmpty(mensaje) || mensaje == StringLookup.wk(996499151))
							{
								if (!conservarArchivos && File.Exists(file))
								{
									File.Delete(file);
								}
							}
							else if (File.Exists(file))
							{
								// An exception from the move or the deletes above escapes the
								// per-file handler and ends the whole import through the outer
								// catch, skipping the log row.
								File.Move(file, fileDTE);
							}

							// Only real errors get the destination path added through the format
							// lookup. The duplicate message is kept unchanged so the equality test
							// below still recognises it.
							if (!string.IsNullOrEmpty(mensaje) && mensaje != StringLookup.wk(996499151))
							{
								mensaje = string.Format(StringLookup.wk(996499029), mensaje, fileDTE);
							}

							// Success produces no UpdateProcessCfdi call. Duplicates pass true and
							// other errors pass false.
							if (!string.IsNullOrEmpty(mensaje))
							{
								UpdateProcessCfdi(mensaje == StringLookup.wk(996499151), mensaje, currentUuid);
							}
						}
						else
						{
							// A missing file is reported with false and the unformatted message.
							UpdateProcessCfdi(false, mensaje, currentUuid);
						}

						// A log row is added for the file whether it succeeded or failed, with
						// IdBitacora as its id and the counter raised afterwards.
						var rowBitacora = satProcess.BooksList.Find(PredicateCache.Shared.ry).DataContent.NewRow();
						rowBitacora[StringLookup.wk(996442011)] = satProcess.IdBitacora;
						// Only a successful file links to a master row, using IdMaestra - 1. After
						// a receipt loop that is the last copy made.
						if (string.IsNullOrEmpty(mensaje))
						{
							rowBitacora[StringLookup.wk(996426572)] = satProcess.IdMaestra - 1;
						}
						rowBitacora[StringLookup.wk(996471803)] = satProcess.Cve_Bitacora;
						rowBitacora[StringLookup.wk(996471788)] = DateTime.Now.ToString(StringLookup.wk(996439066));
						rowBitacora[StringLookup.wk(996471709)] = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales;
						rowBitacora[StringLookup.wk(996471695)] = 0;
						rowBitacora[StringLookup.wk(996471741)] = 0;
						rowBitacora[StringLookup.wk(996471726)] = 1;
						rowBitacora[StringLookup.wk(996426748)] = string.Format(StringLookup.wk(996421103), currentUuid);
						rowBitacora[StringLookup.wk(996426685)] = DateTime.Now.ToString(StringLookup.wk(996439066));
						rowBitacora[StringLookup.wk(996426643)] = file;
						// When maestra_Info is null, because the XML was invalid, the log row gets
						// an empty XML and the default origin lookup, just as it does when Origen
						// is empty.
						if (maestra_Info != null)
						{
							rowBitacora[StringLookup.wk(996426519)] = string.IsNullOrEmpty(maestra_Info.XML) ? string.Empty : maestra_Info.XML;
							rowBitacora[StringLookup.wk(996426616)] = string.IsNullOrEmpty(maestra_Info.Origen) ? StringLookup.wk(996421048) : maestra_Info.Origen;
						}
						else
						{
							rowBitacora[StringLookup.wk(996426519)] = string.Empty;
							rowBitacora[StringLookup.wk(996426616)] = StringLookup.wk(996421048);
						}
						rowBitacora[StringLookup.wk(996429017)] = DateTime.Now.ToString(StringLookup.wk(996439066));
						rowBitacora[StringLookup.wk(996426702)] = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login;
						rowBitacora[StringLookup.wk(996426557)] = StringLookup.wk(996421030);
						satProcess.BooksList.Find(PredicateCache.Shared.rz).DataContent.Rows.Add(rowBitacora);
						satProcess.IdBitacora++;
					}
				}

				// InsertBooksSAT runs only when some file in this pass succeeded. A non-empty
				// return is kept in the errorMessage field for the final block, and msm is
				// cleared.
				msm = xmlsNames.Count > 0 ? satProcess.InsertBooksSAT() : string.Empty;
				if (!string.IsNullOrEmpty(msm))
				{
					errorMessage = msm;
					msm = string.Empty;
				}

				#region Actualiza Libros Adicionales
				// Each additional book is updated only when its import flag is on, the book is not
				// null and it has header rows. Any exception from these updates is swallowed and
				// never reaches errorMessage.
				try
				{
					if (importClient && clientsBook != null && clientsBook.HeaderTable.Rows.Count > 0)
					{
						clientsBook.Update();
					}
					if (importSupplier && suppliersBook != null && suppliersBook.HeaderTable.Rows.Count > 0)
					{
						suppliersBook.Update();
					}
					if (importEmployee && employeesBook != null && employeesBook.HeaderTable.Rows.Count > 0)
					{
						employeesBook.Update();
					}
					if (importProduct && productsBook != null && productsBook.HeaderTable.Rows.Count > 0)
					{
						productsBook.Update();
					}
					if (importSupplierProduct && supplierProductsBook != null && supplierProductsBook.HeaderTable.Rows.Count > 0)
					{
						supplierProductsBook.Update();
					}
					if (importEmployeeConcept && employeeProductsBook != null && employeeProductsBook.HeaderTable.Rows.Count > 0)
					{
						employeeProductsBook.Update();
					}
				}
				catch
				{ }
				#endregion

				// The process table's first row supplies importFinished and downloadFinished. A
				// null or empty table leaves both fields unchanged.
				var paramTable = GetProcessTable();

				if (paramTable != null && paramTable.Rows.Count > 0)
				{
					importFinished = Convert.ToBoolean(paramTable.Rows[0][StringLookup.wk(996498445)]);
					downloadFinished = Convert.ToBoolean(paramTable.Rows[0][StringLookup.wk(996498486)]);
				}

				// syncItems is 0 at this point, so the pass ends with a 10000 ms sleep on the
				// calling thread.
				if (syncItems == 0)
				{
					Thread.Sleep(10000);
				}
			}
			while (msm != string.Empty);
		}
		catch (Exception ex)
		{
			// Exceptions that escape the per-file handling are formatted into errorMessage,
			// replacing any message InsertBooksSAT left there. This includes exceptions thrown
			// from its cleanup step.
			errorMessage = string.Format(StringLookup.wk(996499049), ex.Message);
		}
		finally
		{
			// A non-empty errorMessage is attached to the process. UpdateImportProcess then runs
			// whether or not an error was recorded, with process type Invoice.
			if (!string.IsNullOrEmpty(errorMessage))
			{
				CLS_SATProcess_DAL.AddMssgToProcess(processId, errorMessage);
			}
			UpdateImportProcess(processId, (int)xmlT, string.Empty);
		}
	}
}
