/*
 * Loads the stored XML of each voucher named by a UUIDCFD input column and deserializes it into
 * the cfdv3_3 Comprobante model. It then links each taxed concepto to a detail row of the
 * Comprobante_EMITIDO book and writes the concepto's traslados (Tipo E) and retenciones (Tipo D)
 * into the table of the Comprobante_ImpuestosPorProducto book. There are two write paths. In one,
 * rows are built in a schema DataTable, numbered from the book folio and sent through SqlBulkCopy
 * inside a transaction. In the other, SQL text is gathered in StringBuilders and sent in blocks
 * through EjecutarQueryBulkImpuestos_D_MIMO; in the unbuffered overload and
 * ImpuestosDeLosProductosBradevik it also carries voucher-level taxes and Nomina12 percepciones
 * and otros pagos. The Guarda methods report through CallBack events (StartDoWork, BarStatus,
 * BarCount, then End or Cancel, then Finally), and the query methods return UUID listings filtered
 * by period, date range, origin or UUID text.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using System.Data.SqlClient;
using System.Xml;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.PROCNASA;
using LORVAVEX.PROCNASA.BackgroundTask;
using LORVAVEX.PROCNASA.BusinessLayer;
using LORVAVEX.PROCNASA.DataAccess;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using System.Linq;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
	/// <summary>
	/// Derives from CLS_ImpuestoProducto_DAL and overrides BookName, so every header-table lookup,
	/// book record and folio call made here resolves to the Comprobante_ImpuestosPorProducto book.
	/// State is limited to the connection string, the callback and one header table name resolved
	/// at construction.
	/// </summary>
	public class CLS_ImpuestoProductoDAL : CLS_ImpuestoProducto_DAL
	{
        /// <summary>
        /// Used only by the constructor to resolve BookTableName. Each method below creates its own
        /// local CLS_MAESTRA with ConnectionString assigned, and inside those methods that local
        /// hides this field.
        /// </summary>
        LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MAESTRA;
        /// <summary>
        /// Header table name of this book, resolved once at construction. Only UpdateIdDetalle
        /// reads it, as the target of its UPDATE. The other methods resolve the same name again
        /// through a local CLS_MAESTRA.
        /// </summary>
        string BookTableName;
        /// <summary>
        /// Backing store for ConnectionString. It stays null unless GLOBAL.CONFIG supplies a
        /// non-empty system connection string or a caller assigns the property.
        /// </summary>
        string ConnString;
        /// <summary>
        /// Progress sink for the four Guarda methods. Each fires events on it at the start, per
        /// row, at the end and in its finally block, and each catch block reads CancellationPending
        /// from it, so it must be assigned before any of them is called.
        /// ImpuestosDeLosProductosBradevik takes its own callback argument instead.
        /// </summary>
        public CLS_BackgroundCallBack CallBack;

        /// <summary>
        /// Takes the system connection string from GLOBAL.CONFIG only when the config object exists
        /// and the string is non-empty; otherwise ConnectionString is left for the caller to set.
        /// The header table name is then resolved once, for UpdateIdDetalle.
        /// </summary>
        public CLS_ImpuestoProductoDAL()
		{
            if (GLOBAL.CONFIG != null && !string.IsNullOrEmpty(GLOBAL.CONFIG.SystemConnectionString))
            {
                this.ConnectionString = GLOBAL.CONFIG.SystemConnectionString;
            }
            
			this.MAESTRA = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
			this.BookTableName = this.MAESTRA.GetHeaderTableName(this.BookName);
		}
		/// <summary>
		/// The enum member name is the book key for header-table lookups, CLS_Book.GetBook, the
		/// table schema, the folio calls and the text passed to EjecutarQueryBulkImpuestos_D_MIMO.
		/// Changing it moves every write of this class to another book.
		/// </summary>
		public override string BookName
		{
			get
			{
				return Enumerators.CLS_Enumerators.CLS_Names_Enums.BookNamesEnum.Comprobante_ImpuestosPorProducto.ToString();
			}
		}
		/// <summary>
		/// Read at every call rather than captured. A value assigned after construction therefore
		/// applies to the next query, bulk copy or local CLS_MAESTRA a method creates.
		/// </summary>
		public string ConnectionString
		{
			get
			{
				return this.ConnString;
			}
			set
			{
				this.ConnString = value;
			}
		}

		/// <summary>
		/// Doubles each single quote so a value can sit inside a quoted literal of the SQL text
		/// this class formats: it's becomes it''s. Null comes back as null, which string.Format
		/// renders as an empty string, so a null NoIdentificacion is compared against an empty
		/// literal.
		/// </summary>
		private static string EscapeSql(string value)
		{
			return value == null ? null : value.Replace("'", "''");
		}

		/// <summary>
		/// Writes product taxes in buffered DataTable batches. For each input row it loads the
		/// voucher XML by UUID, finds each taxed concepto's detail row by exact values, and reads
		/// the taxes already stored for that detail through getImpuestos. It adds a row only for a
		/// traslado or retención not found among those stored taxes. Rows are numbered from the
		/// book folio and flushed through InsertBulkImpuestosProductos after every buffer counted
		/// rows, with one more flush after the loop.
		/// </summary>
		public void GuardaImpuestosDeLosProductos(DataTable dt, int buffer)
		{
			try
			{
				// Fired before any database work so the listener can prepare its progress display.
				// Each exit path then fires End or Cancel, followed by Finally.
				CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "StartDoWork" });

				// A local instance carrying this object's connection string. The header table name
				// it yields is the destination of every bulk copy in this method.
				LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MAESTRA = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
				MAESTRA.ConnectionString = ConnectionString;
				string headerTableName = MAESTRA.GetHeaderTableName(this.BookName);
				BusinessLayer.CLS_gMaestraSAT_BAL gMaestraSAT_BAL;
				DataLayer.CLS_gMaestraSAT_DAL gMaestraSAT_DAL;
				LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book BOOK;
				DataTable tabla_impuestosProducto;
				// maxRows fixes the flush size. rows counts input rows since the last flush,
				// LastIdInserted is the folio base, and j is the number of rows added to the
				// current batch. All of them are assigned inside the guard below, the only place
				// they are read.
				int LastIdInserted, rows, maxRows = buffer;
				int i;
				DataRow row_impuestosProducto;

				// Nothing is processed unless the table has rows and a UUIDCFD column, and End is
				// still fired in that case. An IdBitComprobante column is also read for each row;
				// if it is absent, the indexer throws and the run ends through the catch block
				// with that message.
				if (dt != null && dt.Rows.Count > 0 && dt.Columns.Contains("UUIDCFD"))
				{
					// Starts at 1 so the flush test sees the buffer-th row. With buffer 3, the row
					// at i=0 is checked with rows 1, i=1 with 2 and i=2 with 3, which flushes.
					// rows is then reset to 0 and raised to 1, so the next flush follows i=5. A
					// buffer of 0 or below never matches, and everything waits for the last-row
					// test or the flush after the loop.
					rows = 1;
					// Header and detail table names of the Comprobante_EMITIDO book. Both are
					// formatted into the scalar lookup that finds a concepto's detail row id.
					string hTN = MAESTRA.GetHeaderTableName(Enumerators.CLS_Enumerators.CLS_Names_Enums.BookNamesEnum.Comprobante_EMITIDO.ToString());
					string cTN = MAESTRA.GetDetailTableName(Enumerators.CLS_Enumerators.CLS_Names_Enums.BookNamesEnum.Comprobante_EMITIDO.ToString());
					gMaestraSAT_BAL = new BusinessLayer.CLS_gMaestraSAT_BAL();
					gMaestraSAT_DAL = new DataLayer.CLS_gMaestraSAT_DAL();
					BOOK = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book();
					// Book record whose Id is stamped into IdBook of every new tax row.
					CLS_BookInfo bookInfo = BOOK.GetBook(this.BookName);
					// Empty table with the destination's columns. New rows are added to it, and it
					// is replaced by a fresh copy after each flush inside the loop.
					tabla_impuestosProducto = gMaestraSAT_BAL.GetTableSchema(this.BookName, "TableImpuestosProductos");
					// Folio of this book, read as the base of IdMovimiento. New rows get
					// LastIdInserted + j, so a folio of 1200 gives the first three rows of a batch
					// 1200, 1201 and 1202.
					LastIdInserted = gMaestraSAT_DAL.GetFolioOnly(this.BookName);
					// Counts rows added since the last flush. It is the IdMovimiento offset and,
					// at flush time, the count passed to GetFolio.
					int j = 0;
					for (i = 0; i < dt.Rows.Count; i++)
					{
						row_impuestosProducto = dt.Rows[i];
						// Trimmed before it is escaped into the WHERE literal, so padding in the
						// source column does not prevent the match.
						string UUID = row_impuestosProducto["UUIDCFD"].ToString().Trim();

						int intIdBitComprobante = Convert.ToInt32(row_impuestosProducto["IdBitComprobante"]);

						// Obtenemos el XML
						string xmlSource, xmlString = string.Empty;
						// Fetches the voucher's stored XML from the BitCfdi table by UUID.
						// Convert.ToString turns an absent row or a database null into an empty
						// string, so such a row is skipped below without any BarStatus or BarCount
						// event.
						xmlSource = Convert.ToString(SqlHelper.ExecuteScalar(string.Format("SELECT {0} FROM {1} WHERE {2}='{3}'",
							Enumerators.CLS_Enumerators.CLS_CFD33.BitXml.ToString(),
							Enumerators.CLS_Enumerators.CLS_Names_Enums.TablesEnum.BitCfdi.ToString(),
							Enumerators.CLS_Enumerators.CLS_CFD33.UUID.ToString(),
							EscapeSql(UUID)), ConnectionString));
						xmlString = string.Empty;
						if (xmlSource != null)
							xmlString = xmlSource.ToString().Trim();

						if (!string.IsNullOrEmpty(xmlString))
						{
							// XML del Comprobante
							Satelites.Zalrevik.Core.EntityObjects.cfdv3_3.Comprobante Comprobante = Satelites.Zalrevik.Core.EntityObjects.cfdv3_3.Comprobante.Deserialize(xmlString);
							// A null deserialization result skips the row in the same way. Only
							// rows that deserialize are counted toward the flush size and reported
							// to the listener.
							if (Comprobante != null)
							{
								// Vouchers without conceptos still count as a row and get progress
								// events, but they never reach the flush test, which sits inside
								// this block.
								if (Comprobante.Conceptos != null && Comprobante.Conceptos.Count > 0)
								{
									DataRow newrow;
									foreach (Zalrevik.Core.EntityObjects.cfdv3_3.ComprobanteConcepto comprobanteConcepto in Comprobante.Conceptos)
									{
										// Holds the detail row id found for this concepto. Later
										// reassignments use the same property name and type, so
										// they share this anonymous type and can be captured by
										// the Find predicates below.
										var info = new { ConceptoId = 0 };
										if (comprobanteConcepto.Impuestos != null && (comprobanteConcepto.Impuestos.Traslados != null || comprobanteConcepto.Impuestos.Retenciones != null))
										{
											// Runs only when one of the two tax lists has entries.
											// The lookup that follows matches the detail row on
											// voucher id, NoIdentificacion, Descripcion, Cantidad
											// and Importe exactly as the XML carries them. A
											// detail row whose stored values differ in any of
											// these leaves the concepto without an id, and its
											// taxes are not written.
											if (comprobanteConcepto.Impuestos.Traslados.Count > 0 || comprobanteConcepto.Impuestos.Retenciones.Count > 0)
											{var obj = SqlHelper.ExecuteScalar(string.Format("SELECT {0} FROM {1} WHERE {2}='{3}' and {4}='{5}' and {6}='{7}' and {8}='{9}' and {10}='{11}'",
													cTN,
													hTN,
													Enumerators.CLS_Enumerators.CLS_CFD33.IdBitComprobante.ToString(),
													intIdBitComprobante,
													Enumerators.CLS_Enumerators.CLS_gMaestraSAT.NoIdentificacio.ToString(),
													EscapeSql(comprobanteConcepto.NoIdentificacion),
													Enumerators.CLS_Enumerators.CLS_gMaestraSAT.Descripcion.ToString(),
													EscapeSql(comprobanteConcepto.Descripcion),
													Enumerators.CLS_Enumerators.CLS_gMaestraSAT.Cantidad.ToString(),
													comprobanteConcepto.Cantidad,
													Enumerators.CLS_Enumerators.CLS_gMaestraSAT.Importe.ToString(),
													comprobanteConcepto.Importe), ConnectionString);
												// Reset to 0 first, then replaced only when the
												// scalar lookup returned a value. A 0 id means the
												// concepto is skipped.
												info = new { ConceptoId = 0 };
												if (obj != null)
													info = new { ConceptoId = Convert.ToInt32(obj) };
												if (info.ConceptoId > 0)
												{
													var listconcepto = new List<CLS_ImpuestoProductoInfo>();
													// The list holds the tax rows already stored for
													// this detail id, read through getImpuestos. The
													// empty list created on the line above is discarded.
													listconcepto = getImpuestos(info.ConceptoId);

													//recorremos los traslado del XML
													if (comprobanteConcepto.Impuestos.Traslados != null && comprobanteConcepto.Impuestos.Traslados.Count > 0)
													{
														foreach (var ite in comprobanteConcepto.Impuestos.Traslados)
														{
															// Pairs the XML tax item with the current id so the
															// Find predicate reads both from one captured value.
															var traslado = new { ite_t = ite, info_t = info };
															// A stored tax counts as the same when detail id and
															// TasaOCuota are equal and Impuesto, Tipo and
															// TipoFactor compare equal ignoring case. Decimal
															// equality ignores trailing zeros, so a stored
															// 0.160000 matches an XML rate of 0.16, and Impuesto
															// text that differs only in letter case still
															// matches.
															var buscarimpuesto = listconcepto.Find(et =>
																et.IdDetalle == traslado.info_t.ConceptoId &&
																string.Compare(et.Impuesto, traslado.ite_t.Impuesto.ToString(), true) == 0 &&
																et.TasaOCuota == traslado.ite_t.TasaOCuota &&
																string.Compare(et.Tipo, Enumerators.CLS_Enumerators.CLS_Nomina12.E.ToString(), true) == 0 &&
																string.Compare(et.TipoFactor, traslado.ite_t.TipoFactor.ToString(), true) == 0);
															// No stored match: a new row is built with the
															// bookkeeping columns and the tax values, numbered
															// from the folio and added to the batch table.
															if (buscarimpuesto == null)
															{
																newrow = tabla_impuestosProducto.NewRow();
																newrow[Enumerators.CLS_Enumerators.CLS_gMaestra.IdBook.ToString()] = bookInfo.Id;
																// FechaMod is written as yyyyMMdd text taken from
																// the machine clock at the moment each row is built.
																newrow[Enumerators.CLS_Enumerators.CLS_gMaestra.FechaMod.ToString()] = DateTime.Now.ToString("yyyyMMdd");
																// Usuario comes from GLOBAL.gUsuario, so a signed-in
																// user object must exist before this method runs.
																newrow[Enumerators.CLS_Enumerators.CLS_gMaestra.Usuario.ToString()] = GLOBAL.gUsuario.Iniciales;
																newrow[Enumerators.CLS_Enumerators.CLS_gMaestra.NB.ToString()] = 0;
																newrow[Enumerators.CLS_Enumerators.CLS_gMaestra.UEN.ToString()] = 0;
																newrow[Enumerators.CLS_Enumerators.CLS_gMaestra.Estado.ToString()] = 1;

																// Offsetting by j keeps numbers contiguous within a
																// batch, because j grows only when a row is actually
																// added.
																newrow[Enumerators.CLS_Enumerators.CLS_gMaestra.IdMovimiento.ToString()] = LastIdInserted + j;

																// Base and Importe of the XML item go into
																// CFD_Importe_Base and CFD_Importe_Total, and
																// IdBitComprobanteDet links the row to the detail
																// row found above.
																newrow[Enumerators.CLS_Enumerators.CLS_CFD33.CFD_Importe_Base.ToString()] = traslado.ite_t.Base;
																newrow[Enumerators.CLS_Enumerators.CLS_CFD33.IdBitComprobanteDet.ToString()] = traslado.info_t.ConceptoId;
																newrow[Enumerators.CLS_Enumerators.CLS_CFD33.CFD_Importe_Total.ToString()] = traslado.ite_t.Importe;
																newrow[Enumerators.CLS_Enumerators.CLS_gMaestraSAT.Impuesto.ToString()] = traslado.ite_t.Impuesto.ToString();
																newrow[Enumerators.CLS_Enumerators.CLS_gMaestraSAT.TasaOCuota.ToString()] = traslado.ite_t.TasaOCuota;
																// Traslado rows carry the E marker in Tipo, the same
																// value the Find predicate above compares against.
																// Retención rows use D.
																newrow[Enumerators.CLS_Enumerators.CLS_CFD33.Tipo.ToString()] = Enumerators.CLS_Enumerators.CLS_Nomina12.E.ToString();
																newrow[Enumerators.CLS_Enumerators.CLS_gMaestraSAT.TipoFactor.ToString()] = traslado.ite_t.TipoFactor.ToString();
																tabla_impuestosProducto.Rows.Add(newrow);
																j++;
															}
															else
															{
																// A matching stored tax adds no row; instead the XML
																// amount is added to the Importe of that in-memory
																// entry.
																buscarimpuesto.Importe += traslado.ite_t.Importe;
															}
														}
													}


													// Retenciones follow the same path as traslados but
													// are matched and written with the D marker in Tipo.
													// A traslado and a retención of the same tax and
													// rate are therefore kept apart.
													if (comprobanteConcepto.Impuestos.Retenciones != null && comprobanteConcepto.Impuestos.Retenciones.Count > 0)
													{
														foreach (var ite in comprobanteConcepto.Impuestos.Retenciones)
														{
															var retencion = new { ite_t = ite, info_t = info };
															var buscarimpuesto = listconcepto.Find(et =>
																et.IdDetalle == retencion.info_t.ConceptoId &&
																string.Compare(et.Impuesto, retencion.ite_t.Impuesto.ToString(), true) == 0 &&
																et.TasaOCuota == retencion.ite_t.TasaOCuota &&
																string.Compare(et.Tipo, Enumerators.CLS_Enumerators.CLS_Nomina12.D.ToString(), true) == 0 &&
																string.Compare(et.TipoFactor, retencion.ite_t.TipoFactor.ToString(), true) == 0);

															if (buscarimpuesto == null)
															{
																newrow = tabla_impuestosProducto.NewRow();
																newrow[Enumerators.CLS_Enumerators.CLS_gMaestra.IdBook.ToString()] = bookInfo.Id;
																newrow[Enumerators.CLS_Enumerators.CLS_gMaestra.FechaMod.ToString()] = DateTime.Now.ToString("yyyyMMdd");
																newrow[Enumerators.CLS_Enumerators.CLS_gMaestra.Usuario.ToString()] = GLOBAL.gUsuario.Iniciales;
																newrow[Enumerators.CLS_Enumerators.CLS_gMaestra.NB.ToString()] = 0;
																newrow[Enumerators.CLS_Enumerators.CLS_gMaestra.UEN.ToString()] = 0;
																newrow[Enumerators.CLS_Enumerators.CLS_gMaestra.Estado.ToString()] = 1;

																newrow[Enumerators.CLS_Enumerators.CLS_gMaestra.IdMovimiento.ToString()] = LastIdInserted + j;

																newrow[Enumerators.CLS_Enumerators.CLS_CFD33.CFD_Importe_Base.ToString()] = retencion.ite_t.Base;
																newrow[Enumerators.CLS_Enumerators.CLS_CFD33.IdBitComprobanteDet.ToString()] = retencion.info_t.ConceptoId;
																newrow[Enumerators.CLS_Enumerators.CLS_CFD33.CFD_Importe_Total.ToString()] = retencion.ite_t.Importe;
																newrow[Enumerators.CLS_Enumerators.CLS_gMaestraSAT.Impuesto.ToString()] = retencion.ite_t.Impuesto.ToString();
																newrow[Enumerators.CLS_Enumerators.CLS_gMaestraSAT.TasaOCuota.ToString()] = retencion.ite_t.TasaOCuota;
																newrow[Enumerators.CLS_Enumerators.CLS_CFD33.Tipo.ToString()] = Enumerators.CLS_Enumerators.CLS_Nomina12.D.ToString();
																newrow[Enumerators.CLS_Enumerators.CLS_gMaestraSAT.TipoFactor.ToString()] = retencion.ite_t.TipoFactor.ToString();

																tabla_impuestosProducto.Rows.Add(newrow);
																j++;
															}
															else
															{
																buscarimpuesto.Importe += retencion.ite_t.Importe;
															}
														}
													}
												}
											}
										}
									}

									#region
									// Flushes when the counted rows reach the buffer or when this
									// is the last input row. The test sits inside the conceptos
									// block, so if the last row has no XML or no conceptos, its
									// leftover batch is written by the check after the loop
									// instead.
									if (rows == maxRows || dt.Rows.Count == (i + 1))
									{
										// The batch size j is passed to GetFolio, and the folio is
										// then read again, so the next batch numbers its rows from
										// the value GetFolioOnly returns after that call. The
										// order matters because rows added after the flush take
										// LastIdInserted + j.
										LastIdInserted = j;
										gMaestraSAT_DAL.GetFolio(this.BookName, LastIdInserted);
										LastIdInserted = gMaestraSAT_DAL.GetFolioOnly(this.BookName);

										CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "DoWork", MssgGral = "Actualizando datos de la BD. ", MssgDet = string.Format("Espere un momento...\r\n") });
										// Writes the batch in one transaction through SqlBulkCopy.
										// A failure propagates to the catch block below, which
										// ends the run.
										InsertBulkImpuestosProductos(tabla_impuestosProducto, headerTableName);
										// A fresh schema table replaces the one
										// InsertBulkImpuestosProductos has just cleared, so the
										// next batch starts in an empty table.
										tabla_impuestosProducto = gMaestraSAT_BAL.GetTableSchema(this.BookName, "TableImpuestosProductos");

										// j restarts the IdMovimiento offset. rows is set to 0 and
										// the increment below makes it 1, so the next flush comes
										// after another buffer counted rows.
										j = 0;
										rows = 0;
									}
									#endregion
								}
								rows++;
								// BarStatus passes the input row itself and BarCount its index,
								// once per counted row.
								CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "BarStatus", BoolValue = true, Obj = row_impuestosProducto });
								CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "BarCount", IntValue = i });
							}
						}
					}
					// Writes rows left over since the last flush. GetFolio receives the size of
					// this final batch, and the folio is not read again because nothing else is
					// numbered afterwards.
					if (tabla_impuestosProducto.Rows.Count > 0)
					{
						LastIdInserted = j;
						gMaestraSAT_DAL.GetFolio(this.BookName, LastIdInserted);
						InsertBulkImpuestosProductos(tabla_impuestosProducto, headerTableName);
					}
				}

				// Reached only when the loop completes. A failure goes to the catch block, which
				// sends Cancel or an End carrying the message, and the finally block sends Finally
				// in both cases.
				CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "End" });

				return;
			}
			catch (Exception _ex)
			{
				// The exception message is written to a text file under the class name before the
				// listener is told.
				CLS_FileAccess.WriteTextFile("CLS_ImpuestoProductoDAL", _ex.Message);
				// When CallBack reports a pending cancellation the listener gets Cancel; otherwise
				// it gets End with the message in StrValue.
				if (CallBack.CancellationPending)
				{
					CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "Cancel" });
				}
				else
				{
					CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "End", StrValue = string.Format("{0}", _ex.Message) });
				}
				return;
			}
			finally
			{
				CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "Finally" });
			}
		}

        /// <summary>
        /// Reads the tax rows already stored in this book's header table for one detail id and maps
        /// each to a CLS_ImpuestoProductoInfo. Returns an empty list, not null, when nothing is
        /// stored. A database null in any converted numeric column makes Convert throw, and any
        /// failure is rethrown as a new exception carrying only its message.
        /// </summary>
        public List<CLS_ImpuestoProductoInfo> getImpuestos(int idDet)
        {
            try
            {
                LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MAESTRA = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
                MAESTRA.ConnectionString = ConnectionString;
                string headerTableName = MAESTRA.GetHeaderTableName(this.BookName);

                // Formatted with the header table, the IdMovimiento and IdBitComprobanteDet column
                // names and idDet, and run against ConnectionString.
                DataTable dtresult = SqlHelper.ExecuteDatatable(string.Format(StringLookup.wk(996604772),
                    headerTableName,
                    Enumerators.CLS_Enumerators.CLS_gMaestra.IdMovimiento.ToString(),
                    Enumerators.CLS_Enumerators.CLS_CFD33.IdBitComprobanteDet.ToString(),
                    idDet), ConnectionString);

                var query = new List<CLS_ImpuestoProductoInfo>();

                if (dtresult != null && dtresult.Rows.Count > 0)
                {
                    foreach (DataRow dr in dtresult.Rows)
                    {
                        // Columns are converted one at a time. Impuesto, Tipo and TipoFactor stay
                        // text so the writers can compare them ignoring case.
                        var queryrow = new CLS_ImpuestoProductoInfo()
                        {
                            Id = Convert.ToInt32(dr[Enumerators.CLS_Enumerators.CLS_gMaestra.IdMovimiento.ToString()]),
                            IdDetalle = Convert.ToInt32(dr[Enumerators.CLS_Enumerators.CLS_CFD33.IdBitComprobanteDet.ToString()]),
                            Importe = Convert.ToDecimal(dr[Enumerators.CLS_Enumerators.CLS_CFD33.CFD_Importe_Total.ToString()]),
                            Impuesto = dr[Enumerators.CLS_Enumerators.CLS_gMaestraSAT.Impuesto.ToString()].ToString(),
                            TasaOCuota = Convert.ToDecimal(dr[Enumerators.CLS_Enumerators.CLS_gMaestraSAT.TasaOCuota.ToString()]),
                            Tipo = dr[Enumerators.CLS_Enumerators.CLS_CFD33.Tipo.ToString()].ToString(),
                            TipoFactor = dr[Enumerators.CLS_Enumerators.CLS_gMaestraSAT.TipoFactor.ToString()].ToString()
                        };

                        query.Add(queryrow);
                    }

                    return query;
                }

                return query;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Error al obtener impuestos. \r\n{0}", ex.Message));
            }
        }

        
        /// <summary>
        /// Writes product taxes as SQL text, pairing conceptos with the issued voucher's detail
        /// rows by position instead of by value. For each voucher it repoints one shared document
        /// object and walks the taxed conceptos alongside Book.dtDet. It merges repeated taxes
        /// within one concepto and appends one text block per merged tax. The batch is sent through
        /// EjecutarQueryBulkImpuestos_D_MIMO every buffer counted rows and once more after the
        /// loop.
        /// </summary>
        public void GuardaImpuestosDeLosProductosMismoDetalle(DataTable dt, int buffer)
        {
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "StartDoWork" });

                LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MAESTRA = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
                MAESTRA.ConnectionString = ConnectionString;
                string headerTableName = MAESTRA.GetHeaderTableName(this.BookName);                

                // Same guard as the buffered overload. Without rows or a UUIDCFD column, only
                // StartDoWork, End and Finally are sent.
                if (dt != null && dt.Rows.Count > 0 && dt.Columns.Contains("UUIDCFD"))
                {                    
                    // j counts rows since the last flush, and sw collects the statement text of
                    // the current batch.
                    int j = 0;
                    var sw = new StringBuilder();                    

                    // Header table of the Comprobante_EMITIDO book, used below to read each
                    // voucher's id.
                    string headerTable = MAESTRA.GetHeaderTableName(Enumerators.CLS_Enumerators.CLS_Names_Enums.BookNamesEnum.Comprobante_EMITIDO.ToString());

                    LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book BOOK = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book();            
                    // One document object for the Comprobante_EMITIDO book, created once before
                    // the loop and reused for every voucher.
                    LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document Book = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(BOOK.GetBook(Enumerators.CLS_Enumerators.CLS_Names_Enums.BookNamesEnum.Comprobante_EMITIDO.ToString()));

                    for (int i = 0; i < dt.Rows.Count; i++)
                    {
                        var row = dt.Rows[i];

                        // Obtenciones de UUID
                        string UUID = row["UUIDCFD"].ToString().Trim();

                        // Obtenemos Id de Bitacora
                        int intIdBitComprobante = Convert.ToInt32(row[Enumerators.CLS_Enumerators.CLS_CFD33.IdBitComprobante.ToString()]);

                        // Obtenemos el XML
                        string xmlSource;
                        string xmlString = string.Empty;
                        // Same UUID lookup as the buffered overload. An empty or null BitXml
                        // leaves the row unprocessed and unreported.
                        xmlSource = Convert.ToString(SqlHelper.ExecuteScalar(string.Format("SELECT {0} FROM {1} WHERE {2} = '{3}'",
                            Enumerators.CLS_Enumerators.CLS_CFD33.BitXml.ToString(),
                            Enumerators.CLS_Enumerators.CLS_Names_Enums.TablesEnum.BitCfdi.ToString(),
                            Enumerators.CLS_Enumerators.CLS_CFD33.UUID.ToString(),
                            EscapeSql(UUID)), ConnectionString));
                        xmlString = string.Empty;
                        if (xmlSource != null)
                            xmlString = xmlSource.ToString().Trim();

                        if (!string.IsNullOrEmpty(xmlString))
                        {
                            // XML del Comprobante
                            Satelites.Zalrevik.Core.EntityObjects.cfdv3_3.Comprobante Comprobante = Satelites.Zalrevik.Core.EntityObjects.cfdv3_3.Comprobante.Deserialize(xmlString);
                            // Only a voucher that deserializes to a non-null object is paired,
                            // counted toward the flush and reported to the listener.
                            if (Comprobante != null)
                            {  
                                //obtenemos Id de Comprobante
                                int Id_Comprobante = Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format(StringLookup.wk(996590807),
                                    headerTable,
                                    intIdBitComprobante), ConnectionString));

                                // Repoints the shared document to this voucher. Book.dtDet is read
                                // after this call, by the index count.
                                Book.SetNumDocto(Id_Comprobante);

                                if (Comprobante.Conceptos != null && Comprobante.Conceptos.Count > 0)
                                {
                                    // Index into Book.dtDet of the next detail row to pair. It
                                    // advances only after a taxed concepto is paired, so conceptos
                                    // without taxes and mismatched ones do not move it.
                                    int count = 0;
                                    foreach (Zalrevik.Core.EntityObjects.cfdv3_3.ComprobanteConcepto comprobanteConcepto in Comprobante.Conceptos)
                                    {
                                        var info = new { DetalleRowId = 0 };
                                        if (comprobanteConcepto.Impuestos != null)
                                        {
                                            if (comprobanteConcepto.Impuestos.Traslados != null || comprobanteConcepto.Impuestos.Retenciones != null)
                                            {
                                                if (comprobanteConcepto.Impuestos.Traslados.Count > 0 || comprobanteConcepto.Impuestos.Retenciones.Count > 0)
                                                {
                                                    // Pairs by position. The concepto must have the same
                                                    // NoIdentificacion as the detail row at count,
                                                    // ignoring case and the stored value's surrounding
                                                    // spaces; otherwise it is skipped and the same row
                                                    // is offered to the next concepto. With rows A, B
                                                    // and taxed conceptos A, X, B, A takes row 0, X is
                                                    // skipped and B takes row 1. More paired conceptos
                                                    // than detail rows raise an index error that ends
                                                    // the run.
                                                    if (string.Compare(comprobanteConcepto.NoIdentificacion, Book.dtDet.Rows[count][Enumerators.CLS_Enumerators.CLS_gMaestraSAT.NoIdentificacio.ToString()].ToString().Trim(), true) != 0)
                                                    {
                                                        continue;
                                                    }

                                                    info = new { DetalleRowId = 0 };
                                                    // The detail row's IdMovimiento becomes the id that
                                                    // all tax entries of this concepto refer to.
                                                    info = new { DetalleRowId = Convert.ToInt32(Book.dtDet.Rows[count][Enumerators.CLS_Enumerators.CLS_gMaestra.IdMovimiento.ToString()]) };

                                                    // Runs at once, outside the batch, formatted with
                                                    // BookName and the detail id, so it takes effect
                                                    // before any of this concepto's batched text is
                                                    // sent.
                                                    SqlHelper.ExecuteNonQuery(string.Format(StringLookup.wk(996590739), BookName, info.DetalleRowId), ConnectionString);

                                                    // Starts empty for each concepto, so the merge below
                                                    // only combines repeated taxes inside one concepto
                                                    // of the XML. Two traslados with the same tax, rate
                                                    // and factor and Importe 10 and 6 become one entry
                                                    // of 16, keeping the first Base.
                                                    var listconcepto = new List<CLS_ImpuestoProductoInfo>();

                                                    if (comprobanteConcepto.Impuestos.Traslados != null && comprobanteConcepto.Impuestos.Traslados.Count > 0)
                                                    {
                                                        foreach (var ite in comprobanteConcepto.Impuestos.Traslados)
                                                        {
                                                            var traslado = new { ite_t = ite, info_t = info };

                                                            var buscarimpuesto = listconcepto.Find(et =>
                                                                et.IdDetalle == traslado.info_t.DetalleRowId &&
                                                                string.Compare(et.Impuesto, traslado.ite_t.Impuesto.ToString(), true) == 0 &&
                                                                et.TasaOCuota == traslado.ite_t.TasaOCuota &&
                                                                string.Compare(et.Tipo, Enumerators.CLS_Enumerators.CLS_Nomina12.E.ToString(), true) == 0 &&
                                                                string.Compare(et.TipoFactor, traslado.ite_t.TipoFactor.ToString(), true) == 0);

                                                            if (buscarimpuesto == null)
                                                            {
                                                                listconcepto.Add(
                                                                    new CLS_ImpuestoProductoInfo()
                                                                    {
                                                                        Base = traslado.ite_t.Base,
                                                                        IdDetalle = traslado.info_t.DetalleRowId,
                                                                        Importe = traslado.ite_t.Importe,
                                                                        Impuesto = traslado.ite_t.Impuesto.ToString(),
                                                                        TasaOCuota = traslado.ite_t.TasaOCuota,
                                                                        Tipo = Enumerators.CLS_Enumerators.CLS_Nomina12.E.ToString(),
                                                                        TipoFactor = traslado.ite_t.TipoFactor.ToString()
                                                                    });
                                                            }
                                                            else
                                                            {
                                                                buscarimpuesto.Importe += traslado.ite_t.Importe;
                                                            }
                                                        }
                                                    }

                                                    if (comprobanteConcepto.Impuestos.Retenciones != null && comprobanteConcepto.Impuestos.Retenciones.Count > 0)
                                                    {
                                                        foreach (var ite in comprobanteConcepto.Impuestos.Retenciones)
                                                        {
                                                            var retencion = new { ite_t = ite, info_t = info };

                                                            var buscarimpuesto = listconcepto.Find(et =>
                                                                et.IdDetalle == retencion.info_t.DetalleRowId &&
                                                                string.Compare(et.Impuesto, retencion.ite_t.Impuesto.ToString(), true) == 0 &&
                                                                et.TasaOCuota == retencion.ite_t.TasaOCuota &&
                                                                string.Compare(et.Tipo, Enumerators.CLS_Enumerators.CLS_Nomina12.D.ToString(), true) == 0 &&
                                                                string.Compare(et.TipoFactor, retencion.ite_t.TipoFactor.ToString(), true) == 0);

                                                            if (buscarimpuesto == null)
                                                            {
                                                                listconcepto.Add(
                                                                    new CLS_ImpuestoProductoInfo()
                                                                    {
                                                                        Base = retencion.ite_t.Base,
                                                                        IdDetalle = retencion.info_t.DetalleRowId,
                                                                        Importe = retencion.ite_t.Importe,
                                                                        Impuesto = retencion.ite_t.Impuesto.ToString(),
                                                                        TasaOCuota = retencion.ite_t.TasaOCuota,
                                                                        Tipo = Enumerators.CLS_Enumerators.CLS_Nomina12.D.ToString(),
                                                                        TipoFactor = retencion.ite_t.TipoFactor.ToString()
                                                                    });
                                                            }
                                                            else
                                                            {
                                                                buscarimpuesto.Importe += retencion.ite_t.Importe;
                                                            }
                                                        }
                                                    }

                                                    // Each merged tax yields one block of lines: first
                                                    // formatted with the header table and key values,
                                                    // then with the target column names, then with the
                                                    // values including Base and Importe. Blocks are
                                                    // appended to sw in list order.
                                                    if (listconcepto.Count > 0)
                                                    {
                                                        foreach (CLS_ImpuestoProductoInfo it in listconcepto)
                                                        {
                                                            var sb = new StringBuilder();
                                                            sb.AppendLine(string.Format(StringLookup.wk(996590764), headerTableName, it.IdDetalle, it.Tipo, it.Impuesto, it.TipoFactor));
                                                            sb.AppendLine(StringLookup.wk(996590636));
                                                            sb.AppendLine(string.Format(StringLookup.wk(996590624),
                                                                headerTableName,
                                                                Enumerators.CLS_Enumerators.CLS_gMaestra.IdMovimiento.ToString(),
                                                                Enumerators.CLS_Enumerators.CLS_CFD33.IdBitComprobanteDet.ToString(),
                                                                Enumerators.CLS_Enumerators.CLS_CFD33.Tipo.ToString(),
                                                                Enumerators.CLS_Enumerators.CLS_gMaestraSAT.Impuesto.ToString(),
                                                                Enumerators.CLS_Enumerators.CLS_gMaestraSAT.TipoFactor.ToString(),
                                                                Enumerators.CLS_Enumerators.CLS_gMaestraSAT.TasaOCuota.ToString(),
                                                                Enumerators.CLS_Enumerators.CLS_CFD33.CFD_Importe_Base.ToString(),
                                                                Enumerators.CLS_Enumerators.CLS_CFD33.CFD_Importe_Total.ToString()));
                                                            sb.AppendLine(string.Format(StringLookup.wk(996591007), it.IdDetalle, it.Tipo, it.Impuesto, it.TipoFactor, it.TasaOCuota, it.Base, it.Importe));
                                                            sb.AppendLine(StringLookup.wk(996590937));
                                                            sb.AppendLine(StringLookup.wk(996590959));
                                                            sw.AppendLine(sb.ToString());
                                                        }
                                                    }
                                                    count = count+1;
                                                }
                                            }
                                        }
                                    }
                                }

                                // Flush test, evaluated only for rows whose XML deserialized. With
                                // buffer 3, j goes 0, 1, 2 over three such rows, and the third
                                // sends the batch and resets j to 0; with buffer 1 every row is
                                // sent alone. The last-row test is skipped when the last row has
                                // no usable XML, which is why the builder is sent again after the
                                // loop.
                                if (j == buffer - 1 || i == dt.Rows.Count - 1)
                                {
                                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = StringLookup.wk(996590949), StrValue = StringLookup.wk(996590871) });
                                    // Sends the collected text in one call. The new builder that
                                    // follows keeps sent text out of the next batch.
                                    EjecutarQueryBulkImpuestos_D_MIMO(sw);
                                    sw = new StringBuilder();
                                    j = 0;
                                }
                                else
                                {
                                    j++;
                                    sw.AppendLine(string.Format("SELECT MAX(IdMovimiento) FROM {0} WHERE IdBitComprobante = {1}",
                                        Enumerators.CLS_Enumerators.CLS_Names_Enums.TablesEnum.BitCfdi.ToString(), intIdBitComprobante));
                                }
                                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "BarStatus", BoolValue = true, Obj = row });
                                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "BarCount", IntValue = i });
                            }
                        }
                    }
                    // Sends anything still unsent when the loop ends.
                    if (sw.Length > 0)
                    {
                        EjecutarQueryBulkImpuestos_D_MIMO(sw);
                    }
                }

                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "End" });
                return;
            }
            catch (Exception _ex)
            {
                // The log entry here is keyed by a looked-up name rather than the class name the
                // other methods use.
                CLS_FileAccess.WriteTextFile(StringLookup.wk(996591355), _ex.Message);
                if (CallBack.CancellationPending)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "Cancel" });
                }
                else
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "End", StrValue = string.Format("{0}", _ex.Message) });
                }
                return;
            }
            finally
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "Finally" });
            }
        }

        /// <summary>
        /// Writes product taxes and voucher-level tax records as SQL text in fixed blocks of input
        /// rows. Detail rows are matched on NoIdentificacion and Descripcion, with position as
        /// tie-breaker, and repeated taxes of a concepto are merged. For each voucher it also
        /// gathers one statement each into auxiliares and percepciones, voucher traslados and
        /// Nomina12 percepciones into tras, and voucher retenciones and Nomina12 otros pagos into
        /// reten. The six builders are sent in a fixed order at each block end.
        /// </summary>
        public void GuardaImpuestosDeLosProductos(DataTable dt)
        {
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "StartDoWork" });

                LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MAESTRA = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
                MAESTRA.ConnectionString = ConnectionString;
                string headerTableName = MAESTRA.GetHeaderTableName(this.BookName);

                if (dt != null && dt.Rows.Count > 0 && dt.Columns.Contains("UUIDCFD"))
                {                    
                    // Block size in input rows. Every input row counts here, even one without XML,
                    // because the flush test sits outside the XML block. The first flush comes at
                    // i = 499 after 500 rows; because j is reset to 0 and then raised to 1 for the
                    // same row, later blocks hold 499 rows.
                    var bloques = 500;

                    // sw gets the per-detail insert text and borrados the statements sent ahead of
                    // it. auxiliares and percepciones get one statement per voucher, tras the
                    // voucher traslados and Nomina12 percepciones, and reten the voucher
                    // retenciones and Nomina12 otros pagos.
                    var sw = new StringBuilder();
                    var tras = new StringBuilder();
                    var reten = new StringBuilder();
                    var borrados = new StringBuilder();
                    var auxiliares = new StringBuilder();
                    var percepciones = new StringBuilder();

                    int j = 0;
                    for (int i = 0; i < dt.Rows.Count; i++)
                    {
                        var row = dt.Rows[i];

                        // Obtenciones de UUID
                        string UUID = row["UUIDCFD"].ToString().Trim();

                        int intIdBitComprobante = Convert.ToInt32(row[Enumerators.CLS_Enumerators.CLS_CFD33.IdBitComprobante.ToString()]);

                        // Obtenemos el XML
                        string xmlSource;
                        string xmlString = string.Empty;
                        // A missing or null BitXml becomes an empty string, and the row is only
                        // counted and reported.
                        xmlSource = Convert.ToString(SqlHelper.ExecuteScalar(string.Format("SELECT {0} FROM {1} WHERE {2} = '{3}'",
                            Enumerators.CLS_Enumerators.CLS_CFD33.BitXml.ToString(),
                            Enumerators.CLS_Enumerators.CLS_Names_Enums.TablesEnum.BitCfdi.ToString(),
                            Enumerators.CLS_Enumerators.CLS_CFD33.UUID.ToString(),
                            EscapeSql(UUID)), ConnectionString));
                        xmlString = string.Empty;
                        if (xmlSource != null)
                            xmlString = xmlSource.ToString().Trim();

                        if (!string.IsNullOrEmpty(xmlString))
                        {
                            // XML del Comprobante
                            var Comprobante = Satelites.Zalrevik.Core.EntityObjects.cfdv3_3.Comprobante.Deserialize(xmlString);
                            // A voucher without conceptos adds nothing, not even the per-voucher
                            // statements built further down in this block.
                            if (Comprobante != null && Comprobante.Conceptos != null && Comprobante.Conceptos.Count > 0)
                            {
                                string headerTable = MAESTRA.GetHeaderTableName(Enumerators.CLS_Enumerators.CLS_Names_Enums.BookNamesEnum.Comprobante_EMITIDO.ToString());
                                string dethTable = MAESTRA.GetDetailTableName(Enumerators.CLS_Enumerators.CLS_Names_Enums.BookNamesEnum.Comprobante_EMITIDO.ToString());

                                // All detail rows of this voucher, read once. They are indexed by
                                // count when the lookup below finds more than one candidate, and
                                // column 0 holds the id used.
                                var dtbitacoradets = SqlHelper.ExecuteDatatable(string.Format(StringLookup.wk(996591341),
                                    dethTable,
                                    headerTable,
                                    Enumerators.CLS_Enumerators.CLS_CFD33.IdBitComprobante.ToString(),
                                    intIdBitComprobante), ConnectionString);

                                // Position of the current concepto among the voucher's detail
                                // rows. Conceptos without taxes advance it at once; taxed ones
                                // advance it only when a detail id was found.
                                int count = 0;
                                foreach (Zalrevik.Core.EntityObjects.cfdv3_3.ComprobanteConcepto comprobanteConcepto in Comprobante.Conceptos)
                                {
                                    var info = new { DetalleLineId = 0 };
                                    if (comprobanteConcepto.Impuestos == null)
                                    {
                                        count = count + 1;
                                    }
                                    else if (comprobanteConcepto.Impuestos.Traslados == null && comprobanteConcepto.Impuestos.Retenciones == null)
                                    {
                                        count = count + 1;
                                    }
                                    else if (comprobanteConcepto.Impuestos.Traslados.Count <= 0 && comprobanteConcepto.Impuestos.Retenciones.Count <= 0)
                                    {
                                        count = count + 1;
                                    }
                                    else
                                    {
                                        // Candidate detail rows for the concepto, matched on
                                        // voucher id, NoIdentificacion and Descripcion. Unlike the
                                        // buffered overload, Cantidad and Importe take no part.
                                        var dt_result = SqlHelper.ExecuteDatatable(string.Format(StringLookup.wk(996591214),
                                            dethTable,
                                            headerTable,
                                            Enumerators.CLS_Enumerators.CLS_CFD33.IdBitComprobante.ToString(),
                                            intIdBitComprobante,
                                            Enumerators.CLS_Enumerators.CLS_gMaestraSAT.NoIdentificacio.ToString(),
                                            EscapeSql(comprobanteConcepto.NoIdentificacion),
                                            Enumerators.CLS_Enumerators.CLS_gMaestraSAT.Descripcion.ToString(),
                                            EscapeSql(comprobanteConcepto.Descripcion)), ConnectionString);

                                        info = new { DetalleLineId = 0 };
                                        if (dt_result != null && dt_result.Rows.Count > 0)
                                        {
                                            // Several candidates mean repeated conceptos with the
                                            // same code and text, so the row at the concepto's
                                            // position in dtbitacoradets is taken. For two
                                            // conceptos both coded SERV-1, the second, at count 1,
                                            // takes dtbitacoradets row 1. A single candidate is
                                            // used directly, and no candidate leaves the id at 0
                                            // so the concepto is skipped.
                                            if (dt_result.Rows.Count > 1)
                                            {
                                                if (dtbitacoradets!=null && dtbitacoradets.Rows.Count>0)
                                                    info = new { DetalleLineId = Convert.ToInt32(dtbitacoradets.Rows[count][0]) };
                                                else
                                                    info = new { DetalleLineId = Convert.ToInt32(dt_result.Rows[0][0]) };
                                            }
                                            else
                                            {
                                                info = new { DetalleLineId = Convert.ToInt32(dt_result.Rows[0][0]) };
                                            }

                                        }

                                        if (info.DetalleLineId > 0)
                                        {
                                            // Starts empty for each concepto, so only repeated
                                            // taxes inside this concepto are merged, adding their
                                            // Importe and keeping the first Base.
                                            var listconcepto = new List<CLS_ImpuestoProductoInfo>();

                                            if (comprobanteConcepto.Impuestos.Traslados != null && comprobanteConcepto.Impuestos.Traslados.Count > 0)
                                            {
                                                foreach (var ite in comprobanteConcepto.Impuestos.Traslados)
                                                {
                                                    var traslado = new { ite_t = ite, info_t = info };

                                                    var buscarimpuesto = listconcepto.Find(et =>
                                                        et.IdDetalle == traslado.info_t.DetalleLineId &&
                                                        string.Compare(et.Impuesto, traslado.ite_t.Impuesto.ToString(), true) == 0 &&
                                                        et.TasaOCuota == traslado.ite_t.TasaOCuota &&
                                                        string.Compare(et.Tipo, Enumerators.CLS_Enumerators.CLS_Nomina12.E.ToString(), true) == 0 &&
                                                        string.Compare(et.TipoFactor, traslado.ite_t.TipoFactor.ToString(), true) == 0);

                                                    if (buscarimpuesto == null)
                                                    {
                                                        listconcepto.Add(
                                                            new CLS_ImpuestoProductoInfo()
                                                            {
                                                                Base = traslado.ite_t.Base,
                                                                IdDetalle = traslado.info_t.DetalleLineId,
                                                                Importe = traslado.ite_t.Importe,
                                                                Impuesto = traslado.ite_t.Impuesto.ToString(),
                                                                TasaOCuota = traslado.ite_t.TasaOCuota,
                                                                Tipo = Enumerators.CLS_Enumerators.CLS_Nomina12.E.ToString(),
                                                                TipoFactor = traslado.ite_t.TipoFactor.ToString()
                                                            });
                                                    }
                                                    else
                                                    {
                                                        buscarimpuesto.Importe += traslado.ite_t.Importe;
                                                    }
                                                }
                                            }

                                            if (comprobanteConcepto.Impuestos.Retenciones != null && comprobanteConcepto.Impuestos.Retenciones.Count > 0)
                                            {
                                                foreach (var ite in comprobanteConcepto.Impuestos.Retenciones)
                                                {
                                                    var retencion = new { ite_t = ite, info_t = info };

                                                    var buscarimpuesto = listconcepto.Find(et =>
                                                        et.IdDetalle == retencion.info_t.DetalleLineId &&
                                                        string.Compare(et.Impuesto, retencion.ite_t.Impuesto.ToString(), true) == 0 &&
                                                        et.TasaOCuota == retencion.ite_t.TasaOCuota &&
                                                        string.Compare(et.Tipo, Enumerators.CLS_Enumerators.CLS_Nomina12.D.ToString(), true) == 0 &&
                                                        string.Compare(et.TipoFactor, retencion.ite_t.TipoFactor.ToString(), true) == 0);

                                                    if (buscarimpuesto == null)
                                                    {
                                                        listconcepto.Add(
                                                            new CLS_ImpuestoProductoInfo()
                                                            {
                                                                Base = retencion.ite_t.Base,
                                                                IdDetalle = retencion.info_t.DetalleLineId,
                                                                Importe = retencion.ite_t.Importe,
                                                                Impuesto = retencion.ite_t.Impuesto.ToString(),
                                                                TasaOCuota = retencion.ite_t.TasaOCuota,
                                                                Tipo = Enumerators.CLS_Enumerators.CLS_Nomina12.D.ToString(),
                                                                TipoFactor = retencion.ite_t.TipoFactor.ToString()
                                                            });
                                                    }
                                                    else
                                                    {
                                                        buscarimpuesto.Importe += retencion.ite_t.Importe;
                                                    }
                                                }
                                            }

                                            #region
                                            if (listconcepto.Count > 0)
                                            {
                                                // One statement per merged tax, formatted with the
                                                // header table and detail id, goes to borrados.
                                                // borrados is sent before sw at each flush, so these
                                                // run ahead of the insert text of the same block. A
                                                // detail with three taxes gets three such statements
                                                // with the same id.
                                                foreach (CLS_ImpuestoProductoInfo it in listconcepto)
                                                {
                                                    var query_restrict = new StringBuilder();
                                                    query_restrict.AppendLine(string.Format(StringLookup.wk(996591595), headerTableName, it.IdDetalle));
                                                    borrados.AppendLine(query_restrict.ToString());
                                                }

                                                // Each merged tax adds a block to sw: formatted with
                                                // the key values including TasaOCuota, then the
                                                // column names, then the values with Base and
                                                // Importe.
                                                foreach (CLS_ImpuestoProductoInfo it in listconcepto)
                                                {
                                                    var sb1 = new StringBuilder();
                                                    sb1.AppendLine(string.Format(StringLookup.wk(996591491), headerTableName, it.IdDetalle, it.Tipo, it.Impuesto, it.TipoFactor, it.TasaOCuota));
                                                    sb1.AppendLine(StringLookup.wk(996590636));
                                                    sb1.AppendLine(string.Format(StringLookup.wk(996590624),
                                                        headerTableName,
                                                        Enumerators.CLS_Enumerators.CLS_gMaestra.IdMovimiento.ToString(),
                                                        Enumerators.CLS_Enumerators.CLS_CFD33.IdBitComprobanteDet.ToString(),
                                                        Enumerators.CLS_Enumerators.CLS_CFD33.Tipo.ToString(),
                                                        Enumerators.CLS_Enumerators.CLS_gMaestraSAT.Impuesto.ToString(),
                                                        Enumerators.CLS_Enumerators.CLS_gMaestraSAT.TipoFactor.ToString(),
                                                        Enumerators.CLS_Enumerators.CLS_gMaestraSAT.TasaOCuota.ToString(),
                                                        Enumerators.CLS_Enumerators.CLS_CFD33.CFD_Importe_Base.ToString(),
                                                        Enumerators.CLS_Enumerators.CLS_CFD33.CFD_Importe_Total.ToString()));
                                                    sb1.AppendLine(string.Format(StringLookup.wk(996591007), it.IdDetalle, it.Tipo, it.Impuesto, it.TipoFactor, it.TasaOCuota, it.Base, it.Importe));
                                                    sb1.AppendLine(StringLookup.wk(996590937));
                                                    sb1.AppendLine(StringLookup.wk(996590959));
                                                    sw.AppendLine(sb1.ToString());
                                                }
                                            }
                                            #endregion
                                            count = count + 1;
                                        }
                                    }
                                }

                                #region
                                // One statement into auxiliares and one into percepciones, each
                                // formatted with the voucher id, for every voucher that has
                                // conceptos, taxed or not.
                                var sb2a = new StringBuilder();
                                sb2a.AppendLine(string.Format(StringLookup.wk(996591406), Convert.ToInt32(intIdBitComprobante)));
                                auxiliares.AppendLine(sb2a.ToString());

                                var sb2b = new StringBuilder();
                                sb2b.AppendLine(string.Format(StringLookup.wk(996589806), Convert.ToInt32(intIdBitComprobante)));
                                percepciones.AppendLine(sb2b.ToString());

                                //traslados comun
                                foreach (Zalrevik.Core.EntityObjects.cfdv3_3.ComprobanteImpuestosTraslado comprob in Comprobante.Impuestos.Traslados)
                                {
                                    var tmpt = new StringBuilder();
                                    var nombre_impuesto = string.Empty;
                                    // Voucher-level tax codes are folded into three names: IVA and
                                    // ISH both become IVA, IEPS and IPS become IEPS, and ISR stays
                                    // ISR. Any other code leaves the name empty. The retenciones
                                    // loop below uses the same mapping.
                                    switch (comprob.Impuesto)
                                    {
                                        case Enumerators.CLS_Enumerators.CLS_CFD33.IVA:
                                        case Enumerators.CLS_Enumerators.CLS_CFD33.ISH:
                                            nombre_impuesto = Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.IVA.ToString();
                                            break;

                                        case Enumerators.CLS_Enumerators.CLS_CFD33.IEPS:
                                        case Enumerators.CLS_Enumerators.CLS_CFD33.IPS:
                                            nombre_impuesto = Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.IEPS.ToString();
                                            break;
                                        case Enumerators.CLS_Enumerators.CLS_CFD33.ISR:
                                            nombre_impuesto = Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.ISR.ToString();
                                            break;
                                    }
                                    tmpt.AppendLine(StringLookup.wk(996589740));
                                    // Formatted with the signed-in login, the mapped name,
                                    // TipoFactor, the voucher id, TasaOCuota and Importe, placed
                                    // between fixed lines and appended to tras.
                                    tmpt.AppendLine(string.Format(StringLookup.wk(996589629), GLOBAL.gUsuario.Login, nombre_impuesto, comprob.TipoFactor.ToString(), intIdBitComprobante, comprob.TasaOCuota, comprob.Importe));
                                    tmpt.AppendLine(StringLookup.wk(996590937));
                                    tras.AppendLine(tmpt.ToString());
                                }

                                //retenciones comun
                                foreach (Satelites.Zalrevik.Core.EntityObjects.cfdv3_3.ComprobanteImpuestosRetencion comprob in Comprobante.Impuestos.Retenciones)
                                {
                                    var tmpr = new StringBuilder();
                                    var nombre_impuesto = string.Empty;
                                    switch (comprob.Impuesto)
                                    {
                                        case Enumerators.CLS_Enumerators.CLS_CFD33.IVA:
                                        case Enumerators.CLS_Enumerators.CLS_CFD33.ISH:
                                            nombre_impuesto = Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.IVA.ToString();
                                            break;

                                        case Enumerators.CLS_Enumerators.CLS_CFD33.IEPS:
                                        case Enumerators.CLS_Enumerators.CLS_CFD33.IPS:
                                            nombre_impuesto = Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.IEPS.ToString();
                                            break;
                                        case Enumerators.CLS_Enumerators.CLS_CFD33.ISR:
                                            nombre_impuesto = Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.ISR.ToString();
                                            break;
                                    }
                                    tmpr.AppendLine(StringLookup.wk(996590075));
                                    // Retenciones use a shorter template without factor or rate:
                                    // login, mapped name, voucher id and Importe, appended to
                                    // reten.
                                    tmpr.AppendLine(string.Format(StringLookup.wk(996589915), GLOBAL.gUsuario.Login, nombre_impuesto, intIdBitComprobante, comprob.Importe));
                                    tmpr.AppendLine(StringLookup.wk(996590937));
                                    reten.AppendLine(tmpr.ToString());
                                }

                                // Only complement elements named Nomina12 are read.
                                // GetElementsByTagName searches all descendants, so every
                                // Percepciones element inside is loaded into a DataSet, and the
                                // rows of the first table ReadXml builds become entries.
                                foreach (System.Xml.XmlElement it in Comprobante.Complemento.Any)
                                {
                                    if (it.Name == Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.Nomina12.ToString())
                                    {
                                        if (it.GetElementsByTagName(Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.Percepciones.ToString()).Count > 0)
                                        {
                                            for (int i2 = 0; i2 < it.GetElementsByTagName(Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.Percepciones.ToString()).Count; i2++)
                                            {
                                                var XmlR2 = new XmlTextReader(it.GetElementsByTagName(Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.Percepciones.ToString()).Item(i2).OuterXml, XmlNodeType.Element, null);
                                                var ds1 = new DataSet();
                                                ds1.ReadXml(XmlR2);
                                                foreach (DataRow row2 in ds1.Tables[0].Rows)
                                                {
                                                    var tmpt2 = new StringBuilder(StringLookup.wk(996589740));
                                                    tmpt2.AppendLine();
                                                    // Percepciones reuse the voucher traslado template.
                                                    // TipoPercepcion fills the tax-name slot, the factor
                                                    // slot is empty, ImporteGravado takes the rate slot
                                                    // and Importe the amount slot, and the result is
                                                    // appended to tras. Both amounts are parsed from
                                                    // their text with Convert.ToDecimal.
                                                    tmpt2.AppendLine(string.Format(StringLookup.wk(996589629),
                                                        GLOBAL.gUsuario.Login,
                                                        EscapeSql(row2[Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.TipoPercepcion.ToString()].ToString()),
                                                        string.Empty,
                                                        intIdBitComprobante,
                                                        Convert.ToDecimal(row2[Enumerators.CLS_Enumerators.CLS_Nomina12.ImporteGravado.ToString()].ToString()),
                                                        Convert.ToDecimal(row2[Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.Importe.ToString()].ToString())));
                                                    tmpt2.AppendLine(StringLookup.wk(996590937));
                                                    tras.AppendLine(tmpt2.ToString());
                                                }
                                            }
                                        }

                                        // OtrosPagos elements take the same route into reten, with
                                        // their own template taking login, TipoOtroPago, voucher
                                        // id and Importe.
                                        if (it.GetElementsByTagName(Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.OtrosPagos.ToString()).Count > 0)
                                        {
                                            for (int i2 = 0; i2 < it.GetElementsByTagName(Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.OtrosPagos.ToString()).Count; i2++)
                                            {
                                                var XmlR2 = new XmlTextReader(it.GetElementsByTagName(Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.OtrosPagos.ToString()).Item(i2).OuterXml, XmlNodeType.Element, null);
                                                var ds1 = new DataSet();
                                                ds1.ReadXml(XmlR2);
                                                foreach (DataRow row2 in ds1.Tables[0].Rows)
                                                {
                                                    var tmpt2 = new StringBuilder(StringLookup.wk(996590075));
                                                    tmpt2.AppendLine();
                                                    tmpt2.AppendLine(string.Format(StringLookup.wk(996589841),
                                                        GLOBAL.gUsuario.Login,
                                                        EscapeSql(row2[Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.TipoOtroPago.ToString()].ToString()),
                                                        intIdBitComprobante,
                                                        Convert.ToDecimal(row2[Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.Importe.ToString()].ToString())));
                                                    tmpt2.AppendLine(StringLookup.wk(996590937));
                                                    reten.AppendLine(tmpt2.ToString());
                                                }
                                            }
                                        }
                                    }
                                }
                                #endregion
                            }
                        }

                        #region
                        // At a block end or the last input row, the six builders are sent in this
                        // order, each in its own EjecutarQueryBulkImpuestos_D_MIMO call. borrados
                        // therefore runs before sw, and the per-voucher statements run before tras
                        // and reten. Each call runs even when its builder is empty. The builders
                        // and j are then reset.
                        if (j == bloques - 1 || i == dt.Rows.Count - 1)
                        {
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = StringLookup.wk(996590949), StrValue = StringLookup.wk(996590871) });
                            EjecutarQueryBulkImpuestos_D_MIMO(borrados);
                            EjecutarQueryBulkImpuestos_D_MIMO(sw);
                            EjecutarQueryBulkImpuestos_D_MIMO(auxiliares);
                            EjecutarQueryBulkImpuestos_D_MIMO(percepciones);
                            EjecutarQueryBulkImpuestos_D_MIMO(tras);
                            EjecutarQueryBulkImpuestos_D_MIMO(reten);
                            sw = new StringBuilder();
                            borrados = new StringBuilder();
                            auxiliares = new StringBuilder();
                            percepciones = new StringBuilder();
                            tras = new StringBuilder();
                            reten = new StringBuilder();
                            j = 0;
                        }
                        #endregion

                        // Counts this row toward the next block, including right after a flush.
                        j++;
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "BarStatus", BoolValue = true, Obj = row });
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "BarCount", IntValue = i });
                    }
                }
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "End" });
                return;
            }
            catch (Exception _ex)
            {
                CLS_FileAccess.WriteTextFile("CLS_ImpuestoProductoDAL", _ex.Message);

                if (CallBack.CancellationPending)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "Cancel" });
                }
                else
                {
                    // Unlike the other writers, this End event carries the exception message in
                    // MssgDet rather than StrValue.
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "End", MssgDet = string.Format("{0}", _ex.Message) });
                }
                return;
            }
            finally
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "Finally" });
            }
        }

        /// <summary>
        /// Wraps one batch of statement text between fixed lines, two of which are formatted with
        /// BookName, one before and one after the batch. The whole text runs in one ExecuteNonQuery
        /// on ConnectionString. An empty batch is left out, but the wrapper lines hold text and
        /// line breaks, so the test below passes and the call is made for every batch.
        /// </summary>
        private void EjecutarQueryBulkImpuestos_D_MIMO(StringBuilder query)
        {
            var sb = new StringBuilder(StringLookup.wk(996590301));
            sb.AppendLine();
            sb.AppendLine(StringLookup.wk(996590284));
            sb.AppendLine(StringLookup.wk(996590332));
            sb.AppendLine(string.Format(StringLookup.wk(996590238), BookName));

            if (!string.IsNullOrEmpty(query.ToString()))
            {
                sb.AppendLine(query.ToString());
            }

            sb.AppendLine(string.Format(StringLookup.wk(996590146), BookName));
            sb.AppendLine(StringLookup.wk(996590118));
            sb.AppendLine(StringLookup.wk(996590547));
            sb.AppendLine(StringLookup.wk(996590533));
            sb.AppendLine(StringLookup.wk(996590579));
            sb.AppendLine(StringLookup.wk(996590494));

            if (!string.IsNullOrEmpty(sb.ToString()))
            {
                SqlHelper.ExecuteNonQuery(sb.ToString(), ConnectionString,999);
            }
        }

		/// <summary>
		/// Lists UUIDs of one month of one year for one origin. The select and filter come from
		/// format strings filled with the Procnasa schema and UUID column name, the year, the month
		/// name from GetMonth and the escaped origin. A month outside 1 to 12 makes GetMonth throw,
		/// and that error is rethrown here with its message.
		/// </summary>
		public DataTable GetXMLs(int Year, int Month, string Origin)
		{
			try
			{
				var sb = new StringBuilder();
				sb.Append(string.Format(StringLookup.wk(996590478), Enumerators.CLS_Enumerators.CLS_Names_Enums.SchemaDocsEnums.Procnasa.ToString(), Enumerators.CLS_Enumerators.CLS_CFD33.UUID.ToString()));
				// A new CLS_gMaestraSAT_DAL is created only to read its BookName, which names the
				// table after FROM.
				sb.Append(string.Format("FROM {0} ", new CLS_gMaestraSAT_DAL().BookName));
				sb.Append(string.Format(StringLookup.wk(996590418),
					StringLookup.wk(996460146),
					Year,
					StringLookup.wk(996460132),
					GetMonth(Month),
					StringLookup.wk(996426616),
					EscapeSql(Origin),
					StringLookup.wk(996460199)));

				return SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString, 999);
			}
			catch (Exception ex)
			{
				throw new Exception(string.Format("Error al obtener archivos xml.\r\n{0}", ex.Message));
			}
		}

		/// <summary>
		/// Same listing over a date range. FhaIni and FhaFin go into the filter as passed, so they
		/// must already be text in the form that filter expects, while Origin goes through
		/// EscapeSql.
		/// </summary>
		public DataTable GetXMLsRangoFecha(string FhaIni, string FhaFin, string Origin)
		{
			try
			{
				var sb = new StringBuilder();
				sb.Append(string.Format(StringLookup.wk(996590478), Enumerators.CLS_Enumerators.CLS_Names_Enums.SchemaDocsEnums.Procnasa.ToString(), Enumerators.CLS_Enumerators.CLS_CFD33.UUID.ToString()));
				sb.Append(string.Format("FROM {0} ", new CLS_gMaestraSAT_DAL().BookName));
				sb.Append(string.Format(StringLookup.wk(996590346),
					StringLookup.wk(996442031),
					FhaIni,
					FhaFin,
					StringLookup.wk(996426616),
					EscapeSql(Origin),
					StringLookup.wk(996460199)));

				return SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString, 999);
			}
			catch (Exception ex)
			{
				throw new Exception(string.Format("Error al obtener archivos xml.\r\n{0}", ex.Message));
			}
		}

		/// <summary>
		/// Maps 1 to 12 to the CLS_Meses member names, 1 giving Enero and 12 Diciembre, by indexing
		/// Month - 1 into a new array. Zero, negatives, or 13 and above raise an index error that
		/// is rethrown with its message.
		/// </summary>
		public string GetMonth(int Month)
		{
			try
			{
				return (new string[12]{
						Enumerators.CLS_Enumerators.CLS_Meses.Enero.ToString(),
						Enumerators.CLS_Enumerators.CLS_Meses.Febrero.ToString(),
						Enumerators.CLS_Enumerators.CLS_Meses.Marzo.ToString(),
						Enumerators.CLS_Enumerators.CLS_Meses.Abril.ToString(),
						Enumerators.CLS_Enumerators.CLS_Meses.Mayo.ToString(),
						Enumerators.CLS_Enumerators.CLS_Meses.Junio.ToString(),
						Enumerators.CLS_Enumerators.CLS_Meses.Julio.ToString(),
						Enumerators.CLS_Enumerators.CLS_Meses.Agosto.ToString(),
						Enumerators.CLS_Enumerators.CLS_Meses.Septiembre.ToString(),
						Enumerators.CLS_Enumerators.CLS_Meses.Octubre.ToString(),
						Enumerators.CLS_Enumerators.CLS_Meses.Noviembre.ToString(),
						Enumerators.CLS_Enumerators.CLS_Meses.Diciembre.ToString()})[Month - 1];
			}
			catch (Exception ex)
			{

				throw new Exception(string.Format("Error al obtener mes.\r\n{0}", ex.Message));
			}
		}

		/// <summary>
		/// Copies every row of table into the destination named by bookName inside one transaction
		/// on a new connection. With no column mappings, SqlBulkCopy matches columns by ordinal, so
		/// the schema table must list its columns in the destination's order. On success the table
		/// is cleared; on failure the transaction is rolled back, the rows stay in the table and
		/// the error is rethrown.
		/// </summary>
		private string InsertBulkImpuestosProductos(DataTable table, string bookName)
		{
			try
			{
				// A new connection for this copy only, closed when the using block ends.
				using (SqlConnection SourceConnection = new SqlConnection(ConnectionString))
				{
					SourceConnection.Open();
					using (SqlTransaction transacConnection = SourceConnection.BeginTransaction())
					{
						using (SqlBulkCopy bulkCopy = new SqlBulkCopy(SourceConnection, System.Data.SqlClient.SqlBulkCopyOptions.Default, transacConnection))
						{
							// Despite the parameter name, this is a table name: every caller
							// passes the header table name of this book.
							bulkCopy.DestinationTableName = bookName;
							// The whole table goes in one batch; an empty table gives 0, which
							// SqlBulkCopy also treats as a single batch. The copy timeout is 9999
							// seconds.
							bulkCopy.BatchSize = table.Rows.Count;
							bulkCopy.BulkCopyTimeout = 9999;
							try
							{
								bulkCopy.WriteToServer(table);
								transacConnection.Commit();
							}
							catch (Exception _ex)
							{
								transacConnection.Rollback();
								throw new Exception(string.Format("Error en la insercion por bloques. \r\n{0}", _ex.Message));
							}
							bulkCopy.Close();
						}
					}
					SourceConnection.Close();
				}
				// Clearing keeps the schema. The callers still replace the table with a fresh
				// schema copy after each flush inside their loops.
				table.Clear();
				// Returns an empty string on success; the only other outcome is an exception.
				return string.Empty;
			}
			catch (Exception _ex)
			{
				throw new Exception(string.Format("Error en la insercion por bloques. \r\n{0}", _ex.Message));
			}
		}

        /// <summary>
        /// Writes product taxes in DataTable batches like the buffered
        /// GuardaImpuestosDeLosProductos, but without reading stored taxes or merging: each
        /// traslado and each retención of a matched concepto becomes its own row. A concepto with
        /// both traslados and retenciones writes only its traslados and adds a note to the row's
        /// message. Each input row runs in its own try block, so a failing voucher is reported and
        /// the loop moves on.
        /// </summary>
        public void GuardaImpuestosPorConcepto(DataTable dt, int maxImport)
        {
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "StartDoWork" });

                LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MAESTRA = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
                MAESTRA.ConnectionString = ConnectionString;
                string headerTableName = MAESTRA.GetHeaderTableName(this.BookName);
                BusinessLayer.CLS_gMaestraSAT_BAL gMaestraSAT_BAL;
                DataLayer.CLS_gMaestraSAT_DAL gMaestraSAT_DAL;
                LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book BOOK;
                DataTable tabla_impuestosProducto;
                int LastIdInserted, rows;
                int i;
                DataRow row_impuestosProducto;

                if (dt != null && dt.Rows.Count > 0 && dt.Columns.Contains("UUIDCFD"))
                {
                    // Same counting as the buffered overload: starting at 1, the flush test sees
                    // rows equal to maxImport on the maxImport-th counted row.
                    rows = 1;
                    string hTN = MAESTRA.GetHeaderTableName(Enumerators.CLS_Enumerators.CLS_Names_Enums.BookNamesEnum.Comprobante_EMITIDO.ToString());
                    string cTN = MAESTRA.GetDetailTableName(Enumerators.CLS_Enumerators.CLS_Names_Enums.BookNamesEnum.Comprobante_EMITIDO.ToString());
                    gMaestraSAT_BAL = new BusinessLayer.CLS_gMaestraSAT_BAL();
                    gMaestraSAT_DAL = new DataLayer.CLS_gMaestraSAT_DAL();
                    BOOK = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book();
                    CLS_BookInfo bookInfo = BOOK.GetBook(this.BookName);
                    tabla_impuestosProducto = gMaestraSAT_BAL.GetTableSchema(this.BookName, "TableImpuestosProductos");
                    LastIdInserted = gMaestraSAT_DAL.GetFolioOnly(this.BookName);
                    int j = 0;
                    for (i = 0; i < dt.Rows.Count; i++)
                    {
                        // Per-row message shown with the BarStatus event. It collects notes and,
                        // on failure, the exception text.
                        string mensaje = string.Empty;
                        try
                        {
                            row_impuestosProducto = dt.Rows[i];
                            string UUID = row_impuestosProducto["UUIDCFD"].ToString().Trim();

                            int intIdBitComprobante = Convert.ToInt32(row_impuestosProducto["IdBitComprobante"]);

                            // Obtenemos el XML
                            string xmlSource, xmlString = string.Empty;
                            xmlSource = Convert.ToString(SqlHelper.ExecuteScalar(string.Format("SELECT {0} FROM {1} WHERE {2}='{3}'",
                                Enumerators.CLS_Enumerators.CLS_CFD33.BitXml.ToString(),
                                Enumerators.CLS_Enumerators.CLS_Names_Enums.TablesEnum.BitCfdi.ToString(),
                                Enumerators.CLS_Enumerators.CLS_CFD33.UUID.ToString(),
                                EscapeSql(UUID)), ConnectionString));
                            xmlString = string.Empty;
                            if (xmlSource != null)
                                xmlString = xmlSource.ToString().Trim();

                            // An empty XML is reported at once with its own message. The row is
                            // skipped without a BarCount event and without counting toward the
                            // flush.
                            if (string.IsNullOrEmpty(xmlString))
                            {
                                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "BarStatus", BoolValue = true, Obj = row_impuestosProducto, MssgGral = StringLookup.wk(996592876) });
                                continue;
                            }

                            // XML del Comprobante
                            Satelites.Zalrevik.Core.EntityObjects.cfdv3_3.Comprobante Comprobante = Satelites.Zalrevik.Core.EntityObjects.cfdv3_3.Comprobante.Deserialize(xmlString);
                            // A null deserialization result is reported and skipped in the same
                            // way, with a different message.
                            if (Comprobante == null)
                            {
                                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "BarStatus", BoolValue = true, Obj = row_impuestosProducto, MssgGral = StringLookup.wk(996592788) });
                                continue;
                            }

                            // The flush test lives inside this block, as in the buffered overload,
                            // while rows is raised below for every voucher that deserialized, with
                            // conceptos or without.
                            if (Comprobante.Conceptos != null && Comprobante.Conceptos.Count > 0)
                            {
                                DataRow newrow;
                                foreach (Zalrevik.Core.EntityObjects.cfdv3_3.ComprobanteConcepto comprobanteConcepto in Comprobante.Conceptos)
                                {
                                    if (comprobanteConcepto.Impuestos != null && (comprobanteConcepto.Impuestos.Traslados != null || comprobanteConcepto.Impuestos.Retenciones != null))
                                    {
                                        if (comprobanteConcepto.Impuestos.Traslados.Count > 0 || comprobanteConcepto.Impuestos.Retenciones.Count > 0)
                                        {
                                            // Looks up the detail row id by exact match on voucher
                                            // id, NoIdentificacion, Descripcion, Cantidad and
                                            // Importe. No match leaves idDetalle at 0, and the
                                            // concepto writes nothing.
                                            var obj = SqlHelper.ExecuteScalar(string.Format("SELECT {0} FROM {1} WHERE {2}='{3}' and {4}='{5}' and {6}='{7}' and {8}='{9}' and {10}='{11}'",
                                                cTN,
                                                hTN,
                                                Enumerators.CLS_Enumerators.CLS_CFD33.IdBitComprobante.ToString(),
                                                intIdBitComprobante,
                                                Enumerators.CLS_Enumerators.CLS_gMaestraSAT.NoIdentificacio.ToString(),
                                                EscapeSql(comprobanteConcepto.NoIdentificacion),
                                                Enumerators.CLS_Enumerators.CLS_gMaestraSAT.Descripcion.ToString(),
                                                EscapeSql(comprobanteConcepto.Descripcion),
                                                Enumerators.CLS_Enumerators.CLS_gMaestraSAT.Cantidad.ToString(),
                                                comprobanteConcepto.Cantidad,
                                                Enumerators.CLS_Enumerators.CLS_gMaestraSAT.Importe.ToString(),
                                                comprobanteConcepto.Importe), ConnectionString);
                                            int idDetalle = 0;
                                            if (obj != null)
                                                idDetalle = Convert.ToInt32(obj);

                                            if (idDetalle > 0)
                                            {
                                                // Every traslado becomes a row with no merging, so
                                                // two identical traslados of one concepto produce
                                                // two rows with consecutive IdMovimiento values.
                                                if (comprobanteConcepto.Impuestos.Traslados != null && comprobanteConcepto.Impuestos.Traslados.Count > 0)
                                                {
                                                    foreach (var traslado in comprobanteConcepto.Impuestos.Traslados)
                                                    {
                                                        newrow = tabla_impuestosProducto.NewRow();
                                                        newrow[Enumerators.CLS_Enumerators.CLS_gMaestra.IdBook.ToString()] = bookInfo.Id;
                                                        newrow[Enumerators.CLS_Enumerators.CLS_gMaestra.FechaMod.ToString()] = DateTime.Now.ToString("yyyyMMdd");
                                                        newrow[Enumerators.CLS_Enumerators.CLS_gMaestra.Usuario.ToString()] = GLOBAL.gUsuario.Iniciales;
                                                        newrow[Enumerators.CLS_Enumerators.CLS_gMaestra.NB.ToString()] = 0;
                                                        newrow[Enumerators.CLS_Enumerators.CLS_gMaestra.UEN.ToString()] = 0;
                                                        newrow[Enumerators.CLS_Enumerators.CLS_gMaestra.Estado.ToString()] = 1;

                                                        newrow[Enumerators.CLS_Enumerators.CLS_gMaestra.IdMovimiento.ToString()] = LastIdInserted + j;

                                                        newrow[Enumerators.CLS_Enumerators.CLS_CFD33.CFD_Importe_Base.ToString()] = traslado.Base;
                                                        newrow[Enumerators.CLS_Enumerators.CLS_CFD33.IdBitComprobanteDet.ToString()] = idDetalle;
                                                        newrow[Enumerators.CLS_Enumerators.CLS_CFD33.CFD_Importe_Total.ToString()] = traslado.Importe;
                                                        newrow[Enumerators.CLS_Enumerators.CLS_gMaestraSAT.Impuesto.ToString()] = traslado.Impuesto.ToString();
                                                        newrow[Enumerators.CLS_Enumerators.CLS_gMaestraSAT.TasaOCuota.ToString()] = traslado.TasaOCuota;
                                                        newrow[Enumerators.CLS_Enumerators.CLS_CFD33.Tipo.ToString()] = Enumerators.CLS_Enumerators.CLS_Nomina12.E.ToString();
                                                        newrow[Enumerators.CLS_Enumerators.CLS_gMaestraSAT.TipoFactor.ToString()] = traslado.TipoFactor.ToString();
                                                        tabla_impuestosProducto.Rows.Add(newrow);
                                                        j++;
                                                    }
                                                }

                                                if (comprobanteConcepto.Impuestos.Retenciones != null && comprobanteConcepto.Impuestos.Retenciones.Count > 0)
                                                {
                                                    // Retenciones are written only when the concepto has
                                                    // no traslados. Otherwise a note is added to
                                                    // mensaje, guarded by a Contains check so it is
                                                    // added once per input row.
                                                    if (0 < comprobanteConcepto.Impuestos.Traslados.Count)
                                                    {
                                                        if (!mensaje.Contains(StringLookup.wk(996592749)))
                                                            mensaje += StringLookup.wk(996592648);
                                                    }
                                                    else
                                                    {
                                                        foreach (var retencion in comprobanteConcepto.Impuestos.Retenciones)
                                                        {
                                                            newrow = tabla_impuestosProducto.NewRow();
                                                            newrow[Enumerators.CLS_Enumerators.CLS_gMaestra.IdBook.ToString()] = bookInfo.Id;
                                                            newrow[Enumerators.CLS_Enumerators.CLS_gMaestra.FechaMod.ToString()] = DateTime.Now.ToString("yyyyMMdd");
                                                            newrow[Enumerators.CLS_Enumerators.CLS_gMaestra.Usuario.ToString()] = GLOBAL.gUsuario.Iniciales;
                                                            newrow[Enumerators.CLS_Enumerators.CLS_gMaestra.NB.ToString()] = 0;
                                                            newrow[Enumerators.CLS_Enumerators.CLS_gMaestra.UEN.ToString()] = 0;
                                                            newrow[Enumerators.CLS_Enumerators.CLS_gMaestra.Estado.ToString()] = 1;

                                                            newrow[Enumerators.CLS_Enumerators.CLS_gMaestra.IdMovimiento.ToString()] = LastIdInserted + j;

                                                            newrow[Enumerators.CLS_Enumerators.CLS_CFD33.CFD_Importe_Base.ToString()] = retencion.Base;
                                                            newrow[Enumerators.CLS_Enumerators.CLS_CFD33.IdBitComprobanteDet.ToString()] = idDetalle;
                                                            newrow[Enumerators.CLS_Enumerators.CLS_CFD33.CFD_Importe_Total.ToString()] = retencion.Importe;
                                                            newrow[Enumerators.CLS_Enumerators.CLS_gMaestraSAT.Impuesto.ToString()] = retencion.Impuesto.ToString();
                                                            newrow[Enumerators.CLS_Enumerators.CLS_gMaestraSAT.TasaOCuota.ToString()] = retencion.TasaOCuota;
                                                            newrow[Enumerators.CLS_Enumerators.CLS_CFD33.Tipo.ToString()] = Enumerators.CLS_Enumerators.CLS_Nomina12.D.ToString();
                                                            newrow[Enumerators.CLS_Enumerators.CLS_gMaestraSAT.TipoFactor.ToString()] = retencion.TipoFactor.ToString();
                                                            tabla_impuestosProducto.Rows.Add(newrow);
                                                            j++;
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }

                                // Flushes at maxImport counted rows or on the last input row. As
                                // in the buffered overload, a last row without conceptos leaves
                                // its batch to the check after the loop.
                                if (rows == maxImport || dt.Rows.Count == (i + 1))
                                {
                                    LastIdInserted = j;
                                    gMaestraSAT_DAL.GetFolio(this.BookName, LastIdInserted);
                                    LastIdInserted = gMaestraSAT_DAL.GetFolioOnly(this.BookName);

                                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "DoWork", MssgGral = "Actualizando datos de la BD. ", MssgDet = string.Format("Espere un momento...\r\n") });
                                    InsertBulkImpuestosProductos(tabla_impuestosProducto, headerTableName);
                                    tabla_impuestosProducto = gMaestraSAT_BAL.GetTableSchema(this.BookName, "TableImpuestosProductos");

                                    j = 0;
                                    rows = 0;
                                }
                            }
                            // Counted even when the voucher has no conceptos. A row whose try
                            // block failed earlier is not counted.
                            rows++;
                            // When no note was gathered, a default message is sent, so every
                            // counted row reports one.
                            if (string.IsNullOrWhiteSpace(mensaje))
                                mensaje = StringLookup.wk(996439139);
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "BarStatus", BoolValue = true, Obj = row_impuestosProducto, MssgGral = mensaje });
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "BarCount", IntValue = i });
                        }
                        catch (Exception ex)
                        {
                            // A failure in one voucher is appended to its message and reported
                            // with a null Obj, and the loop continues. Rows already added for
                            // earlier conceptos of that voucher stay in the batch table and are
                            // written with the next flush, and rows is not raised for the failed
                            // row.
                            mensaje += ex.Message;
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "BarStatus", BoolValue = true, Obj = null, MssgGral = mensaje });
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "BarCount", IntValue = i });
                        }
                    }
                    // Leftover rows are written after the loop. The folio receives the final batch
                    // size and is not read again.
                    if (tabla_impuestosProducto.Rows.Count > 0)
                    {
                        LastIdInserted = j;
                        gMaestraSAT_DAL.GetFolio(this.BookName, LastIdInserted);
                        InsertBulkImpuestosProductos(tabla_impuestosProducto, headerTableName);
                    }
                }

                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "End" });
                return;
            }
            catch (Exception _ex)
            {
                CLS_FileAccess.WriteTextFile("CLS_ImpuestoProductoDAL", _ex.Message);
                if (CallBack.CancellationPending)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "Cancel" });
                }
                else
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "End", StrValue = string.Format("{0}", _ex.Message) });
                }
                return;
            }
            finally
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "Finally" });
            }
        }

        /// <summary>
        /// Builds a UUID listing with optional filters, each appended through its own format
        /// string. Origin is always applied, UUIDs when not blank, and year and month when above 0.
        /// A month above 12 makes GetMonth throw. The UUIDs text goes into its format string as
        /// given, so the caller supplies it in the form that string expects.
        /// </summary>
        public DataTable ObtenerXMLS(int Year, int Month, string Origin, string UUIDs)
        {
            try
            {
                var sb = new StringBuilder();
                sb.Append(string.Format(StringLookup.wk(996592674), Enumerators.CLS_Enumerators.CLS_Names_Enums.SchemaDocsEnums.Procnasa.ToString(), Enumerators.CLS_Enumerators.CLS_CFD33.UUID.ToString()));
                sb.Append(string.Format("FROM {0} ", new CLS_gMaestraSAT_DAL().BookName));
                sb.Append(string.Format(StringLookup.wk(996593052), StringLookup.wk(996426616), EscapeSql(Origin)));
                if (!string.IsNullOrWhiteSpace(UUIDs))
                {
                    sb.Append(string.Format(StringLookup.wk(996593027), Enumerators.CLS_Enumerators.CLS_CFD33.UUID.ToString(), UUIDs));
                }
                // A year of 0 or below leaves the year filter out, and the month filter below
                // follows the same rule.
                if (Year > 0)
                {
                    sb.Append(string.Format(StringLookup.wk(996593067), StringLookup.wk(996460146), Year));
                }
                if (Month > 0)
                {
                    sb.Append(string.Format(StringLookup.wk(996592982), StringLookup.wk(996460132), GetMonth(Month)));
                }

                return SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString, 999);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Error al obtener archivos xml.\r\n{0}", ex.Message));
            }
        }

        /// <summary>
        /// Sets IdDetalle of rows in this book's header table to the IdMovimiento of the matching
        /// detail row. Rows are matched on voucher id, NoIdentificacio and Descripcion among detail
        /// rows with Estado 1. The statement runs on the caller's transaction, which this method
        /// never commits, rolls back or replaces, so the caller decides the outcome. When several
        /// detail rows match one row, SQL Server applies one of them with no defined order.
        /// </summary>
        public void UpdateIdDetalle(string comprobanteDetTableName, ref SqlTransaction transacConnection)
        {
            try
            {
                var sb = new StringBuilder();
                // BookTableName is the header table resolved in the constructor; the detail table
                // name comes from the caller.
                sb.AppendLine("UPDATE dh SET dh.IdDetalle = det.IdMovimiento FROM " + BookTableName + " dh ");
                sb.AppendLine("INNER JOIN " + comprobanteDetTableName + "  det ON ");
                sb.AppendLine("det.IdBitComprobante = dh.IdBitComprobante WHERE det.NoIdentificacio = dh.NoIdentificacio AND det.Descripcion = dh.Descripcion AND det.Estado = 1 ");
                sb.AppendLine();

                SqlHelper.ExecuteDatatable(sb.ToString(), transacConnection);
            }
            catch (Exception ex)
            {
                throw new Exception("Error al actualizar IdDetalle. \r\n" + ex.Message);
            }
        }

        /// <summary>
        /// Lists the rows selected by the UUIDs text, using the same select and table as the other
        /// listings, with the text placed into the filter as given.
        /// </summary>
        public DataTable GetXmlsUuid(string UUIDs)
        {
            try
            {
                var sb = new StringBuilder();
                sb.Append(string.Format(StringLookup.wk(996593225), Enumerators.CLS_Enumerators.CLS_Names_Enums.SchemaDocsEnums.Procnasa.ToString(), Enumerators.CLS_Enumerators.CLS_CFD33.UUID.ToString()));
                sb.Append(string.Format("FROM {0} ", new CLS_gMaestraSAT_DAL().BookName));
                sb.Append(string.Format(StringLookup.wk(996593259), Enumerators.CLS_Enumerators.CLS_CFD33.UUID.ToString(), UUIDs));

                return SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString, 999);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Error al obtener archivos xml.\r\n{0}", ex.Message));
            }
        }

        /// <summary>
        /// Same processing as the unbuffered GuardaImpuestosDeLosProductos, with blocks of up to
        /// 1000 rows and progress sent to the callback argument instead of the CallBack field. It
        /// fires StartDoWork with a message before each block is sent and BarCount for every row,
        /// and it sends no End, Cancel or Finally. Failures are logged and rethrown with message
        /// and stack trace, so the caller must handle them.
        /// </summary>
        public void ImpuestosDeLosProductosBradevik(int Total, DataTable dt, CLS_BackgroundCallBack callback)
        {
            try
            {
                LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MAESTRA = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
                MAESTRA.ConnectionString = ConnectionString;
                string headerTableName = MAESTRA.GetHeaderTableName(this.BookName);

                if (dt != null && dt.Rows.Count > 0 && dt.Columns.Contains("UUIDCFD"))
                {
                    // As in the 500-row overload, every input row counts. The first block holds
                    // 1000 rows and, because j is raised to 1 right after each reset, later blocks
                    // hold 999.
                    var bloques = 1000;

                    var sw = new StringBuilder();
                    var tras = new StringBuilder();
                    var reten = new StringBuilder();
                    var borrados = new StringBuilder();
                    var auxiliares = new StringBuilder();
                    var percepciones = new StringBuilder();

                    int j = 0;
                    for (int i = 0; i < dt.Rows.Count; i++)
                    {
                        var row = dt.Rows[i];

                        // Obtenciones de UUID
                        string UUID = row["UUIDCFD"].ToString().Trim();
                        int intIdBitComprobante = Convert.ToInt32(row[Enumerators.CLS_Enumerators.CLS_CFD33.IdBitComprobante.ToString()]);

                        // Obtenemos el XML
                        string xmlSource;
                        string xmlString = string.Empty;
                        xmlSource = Convert.ToString(SqlHelper.ExecuteScalar(string.Format("SELECT {0} FROM {1} WHERE {2} = '{3}'",
                            Enumerators.CLS_Enumerators.CLS_CFD33.BitXml.ToString(),
                            Enumerators.CLS_Enumerators.CLS_Names_Enums.TablesEnum.BitCfdi.ToString(),
                            Enumerators.CLS_Enumerators.CLS_CFD33.UUID.ToString(),
                            EscapeSql(UUID)), ConnectionString, 999));
                        xmlString = string.Empty;
                        if (xmlSource != null)
                            xmlString = xmlSource.ToString().Trim();

                        if (!string.IsNullOrEmpty(xmlString))
                        {
                            // XML del Comprobante
                            Satelites.Zalrevik.Core.EntityObjects.cfdv3_3.Comprobante Comprobante = Satelites.Zalrevik.Core.EntityObjects.cfdv3_3.Comprobante.Deserialize(xmlString);
                            if (Comprobante != null && Comprobante.Conceptos != null && Comprobante.Conceptos.Count > 0)
                            {
                                string headerTable = MAESTRA.GetHeaderTableName(Enumerators.CLS_Enumerators.CLS_Names_Enums.BookNamesEnum.Comprobante_EMITIDO.ToString());
                                string dethTable = MAESTRA.GetDetailTableName(Enumerators.CLS_Enumerators.CLS_Names_Enums.BookNamesEnum.Comprobante_EMITIDO.ToString());
                                var dtbitacoradets = SqlHelper.ExecuteDatatable(string.Format(StringLookup.wk(996591341),
                                    dethTable,
                                    headerTable,
                                    Enumerators.CLS_Enumerators.CLS_CFD33.IdBitComprobante.ToString(),
                                    intIdBitComprobante), ConnectionString, 999);

                                // Advances as in the 500-row overload: at once for untaxed
                                // conceptos, and for taxed ones only when a detail id was found.
                                int count = 0;
                                foreach (Zalrevik.Core.EntityObjects.cfdv3_3.ComprobanteConcepto comprobanteConcepto in Comprobante.Conceptos)
                                {
                                    var info = new { DetalleId = 0 };
                                    if (comprobanteConcepto.Impuestos == null)
                                    {
                                        count++;
                                    }
                                    else if (comprobanteConcepto.Impuestos.Traslados == null && comprobanteConcepto.Impuestos.Retenciones == null)
                                    {
                                        count++;
                                    }
                                    else if (comprobanteConcepto.Impuestos.Traslados.Count <= 0 && comprobanteConcepto.Impuestos.Retenciones.Count <= 0)
                                    {
                                        count++;
                                    }
                                    else
                                    {
                                        var obj = SqlHelper.ExecuteDatatable(string.Format(StringLookup.wk(996591214),
                                            dethTable,
                                            headerTable,
                                            Enumerators.CLS_Enumerators.CLS_CFD33.IdBitComprobante.ToString(),
                                            intIdBitComprobante,
                                            Enumerators.CLS_Enumerators.CLS_gMaestraSAT.NoIdentificacio.ToString(),
                                            EscapeSql(comprobanteConcepto.NoIdentificacion),
                                            Enumerators.CLS_Enumerators.CLS_gMaestraSAT.Descripcion.ToString(),
                                            EscapeSql(comprobanteConcepto.Descripcion)), ConnectionString, 999);

                                        info = new { DetalleId = 0 };
                                        if (obj != null && obj.Rows.Count > 0)
                                        {
                                            // With several candidates, the positional row of
                                            // dtbitacoradets decides, and a single candidate is
                                            // used directly.
                                            if (obj.Rows.Count > 1)
                                            {
                                                if (dtbitacoradets != null && dtbitacoradets.Rows.Count > 0)
                                                    info = new { DetalleId = Convert.ToInt32(dtbitacoradets.Rows[count][0]) };
                                                else
                                                    info = new { DetalleId = Convert.ToInt32(obj.Rows[0][0]) };
                                            }
                                            else
                                            {
                                                info = new { DetalleId = Convert.ToInt32(obj.Rows[0][0]) };
                                            }
                                        }

                                        if (info.DetalleId > 0)
                                        {
                                            var listconcepto = new List<CLS_ImpuestoProductoInfo>();

                                            //recorremos los traslado del XML
                                            if (comprobanteConcepto.Impuestos.Traslados != null && comprobanteConcepto.Impuestos.Traslados.Count > 0)
                                            {
                                                foreach (var ite in comprobanteConcepto.Impuestos.Traslados)
                                                {
                                                    var traslado = new { ite_t = ite, info_t = info };
                                                    var buscarimpuesto = listconcepto.Find(et =>
                                                        et.IdDetalle == traslado.info_t.DetalleId &&
                                                        string.Compare(et.Impuesto, traslado.ite_t.Impuesto.ToString(), true) == 0 &&
                                                        et.TasaOCuota == traslado.ite_t.TasaOCuota &&
                                                        string.Compare(et.Tipo, Enumerators.CLS_Enumerators.CLS_Nomina12.E.ToString(), true) == 0 &&
                                                        string.Compare(et.TipoFactor, traslado.ite_t.TipoFactor.ToString(), true) == 0);

                                                    if (buscarimpuesto == null)
                                                    {
                                                        listconcepto.Add(
                                                            new CLS_ImpuestoProductoInfo()
                                                            {
                                                                Base = traslado.ite_t.Base,
                                                                IdDetalle = traslado.info_t.DetalleId,
                                                                Importe = traslado.ite_t.Importe,
                                                                Impuesto = traslado.ite_t.Impuesto.ToString(),
                                                                TasaOCuota = traslado.ite_t.TasaOCuota,
                                                                Tipo = Enumerators.CLS_Enumerators.CLS_Nomina12.E.ToString(),
                                                                TipoFactor = traslado.ite_t.TipoFactor.ToString()
                                                            });
                                                    }
                                                    else
                                                    {
                                                        buscarimpuesto.Importe += traslado.ite_t.Importe;
                                                    }
                                                }
                                            }

                                            if (comprobanteConcepto.Impuestos.Retenciones != null && comprobanteConcepto.Impuestos.Retenciones.Count > 0)
                                            {
                                                foreach (var ite in comprobanteConcepto.Impuestos.Retenciones)
                                                {
                                                    var retencion = new { ite_t = ite, info_t = info };
                                                    var buscarimpuesto = listconcepto.Find(et =>
                                                        et.IdDetalle == retencion.info_t.DetalleId &&
                                                        string.Compare(et.Impuesto, retencion.ite_t.Impuesto.ToString(), true) == 0 &&
                                                        et.TasaOCuota == retencion.ite_t.TasaOCuota &&
                                                        string.Compare(et.Tipo, Enumerators.CLS_Enumerators.CLS_Nomina12.D.ToString(), true) == 0 &&
                                                        string.Compare(et.TipoFactor, retencion.ite_t.TipoFactor.ToString(), true) == 0);

                                                    if (buscarimpuesto == null)
                                                    {
                                                        listconcepto.Add(
                                                            new CLS_ImpuestoProductoInfo()
                                                            {
                                                                Base = retencion.ite_t.Base,
                                                                IdDetalle = retencion.info_t.DetalleId,
                                                                Importe = retencion.ite_t.Importe,
                                                                Impuesto = retencion.ite_t.Impuesto.ToString(),
                                                                TasaOCuota = retencion.ite_t.TasaOCuota,
                                                                Tipo = Enumerators.CLS_Enumerators.CLS_Nomina12.D.ToString(),
                                                                TipoFactor = retencion.ite_t.TipoFactor.ToString()
                                                            });
                                                    }
                                                    else
                                                    {
                                                        buscarimpuesto.Importe += retencion.ite_t.Importe;
                                                    }
                                                }
                                            }

                                            #region
                                            if (listconcepto.Count > 0)
                                            {
                                                foreach (CLS_ImpuestoProductoInfo it in listconcepto)
                                                {
                                                    var sb2 = new StringBuilder();
                                                    sb2.AppendLine(string.Format(StringLookup.wk(996591595), headerTableName, it.IdDetalle));
                                                    borrados.AppendLine(sb2.ToString());
                                                }

                                                foreach (CLS_ImpuestoProductoInfo it in listconcepto)
                                                {
                                                    var sb1 = new StringBuilder();
                                                    sb1.AppendLine(string.Format(StringLookup.wk(996591491), headerTableName, it.IdDetalle, it.Tipo, it.Impuesto, it.TipoFactor, it.TasaOCuota));
                                                    sb1.AppendLine(StringLookup.wk(996590636));
                                                    sb1.AppendLine(string.Format(StringLookup.wk(996590624),
                                                        headerTableName,
                                                        Enumerators.CLS_Enumerators.CLS_gMaestra.IdMovimiento.ToString(),
                                                        Enumerators.CLS_Enumerators.CLS_CFD33.IdBitComprobanteDet.ToString(),
                                                        Enumerators.CLS_Enumerators.CLS_CFD33.Tipo.ToString(),
                                                        Enumerators.CLS_Enumerators.CLS_gMaestraSAT.Impuesto.ToString(),
                                                        Enumerators.CLS_Enumerators.CLS_gMaestraSAT.TipoFactor.ToString(),
                                                        Enumerators.CLS_Enumerators.CLS_gMaestraSAT.TasaOCuota.ToString(),
                                                        Enumerators.CLS_Enumerators.CLS_CFD33.CFD_Importe_Base.ToString(),
                                                        Enumerators.CLS_Enumerators.CLS_CFD33.CFD_Importe_Total.ToString()));
                                                    sb1.AppendLine(string.Format(StringLookup.wk(996591007), it.IdDetalle, it.Tipo, it.Impuesto, it.TipoFactor, it.TasaOCuota, it.Base, it.Importe));
                                                    sb1.AppendLine(StringLookup.wk(996590937));
                                                    sb1.AppendLine(StringLookup.wk(996590959));
                                                    sw.AppendLine(sb1.ToString());
                                                }
                                            }
                                            #endregion
                                            count++;
                                        }
                                    }
                                }

                                #region
                                var sb2a = new StringBuilder();
                                sb2a.AppendLine(string.Format(StringLookup.wk(996591406), Convert.ToInt32(intIdBitComprobante)));
                                auxiliares.AppendLine(sb2a.ToString());

                                var sb2b = new StringBuilder();
                                sb2b.AppendLine(string.Format(StringLookup.wk(996589806), Convert.ToInt32(intIdBitComprobante)));
                                percepciones.AppendLine(sb2b.ToString());

                                //traslados comun
                                foreach (Satelites.Zalrevik.Core.EntityObjects.cfdv3_3.ComprobanteImpuestosTraslado comprob in Comprobante.Impuestos.Traslados)
                                {
                                    var tmpt = new StringBuilder();                                        
                                    var nombre_impuesto = string.Empty;

                                    switch (comprob.Impuesto)
                                    {
                                        case Enumerators.CLS_Enumerators.CLS_CFD33.IVA:
                                        case Enumerators.CLS_Enumerators.CLS_CFD33.ISH:
                                            nombre_impuesto = Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.IVA.ToString();
                                            break;
                                        case Enumerators.CLS_Enumerators.CLS_CFD33.IEPS:
                                        case Enumerators.CLS_Enumerators.CLS_CFD33.IPS:
                                            nombre_impuesto = Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.IEPS.ToString();
                                            break;
                                        case Enumerators.CLS_Enumerators.CLS_CFD33.ISR:
                                            nombre_impuesto = Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.ISR.ToString();
                                            break;
                                    }
                                    tmpt.AppendLine(StringLookup.wk(996589740));
                                    tmpt.AppendLine(string.Format(StringLookup.wk(996589629), GLOBAL.gUsuario.Login, nombre_impuesto, comprob.TipoFactor.ToString(), intIdBitComprobante, comprob.TasaOCuota, comprob.Importe));
                                    tmpt.AppendLine(StringLookup.wk(996590937));
                                    tras.AppendLine(tmpt.ToString());
                                }

                                //retenciones comun
                                foreach (Satelites.Zalrevik.Core.EntityObjects.cfdv3_3.ComprobanteImpuestosRetencion comprob in Comprobante.Impuestos.Retenciones)
                                {
                                    var tmpr = new StringBuilder();                                        
                                    var nombre_impuesto = string.Empty;

                                    switch (comprob.Impuesto)
                                    {
                                        case Enumerators.CLS_Enumerators.CLS_CFD33.IVA:
                                        case Enumerators.CLS_Enumerators.CLS_CFD33.ISH:
                                            nombre_impuesto = Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.IVA.ToString();
                                            break;

                                        case Enumerators.CLS_Enumerators.CLS_CFD33.IEPS:
                                        case Enumerators.CLS_Enumerators.CLS_CFD33.IPS:
                                            nombre_impuesto = Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.IEPS.ToString();
                                            break;
                                        case Enumerators.CLS_Enumerators.CLS_CFD33.ISR:
                                            nombre_impuesto = Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.ISR.ToString();
                                            break;
                                    }

                                    tmpr.AppendLine(StringLookup.wk(996590075));
                                    tmpr.AppendLine(string.Format(StringLookup.wk(996589915), GLOBAL.gUsuario.Login, nombre_impuesto, intIdBitComprobante, comprob.Importe));
                                    tmpr.AppendLine(StringLookup.wk(996590937));
                                    reten.AppendLine(tmpr.ToString());
                                }

                                foreach (System.Xml.XmlElement it in Comprobante.Complemento.Any)
                                {
                                    if (it.Name == Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.Nomina12.ToString())
                                    {
                                        if (it.GetElementsByTagName(Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.Percepciones.ToString()).Count > 0)
                                        {
                                            for (int i2 = 0; i2 < it.GetElementsByTagName(Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.Percepciones.ToString()).Count; i2++)
                                            {
                                                var XmlR2 = new XmlTextReader(it.GetElementsByTagName(Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.Percepciones.ToString()).Item(i2).OuterXml, XmlNodeType.Element, null);
                                                var ds1 = new DataSet();
                                                ds1.ReadXml(XmlR2);
                                                foreach (DataRow row2 in ds1.Tables[0].Rows)
                                                {
                                                    var tmpt2 = new StringBuilder(StringLookup.wk(996589740));
                                                    tmpt2.AppendLine();
                                                    tmpt2.AppendLine(string.Format(StringLookup.wk(996589629),
                                                        GLOBAL.gUsuario.Login,
                                                        EscapeSql(row2[Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.TipoPercepcion.ToString()].ToString()),
                                                        string.Empty,
                                                        intIdBitComprobante,
                                                        Convert.ToDecimal(row2[Enumerators.CLS_Enumerators.CLS_Nomina12.ImporteGravado.ToString()].ToString()),
                                                        Convert.ToDecimal(row2[Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.Importe.ToString()].ToString())));
                                                    tmpt2.AppendLine(StringLookup.wk(996590937));
                                                    tras.AppendLine(tmpt2.ToString());
                                                }
                                            }
                                        }

                                        if (it.GetElementsByTagName(Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.OtrosPagos.ToString()).Count > 0)
                                        {
                                            for (int i2 = 0; i2 < it.GetElementsByTagName(Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.OtrosPagos.ToString()).Count; i2++)
                                            {
                                                var XmlR2 = new XmlTextReader(it.GetElementsByTagName(Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.OtrosPagos.ToString()).Item(i2).OuterXml, XmlNodeType.Element, null);
                                                var ds1 = new DataSet();
                                                ds1.ReadXml(XmlR2);
                                                foreach (DataRow row2 in ds1.Tables[0].Rows)
                                                {
                                                    var tmpt2 = new StringBuilder(StringLookup.wk(996590075));
                                                    tmpt2.AppendLine();
                                                    tmpt2.AppendLine(string.Format(StringLookup.wk(996589841),
                                                        GLOBAL.gUsuario.Login,
                                                        EscapeSql(row2[Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.TipoOtroPago.ToString()].ToString()),
                                                        intIdBitComprobante,
                                                        Convert.ToDecimal(row2[Enumerators.CLS_Enumerators.CLS_Names_Enums.Fields1.Importe.ToString()].ToString())));
                                                    tmpt2.AppendLine(StringLookup.wk(996590937));
                                                    reten.AppendLine(tmpt2.ToString());
                                                }
                                            }
                                        }
                                    }
                                }
                                #endregion
                            }
                        }

                        #region
                        // The six builders are sent in the same order as in the 500-row overload:
                        // borrados first, then sw, auxiliares, percepciones, tras and reten.
                        if (j == bloques - 1 || i == dt.Rows.Count - 1)
                        {
                            callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "StartDoWork", MssgGral = "Construyendo cadena de impuestos...", MssgDet = "Espere un momento..." });
                            EjecutarQueryBulkImpuestos_D_MIMO(borrados);
                            EjecutarQueryBulkImpuestos_D_MIMO(sw);
                            EjecutarQueryBulkImpuestos_D_MIMO(auxiliares);
                            EjecutarQueryBulkImpuestos_D_MIMO(percepciones);
                            EjecutarQueryBulkImpuestos_D_MIMO(tras);
                            EjecutarQueryBulkImpuestos_D_MIMO(reten);
                            sw = new StringBuilder();
                            borrados = new StringBuilder();
                            auxiliares = new StringBuilder();
                            percepciones = new StringBuilder();
                            tras = new StringBuilder();
                            reten = new StringBuilder();
                            j = 0;
                        }
                        #endregion
                        j++;
                        // StrValue carries Total so the listener can show the zero-based index
                        // against the total it was given.
                        callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "BarCount", IntValue = i, StrValue = Total.ToString() });
                    }
                }
            }
            catch (Exception ex)
            {
                CLS_FileAccess.WriteTextFile("CLS_ImpuestoProductoDAL", ex.Message);
                // The log gets only the message. The rethrown exception's text is built from the
                // message, an appended lookup value and the stack trace.
                throw new Exception(string.Format(StringLookup.wk(996593623), ex.Message + StringLookup.wk(996593647), ex.StackTrace));
            }
        }   
    }
}
