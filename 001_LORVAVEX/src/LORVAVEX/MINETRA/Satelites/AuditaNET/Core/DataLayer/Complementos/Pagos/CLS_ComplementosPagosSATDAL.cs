/*
 * Reprocesses stored payment XML receipts for SAT book records and maintains the custom fields of
 * the payment sub-books. actualizarComplementosPago walks a table of UUIDs, loads each stored XML,
 * parses it as version 3.3 or the older model, extracts its payments through GetPagosModificar and
 * saves them through CLS_gMaestraSAT_DAL.Save2CP, reporting progress through CallBack. Both
 * GetXMLSinPagos overloads query stored payment-type receipts. The CheckFields methods make sure
 * each sub-book has template records and matching table columns. Every SQL statement is built by
 * string formatting, and physical table names come from CLS_MAESTRA.GetHeaderTableName with a book
 * name from the BookName properties.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3;
using LORVAVEX.PROCNASA;
using LORVAVEX.PROCNASA.BackgroundTask;
using LORVAVEX.PROCNASA.DataAccess;
using static LORVAVEX.PROCNASA.GLOBAL;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;
using System.Xml;
using Doc = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Complementos.Pagos
{
	/// <summary>
	/// This class is used to work with 
	/// <see cref="Pagos.CLS_ComplementosPagosSATInfo">
	/// Pagos.CLS_ComplementosPagosSATInfo
	/// </see>
	/// business entity.
	/// </summary>
	public class CLS_ComplementosPagosSATDAL : CLS_ComplementosPagosDAL
	{
		/// <summary>
		/// Receives every status message of actualizarComplementosPago, including the one in its
		/// finally block, so it must be assigned before that method is called.
		/// </summary>
		public CLS_BackgroundCallBack CallBack;

		/// <summary>
		/// Contains the custom field names defined by the user.
		/// </summary>
		CLS_ComplementosPagosSATFieldsName _fieldsName = new CLS_ComplementosPagosSATFieldsName();

		/// <summary>
		/// Contains the custom field names defined by the user.
		/// </summary>
		CLS_PagoSATFieldsName _fieldsName2 = new CLS_PagoSATFieldsName();

		/// <summary>
		/// Contains the custom field names defined by the user.
		/// </summary>
		CLS_DoctoRelacionadoSATFieldsName _fieldsName3 = new CLS_DoctoRelacionadoSATFieldsName();

		/// <summary>
		/// Contains the custom field names defined by the user.
		/// </summary>
		CLS_ImpuestosSATFieldsName _fieldsName4 = new CLS_ImpuestosSATFieldsName();

		/// <summary>
		/// Contains the custom field names defined by the user.
		/// </summary>
		CLS_RetencionSATFieldsName _fieldsName5 = new CLS_RetencionSATFieldsName();

		/// <summary>
		/// Contains the custom field names defined by the user.
		/// </summary>
		CLS_TrasladoSATFieldsName _fieldsName6 = new CLS_TrasladoSATFieldsName();

		public CLS_ComplementosPagosSATDAL() { }

		/// <summary>
		/// These names are passed to CLS_MAESTRA.GetHeaderTableName and are matched against
		/// BOOK_NAME in Book_Template to resolve each sub-book's physical table and template.
		/// </summary>
		public override string BookName { get { return "Complementos de Pagos SAT"; } }
		public override string BookName2 { get { return "Pagos SAT"; } }
		public override string BookName3 { get { return "Doctos Relacionados SAT"; } }
		public override string BookName4 { get { return "Impuestos SAT"; } }
		public override string BookName5 { get { return "Retenciones SAT"; } }
		public override string BookName6 { get { return "Traslados SAT"; } }
		/// <summary>
		/// Each override returns the matching field-name instance created with this object, so the
		/// base class works with the SAT field names.
		/// </summary>
		public override CLS_ComplementosPagosInfo.FieldNames FieldName { get { return _fieldsName; } }
		public override CLS_Pago.FieldNames FieldName2 { get { return _fieldsName2; } }
		public override CLS_DoctoRelacionado.FieldNames FieldName3 { get { return _fieldsName3; } }
		public override CLS_Impuestos.FieldNames FieldName4 { get { return _fieldsName4; } }
		public override CLS_Retencion.FieldNames FieldName5 { get { return _fieldsName5; } }
		public override CLS_Traslado.FieldNames FieldName6 { get { return _fieldsName6; } }

		/// <summary>
		/// Doubles every single quote so the value can sit inside a quoted SQL literal; for example
		/// a'b becomes a''b. Null stays null, and string.Format then writes it as empty text.
		/// </summary>
		private static string EscapeSqlValue(string value)
		{
			return value == null ? null : value.Replace("'", "''");
		}

		/// <summary>
		/// Reads the UUIDSAT column of dt and rebuilds the payment records of each listed receipt.
		/// A failure on one row is reported and the loop goes on with the next row; only a failure
		/// outside the loop ends the run early.
		/// </summary>
		public void actualizarComplementosPago(DataTable dt)
		{
			CLS_MAESTRA objMaestra = new CLS_MAESTRA();
			CLS_gMaestraSAT_BAL objMaestraSatBAL = new CLS_gMaestraSAT_BAL();
			CLS_gMaestraSAT_DAL objMaestraSatDAL = new CLS_gMaestraSAT_DAL();
			CLS_gMaestraInfo gMaestraNuevo = new CLS_gMaestraInfo();
			CLS_gComprobanteInfo gComprobanteNuevoBE = null;
			CLS_CompaniaBAL objCompanyBAL = new CLS_CompaniaBAL();
			CLS_GeneralConfig_BAL objGeneralConfigBAL = new CLS_GeneralConfig_BAL();
			CLS_GeneralConfig_Info objGeneralConfigInfo = new CLS_GeneralConfig_Info();

			try
			{
				// The company data, general configuration, default groupings and company list are
				// loaded once and shared by every row through objXML.
				CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "Recalculando Agrupaciones" });
				CLS_CompaniaInfo objCompania = objCompanyBAL.GetCompaniaInfo();
				objGeneralConfigInfo = objGeneralConfigBAL.GetGeneralConfigInfo();
				List<CLS_AgrupacionesInfo> AgrupList = new CLS_AgrupacionesSAT_BAL().GetAgreupacionesDefault();
				List<CLS_CompConInfo> lstCompCon = new CLS_ComConBAL().GetEntityObjects();
				CLS_IoXML_BAL objXML = new CLS_IoXML_BAL { FacturakInfo = objCompania, GralConfig = objGeneralConfigInfo, AgrupacionesList = AgrupList, CompanyList = lstCompCon };
				List<string> lstUUIDSAT = new List<string>();
				string UUIDSAT = string.Empty;
				// A null table, an empty table or a table without a UUIDSAT column skips the loop,
				// and the run reports "Completo" at once.
				if (dt != null && dt.Rows.Count > 0 && dt.Columns.Contains("UUIDSAT"))
				{
					for (int i = 0; i < dt.Rows.Count; i++)
					{
						//Instanciar lista
						List<CLS_PagoSATInfo> lstValorNuevo = new List<CLS_PagoSATInfo>();

						//Instanciar informacion Bitacora
						CLS_BitacoraInfo objBitacora = new CLS_BitacoraInfo();
						// The per-row try keeps one bad receipt from stopping the rest of the
						// batch.
						try
						{
							UUIDSAT = dt.Rows[i]["UUIDSAT"].ToString().Trim();
							// Reads the stored XML text of the receipt whose UUID column equals
							// the row's value; the UUID is escaped before it is placed in the
							// quoted literal.
							var XML = SqlHelper.ExecuteScalar((string.Format("Select {0} from {1} Where [{2}] = '{3}'", CLS_gMaestraSAT_DAL.FieldNameXML, CLS_gMaestraSAT_DAL.DataBaseName, CLS_gMaestraSAT_DAL.FieldNameUUIDSAT, EscapeSqlValue(UUIDSAT))), ConnectionString).ToString();

							string sXML = string.Empty;

							if (XML != null)
							{
								sXML = XML.ToString().Trim();
							}

							// Rows whose XML is empty or fails objXML.IsValid are skipped
							// silently, with no error message.
							if (!string.IsNullOrEmpty(sXML) && objXML.IsValid(sXML, ""))
							{
								gMaestraNuevo = new CLS_gMaestraInfo();
								gMaestraNuevo.XML = sXML;
								// A base comprobante object is built from the raw XML first, and
								// the version-specific branch below then fills it further.
								gComprobanteNuevoBE = CLS_IoXMLBAL.CreategComprobanteObject(null, gMaestraNuevo, 0);

								Doc.Comprobante comprobanteNuevoInfo3_3 = new Doc.Comprobante();
								LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante comprobanteNuevoInfo = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante();


								// Only version 3.3 receipts are parsed for payments; every other
								// version takes the older model and leaves lstValorNuevo empty.
								if (objMaestraSatBAL.GetVersionComprobante(gMaestraNuevo.XML) == "3.3")
								{
									comprobanteNuevoInfo3_3 = Doc.Comprobante.Deserialize(sXML);
									gMaestraNuevo = objXML.GetXMLInfo3_3(gMaestraNuevo, comprobanteNuevoInfo3_3, objBitacora);
									objXML.SetRetencionesLocales33(comprobanteNuevoInfo3_3);
									gComprobanteNuevoBE = CLS_IoXML_BAL.CreategComprobanteObject3_3(gComprobanteNuevoBE, comprobanteNuevoInfo3_3, sXML, "");
									// From here UUIDSAT holds the UUID read from the XML, which is
									// the value used in the ParcialFiscal query and in error
									// messages.
									UUIDSAT = gMaestraNuevo.uuid;
									if (comprobanteNuevoInfo3_3 != null)
									{
										lstValorNuevo = GetPagosModificar(comprobanteNuevoInfo3_3);
									}
								}
								else
								{
									comprobanteNuevoInfo = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante.Deserialize(sXML);
									gMaestraNuevo = objXML.GetXMLInfo(gMaestraNuevo, comprobanteNuevoInfo, objBitacora);
									objXML.SetImpuestoISH(ref gMaestraNuevo, comprobanteNuevoInfo);
									gComprobanteNuevoBE = CLS_IoXML_BAL.CreategComprobanteObject(gComprobanteNuevoBE, comprobanteNuevoInfo, sXML, "");
									UUIDSAT = gMaestraNuevo.uuid;
								}

								string nombreTablaPago = objMaestra.GetHeaderTableName(BookName2);
								string nombreTablaDoctoRelacionado = objMaestra.GetHeaderTableName(BookName3);
								string nombreTablaImpuestos = objMaestra.GetHeaderTableName(BookName4);
								string nombreTablaRetenciones = objMaestra.GetHeaderTableName(BookName5);
								string nombreTablaTraslados = objMaestra.GetHeaderTableName(BookName6);


								int iRegistrosAct = 0;
								// With no payments found, Save2CP runs once with the empty list,
								// so the receipt itself is still saved.
								if (lstValorNuevo.Count == 0)
								{
									objMaestraSatDAL.Save2CP(
										gMaestraNuevo,
										gComprobanteNuevoBE,
										nombreTablaPago,
										nombreTablaDoctoRelacionado,
										nombreTablaImpuestos,
										nombreTablaRetenciones,
										nombreTablaTraslados,
										ref iRegistrosAct,
										lstValorNuevo);
								}
								else
								{
									// Takes the highest ParcialFiscal already stored for this
									// UUID, counting nulls as 0, so the suffixes made below start
									// past the existing ones.
									var iMax = SqlHelper.ExecuteScalar(string.Format("Select ISNULL(Max(ISNULL(ParcialFiscal, 0)),0) AS MAX from {0} Where [{1}] = '{2}'", CLS_gMaestraSAT_DAL.DataBaseName, CLS_gMaestraSAT_DAL.FieldNameUUIDSAT, EscapeSqlValue(UUIDSAT)), ConnectionString).ToString();
									// The original UUID is kept here because gMaestraNuevo.uuid is
									// overwritten inside the loop.
									string guid = gMaestraNuevo.uuid;
									// Each payment is saved in a separate Save2CP call with a
									// one-item list. The first keeps the original UUID; payment I
									// > 0 gets "uuid_(I + max)". For example, with a stored max of
									// 0 and three payments the UUIDs are uuid, uuid_1 and uuid_2;
									// with a max of 2 they are uuid, uuid_3 and uuid_4.
									for (int I = 0; I < lstValorNuevo.Count; I++)
									{
										List<CLS_PagoSATInfo> lstTaxes = new List<CLS_PagoSATInfo>();
										lstTaxes.Add(lstValorNuevo[I]);
										if (I > 0)
										{
											gMaestraNuevo.uuid = string.Format("{0}_{1}", guid, (I + Convert.ToInt32(iMax)).ToString());
											gComprobanteNuevoBE.UUID = string.Format("{0}_{1}", guid, (I + Convert.ToInt32(iMax)).ToString());
										}
										string resp = objMaestraSatDAL.Save2CP(
											gMaestraNuevo,
											gComprobanteNuevoBE,
										nombreTablaPago,
											nombreTablaDoctoRelacionado,
											nombreTablaImpuestos,
											nombreTablaRetenciones,
											nombreTablaTraslados,
											ref iRegistrosAct,
											lstTaxes);
										// A non-empty response from Save2CP is treated as an error
										// message and sent to the per-row catch, so any later
										// payments of that receipt are not saved.
										if (!string.IsNullOrEmpty(resp))
										{
											throw new Exception(resp);
										}
									}
								}
							}

						}
						catch (Exception ex3)
						{
							// The message is cut to 400 characters and escaped before it goes into
							// the progress event; the UUID is also added to lstUUIDSAT.
							string error = Funciones.sqlEscape(Funciones.StringLimit(ex3.Message, 400, "..."));
							lstUUIDSAT.Add(UUIDSAT);
							CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "Error", MssgDet = string.Format("UUIDSAT {0}: {1}", UUIDSAT, error) });
							continue;
						}


					}
				}
				CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "Completo" });
			}
			catch (Exception ex1)
			{
				// An exception outside the row loop is reported as a cancellation if one is
				// pending on CallBack, and as an error otherwise.
				if (CallBack.CancellationPending)
				{
					CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "Cancelado" });
				}
				else
				{
					CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "Error", MssgDet = string.Format("Ha ocurrido un error. Detalles: {0}", ex1.Message) });
				}
			}
			finally
			{
				// This closing message is sent on every path, after "Completo", "Cancelado" or an
				// error.
				CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "Concluida Recalculación." });
			}
		}

		/// <summary>
		/// Builds one CLS_PagoSATInfo per payment element in the complement nodes of a 3.3 receipt,
		/// with its related documents and its tax totals, retentions and transfers. It returns an
		/// empty list when the complement has no elements. Any exception is rethrown as a new
		/// exception that carries only the original message.
		/// </summary>
		private List<CLS_PagoSATInfo> GetPagosModificar(Doc.Comprobante objData)
		{
			CLS_PagoSATInfo objParcial = null;
			string objPrefix;
			List<CLS_PagoSATInfo> lstParcialidades = new List<CLS_PagoSATInfo>();
			List<CLS_DoctoRelacionadoSATInfo> lstDoctosRelacionados = new List<CLS_DoctoRelacionadoSATInfo>();
			List<CLS_ImpuestosSATInfo> lstImpuestos = new List<CLS_ImpuestosSATInfo>();
			try
			{


				//Validar SI EL COMPROBANTE NO ES VALIDO - .4.0
				if (objData == null)
				{
					throw new Exception("No ha encontrado informacion valida en el XML.");
				}

				// Only the raw XML elements of the complement are examined; each one is searched
				// for payment nodes by tag name.
				if (objData.Complemento.Any != null && objData.Complemento.Any.Count > 0)
				{
					// Elements whose prefix is in this array are skipped entirely; all other
					// elements are searched for payments.
					string[] prefijosConPagos = { "pag10" };
					objPrefix = string.Empty;

					foreach (XmlElement objElemento in objData.Complemento.Any)
					{
						objPrefix = objElemento.Prefix;

						// Si el complemento no utiliza los prefijos de pagos, ponemos uno para inidicar que no tiene prefijo, 
						//esto para que el codigo que buscar los elementos, de las etiquetas, no falle.
						if (!prefijosConPagos.Contains(objPrefix))
						{
							// A non-empty prefix gets its colon here, so tag names below are built
							// as prefix:name; an unprefixed element uses bare names.
							if (objPrefix != string.Empty)
							{
								objPrefix = objPrefix + ":";
							}
							else
							{
								objPrefix = string.Empty;
							}
							XmlNodeList listPagos = null;
							// GetElementsByTagName searches all descendants, so this finds payment
							// nodes at any depth under the element.
							listPagos = objElemento.GetElementsByTagName(objPrefix + TimbradoXML.Pagos);
							// When nothing is found under the element, the element itself may be
							// the payments node. In that case the prefix switches to the version
							// constant that matches its name, and the search is repeated by the
							// element's own name.
							if (listPagos.Count == 0)
							{
								if (objElemento.Name == TimbradoXML.PagosOne ||
									objElemento.Name == TimbradoXML.PagosTwo)
								{
									if (objElemento.Name == TimbradoXML.PagosOne)
									{
										objPrefix = TimbradoXML.PrefijoPago10;
										listPagos = objElemento.GetElementsByTagName(TimbradoXML.PagosOne);
									}
									else
									{
										objPrefix = TimbradoXML.PrefijoPago20;
										listPagos = objElemento.GetElementsByTagName(TimbradoXML.PagosTwo);
									}
								}
							}
							// If neither search finds anything, listPagos is empty and the element
							// adds no payments.
							foreach (XmlNode objPagos in listPagos)
							{
								objParcial = new CLS_PagoSATInfo();
								foreach (XmlAttribute atributoPagos in objPagos.Attributes)
								{
									// The attribute name is lowercased before the switch, so a
									// case label matches only if its constant is lowercase.
									// Attributes with no case are ignored.
									switch (atributoPagos.Name.ToLower())
									{
										case TimbradoXML.FechaPago:
											objParcial.FechaPago = atributoPagos.Value;
											break;
										case TimbradoXML.FormDePagop:
											objParcial.FormaDePagoP = atributoPagos.Value;
											break;
										case TimbradoXML.MonedaP:
											objParcial.MonedaP = atributoPagos.Value;
											break;
										case TimbradoXML.TipoCambioP:
											objParcial.TipoCambioP = atributoPagos.Value;
											break;
										case TimbradoXML.Monto:
											objParcial.Monto = atributoPagos.Value;
											break;
										case TimbradoXML.NumOperacion:
											objParcial.NumOperacion = atributoPagos.Value;
											break;
										case TimbradoXML.RfcEmisorCtaOrd:
											objParcial.RfcEmisorCtaOrd = atributoPagos.Value;
											break;
										case TimbradoXML.NomBancoOrdExt:
											objParcial.NomBancoOrdExt = atributoPagos.Value;
											break;
										case TimbradoXML.CtaOrdenante:
											objParcial.CtaOrdenante = atributoPagos.Value;
											break;
										case TimbradoXML.RfcEmisorCtaBen:
											objParcial.RfcEmisorCtaBen = atributoPagos.Value;
											break;
										case TimbradoXML.CtaBeneficiario:
											objParcial.CtaBeneficiario = atributoPagos.Value;
											break;
										case TimbradoXML.TipoCadenaP:
											objParcial.TipoCadPago = atributoPagos.Value;
											break;
										case TimbradoXML.CertificadoP:
											objParcial.CertPago = atributoPagos.Value;
											break;
										case TimbradoXML.CadenaPago:
											objParcial.CadPago = atributoPagos.Value;
											break;
										case TimbradoXML.SelloPago:
											objParcial.SelloPago = atributoPagos.Value;
											break;
									}
								}

								// Both lists are made new for each payment so documents from one
								// payment do not carry over to the next.
								objParcial.Documentos = new List<CLS_DoctoRelacionado>();
								lstDoctosRelacionados = new List<CLS_DoctoRelacionadoSATInfo>();
								foreach (XmlNode objDoctoRelacionado in objPagos.ChildNodes)
								{
									// Only direct children whose full name equals prefix plus the
									// related-document tag are read; other children are skipped.
									if (objDoctoRelacionado.Name != objPrefix + TimbradoXML.DoctoRelacionado)
									{
										continue;
									}

									CLS_DoctoRelacionadoSATInfo objDoctoRelacionadoSATInfo = new CLS_DoctoRelacionadoSATInfo();
									foreach (XmlAttribute atributoPagos in objDoctoRelacionado.Attributes)
									{
										switch (atributoPagos.Name.ToLower())
										{
											case TimbradoXML.IdDocumento:
												objDoctoRelacionadoSATInfo.IdDocumento = atributoPagos.Value;
												break;
											case TimbradoXML.Serie:
												objDoctoRelacionadoSATInfo.Serie = atributoPagos.Value;
												break;
											case TimbradoXML.Folio:
												objDoctoRelacionadoSATInfo.Folio = atributoPagos.Value;
												break;
											case TimbradoXML.MonedaDR:
												objDoctoRelacionadoSATInfo.MonedaDR = atributoPagos.Value;
												break;
											case TimbradoXML.TipoCambioDR:
												objDoctoRelacionadoSATInfo.TipoCambioDR = atributoPagos.Value;
												break;
											case TimbradoXML.MetodoDePago:
												objDoctoRelacionadoSATInfo.MetodoDePagoDR = atributoPagos.Value;
												break;
											case TimbradoXML.NumParcialidad:
												objDoctoRelacionadoSATInfo.NumParcialidad = atributoPagos.Value;
												break;
											case TimbradoXML.ImpSaldoAnt:
												objDoctoRelacionadoSATInfo.ImpSaldoAnt = atributoPagos.Value;
												break;
											case TimbradoXML.ImpPagado:
												objDoctoRelacionadoSATInfo.ImpPagado = atributoPagos.Value;
												break;
											case TimbradoXML.ImpSaldoInsoluto:
												objDoctoRelacionadoSATInfo.ImpSaldoInsoluto = atributoPagos.Value;
												break;
										}
									}

									//Llenado de la lista para mostrar informacion en el grid.
									objParcial.Documentos.Add(objDoctoRelacionadoSATInfo);

									lstDoctosRelacionados.Add(objDoctoRelacionadoSATInfo);
								}


								objParcial.Impuestos = new List<CLS_Impuestos>();
								lstImpuestos = new List<CLS_ImpuestosSATInfo>();
								// Tax-total nodes are read in a second pass over the same
								// children, matched the same way by prefixed name.
								foreach (XmlNode objImpuestos in objPagos.ChildNodes)
								{
									if (objImpuestos.Name != objPrefix + TimbradoXML.TotalImpuestos)
									{
										continue;
									}

									CLS_ImpuestosSATInfo objImpuestosSATInfo = new CLS_ImpuestosSATInfo();
									foreach (XmlAttribute atributoPagos in objImpuestos.Attributes)
									{
										switch (atributoPagos.Name.ToLower())
										{
											case TimbradoXML.TotalImpuestosRetenidos:
												objImpuestosSATInfo.TotalImpuestosRetenidos = atributoPagos.Value;
												break;
											case TimbradoXML.TotalImpuestosTrasladados:
												objImpuestosSATInfo.TotalImpuestosTrasladados = atributoPagos.Value;
												break;
										}
									}

									// Retentions and transfers are read only from direct children
									// of the tax-total node that have the matching prefixed names.
									if (objImpuestos.HasChildNodes)
									{
										objImpuestosSATInfo.Retenciones = new List<CLS_Retencion>();
										foreach (XmlNode objRetenciones in objImpuestos.ChildNodes)
										{
											if (objRetenciones.Name != objPrefix + TimbradoXML.Retencion)
											{
												continue;
											}

											CLS_RetencionSATInfo objRetenidoSATInfo = new CLS_RetencionSATInfo();
											foreach (XmlAttribute atributoPagos in objRetenciones.Attributes)
											{
												switch (atributoPagos.Name.ToLower())
												{
													case TimbradoXML.Impuesto:
														string valImpuestoEl = atributoPagos.Value.ToString();
														// The tax code is turned into the matching ISR, IVA
														// or IEPS constant; any other code leaves Impuesto
														// unset.
														if (valImpuestoEl == TimbradoXML.ISR)
														{
															objRetenidoSATInfo.Impuesto = TimbradoXML.ImpuestoISR;
														}
														else if (valImpuestoEl == TimbradoXML.IVA)
														{
															objRetenidoSATInfo.Impuesto = TimbradoXML.ImpuestoIVA;
														}
														else if (valImpuestoEl == TimbradoXML.IEPS)
														{
															objRetenidoSATInfo.Impuesto = TimbradoXML.ImpuestoIEPS;
														}
														break;
													case TimbradoXML.Importe:
														objRetenidoSATInfo.Importe = atributoPagos.Value;
														break;
												}
											}

											objImpuestosSATInfo.Retenciones.Add(objRetenidoSATInfo);
										}
									}
									// The same child list is scanned again for transfers, which
									// also keep TipoFactor and TasaOCuota.
									if (objImpuestos.HasChildNodes)
									{
										objImpuestosSATInfo.Traslados = new List<CLS_Traslado>();
										foreach (XmlNode objTraslados in objImpuestos.ChildNodes)
										{
											if (objTraslados.Name != objPrefix + TimbradoXML.Traslado)
											{
												continue;
											}

											CLS_TrasladoSATInfo objTrasladosSATInfo = new CLS_TrasladoSATInfo();
											foreach (XmlAttribute atributoPagos in objTraslados.Attributes)
											{
												switch (atributoPagos.Name.ToLower())
												{
													case TimbradoXML.Impuesto:
														string valTrasladoSat = atributoPagos.Value.ToString();

														if (valTrasladoSat == TimbradoXML.ISR)
														{
															objTrasladosSATInfo.Impuesto = TimbradoXML.ImpuestoISR;
														}
														else if (valTrasladoSat == TimbradoXML.IVA)
														{
															objTrasladosSATInfo.Impuesto = TimbradoXML.ImpuestoIVA;
														}
														else if (valTrasladoSat == TimbradoXML.IEPS)
														{
															objTrasladosSATInfo.Impuesto = TimbradoXML.ImpuestoIEPS;
														}
														break;
													case TimbradoXML.Importe:
														objTrasladosSATInfo.Importe = atributoPagos.Value;
														break;
													case TimbradoXML.TipoFactor:
														objTrasladosSATInfo.TipoFactor = atributoPagos.Value;
														break;
													case TimbradoXML.TasaOCuota:
														objTrasladosSATInfo.TasaOCuota = atributoPagos.Value;
														break;
												}
											}

											objImpuestosSATInfo.Traslados.Add(objTrasladosSATInfo);
										}
									}

									objParcial.Impuestos.Add(objImpuestosSATInfo);
									lstImpuestos.Add(objImpuestosSATInfo);
								}

								// The payment is added even when it has no related documents or
								// taxes.
								lstParcialidades.Add(objParcial);
							}
						}
					}
				}

				return lstParcialidades;
			}
			catch (Exception ex)
			{
				throw new Exception(ex.Message);
			}
		}

		/// <summary>
		/// Returns at most one row holding the stored XML of the payment-type receipt with the
		/// given UUID. The result is an empty table when the UUID is missing or the receipt is of
		/// another type.
		/// </summary>
		public DataTable GetXMLSinPagos(string UUIDSAT)
		{
			try
			{
				// Placeholders {0} and {1} are the escaped UUID and the payment type value; {2}
				// and {3} are the UUID and TipoComprobante column names.
				DataTable data = SqlHelper.ExecuteDatatable(
					string.Format("SELECT TOP (1) [" + CLS_gMaestraSAT_DAL.FieldNameXML + "] FROM [" + CLS_gMaestraSAT_DAL.DataBaseName + "] Where [{2}] = '{0}' AND [{3}] = '{1}'",
					EscapeSqlValue(UUIDSAT),
					CLS_gMaestraSAT_DAL.CfdTypePago,
					CLS_gMaestraSAT_DAL.FieldNameUUIDSAT,
					CLS_gMaestraSATFieldNames.DataBaseFieldName.TipoComprobante)
					, ConnectionString);

				return data;
			}
			catch (Exception ex)
			{

				// Any database error is rethrown with its message appended to a "not found" text.
				throw new Exception(string.Format("No se encontrar el UUIDSAT {0}", ex.Message));
			}
		}

		/// <summary>
		/// Lists the UUID and XML of payment-type receipts for one year, month and origin whose ID
		/// does not appear in the OperacionId column of the Pagos SAT table, that is, receipts
		/// whose payments were never loaded.
		/// </summary>
		public DataTable GetXMLSinPagos(int Year, int Month, string Origin)
		{
			try
			{
				CLS_MAESTRA objMaestra = new CLS_MAESTRA { ConnectionString = ConnectionString };
				System.Text.StringBuilder strSQL = new System.Text.StringBuilder();
				// The month is compared as a Spanish month name from GetMonth, and the year is
				// written as a bare number; only Origin is escaped.
				strSQL.Append(string.Format("SELECT M.[{1}], M.[{2}] FROM [{3}] M WHERE M.[{5}] = '{0}' AND M.[{13}] NOT IN (SELECT P.[{6}] FROM [{4}] P) AND M.[{7}] = {8} AND M.[{9}] = '{10}' AND M.[{11}] = '{12}'",
					CLS_gMaestraSAT_DAL.CfdTypePago,
					CLS_gMaestraSAT_DAL.FieldNameUUIDSAT,
					CLS_gMaestraSAT_DAL.FieldNameXML,
					objMaestra.GetHeaderTableName(CLS_gMaestraSAT_DAL.SATBookName),
					objMaestra.GetHeaderTableName(new CLS_ComplementosPagosSATDAL().BookName2),
					CLS_gMaestraSATFieldNames.DataBaseFieldName.TipoComprobante,
					CLS_PagoSATFieldsName.Fields.OperacionId,
					CLS_gMaestraSATFieldNames.DataBaseFieldName.Año,
					Year,
					CLS_gMaestraSATFieldNames.DataBaseFieldName.Mes,
					GetMonth(Month),
					CLS_gMaestraSATFieldNames.DataBaseFieldName.Origen,
					EscapeSqlValue(Origin),
					CLS_gMaestraSATFieldNames.DataBaseFieldName.ID));

				// The query uses its own SqlHelper overload with an extra argument of 999.
				return SqlHelper.ExecuteDatatable(strSQL.ToString(), ConnectionString, 999);
			}
			catch (Exception ex)
			{
				throw new Exception(string.Format("No se encontrar el UUIDSAT {0}", ex.Message));
			}
		}

		/// <summary>
		/// Maps 1 to 12 onto Spanish month names; for example 3 gives "Marzo".
		/// </summary>
		public string GetMonth(int Month)
		{
			try
			{
				string[] meses = { "Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio", "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre" };
				// A value outside 1 to 12 raises an index error, which is rethrown as "Mes no
				// valido." with the original message.
				return meses[Month - 1];
			}
			catch (Exception ex)
			{
				throw new Exception(string.Format("Mes no valido. {0}", ex.Message));
			}
		}

		#region Alter Table
		/// <summary>
		/// Corrige los campos TipoFactor y TasaOCuota de la plantilla de retenciones.
		/// </summary>
		public void AlterTipoFactorANDTasaOCuota()
		{
			try
			{
				// This is the same book name that BookName5 returns.
				string nombreLibro = "Retenciones SAT";
				LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book objLoBook = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book();
				LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo lobkBook = objLoBook.GetBook(nombreLibro);

				// Nothing is done when the book is not found.
				if (lobkBook != null)
				{
					LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template objTemplate = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template(lobkBook.TemplateId);
					foreach (CLS_Template_Fields objField in objTemplate.Fields)
					{
						// A matching TipoFactor or TasaOCuota field in the general table has its
						// column recreated as nvarchar(50) and its TEMPLATE_FIELDS row deleted.
						// The non-short-circuit & evaluates all three tests each time, which gives
						// the same result here.
						if (objField.SectionType.ToString() == "GeneralTable" & objField.FieldType == "tgGralRecord" & objField.FieldName == "TipoFactor")
						{
							AlterTable(nombreLibro, "TipoFactor", 50);
							DeleteFieldTemplate(objTemplate.Id, "TipoFactor");
						}
						if (objField.SectionType.ToString() == "GeneralTable" & objField.FieldType == "tgGralRecord" & objField.FieldName == "TasaOCuota")
						{
							AlterTable(nombreLibro, "TasaOCuota", 50);
							DeleteFieldTemplate(objTemplate.Id, "TasaOCuota");
						}
					}
				}
			}
			catch (Exception ex)
			{
				throw new Exception("Error al intentar modificar los campos de retenciones. " + ex.Message);
			}
		}

		/// <summary>
		/// Correccion de valores en campos de las plantillas.
		/// </summary>
		/// <param name="BookName"></param>
		/// <param name="FieldName"></param>
		public void AlterTable(string BookName, string FieldName, int FieldSize)
		{
			// Replaces a column of a book's physical table with an empty nvarchar column of the
			// given size, so all data held in that column is lost.
			try
			{
				CLS_MAESTRA objMaestra = new CLS_MAESTRA { ConnectionString = ConnectionString };
				string tableName = objMaestra.GetHeaderTableName(BookName);

				// An unresolved book name makes the method do nothing.
				if (!string.IsNullOrEmpty(tableName))
				{
					System.Text.StringBuilder strEXEC = new System.Text.StringBuilder();
					// The drop and the add run in one transaction, so a failure rolls both back
					// and the column is not left dropped.
					strEXEC.AppendLine("BEGIN" + Environment.NewLine + "Begin Transaction" + Environment.NewLine + "BEGIN TRY" + Environment.NewLine + "alter table " + tableName + " drop column " + FieldName + Environment.NewLine);
					strEXEC.AppendLine(string.Format("alter table {0} ADD {1} nvarchar({2})", tableName, FieldName, FieldSize) + Environment.NewLine);
					// On error the CATCH block rolls back and selects the message as a result row
					// instead of raising it.
					strEXEC.AppendLine("commit" + Environment.NewLine + "END TRY" + Environment.NewLine + "BEGIN CATCH" + Environment.NewLine + "ROLLBACK" + Environment.NewLine + "SELECT ERROR_MESSAGE() AS ERRORDESCRIPTION" + Environment.NewLine + "END CATCH" + Environment.NewLine + "ENd");
					strEXEC.AppendLine();
					SqlHelper.ExecuteNonQuery(strEXEC.ToString(), ConnectionString, 99);
				}
			}
			catch (Exception ex)
			{
				throw new Exception("Error al intentar modificar el campo. " + ex.Message);
			}
		}
		#endregion


		#region update template field
		/// <summary>
		/// Para pernitir alterar el campo en la plantilla.
		/// </summary>
		/// <param name="TemplateID"></param>
		/// <param name="FieldName"></param>
		public void DeleteFieldTemplate(int TemplateID, string FieldName)
		{
			try
			{
				System.Text.StringBuilder strEXEC = new System.Text.StringBuilder();
				// TemplateID is an int and goes into the statement as is; only the field name is
				// escaped.
				strEXEC.AppendLine(string.Format(" DELETE TEMPLATE_FIELDS WHERE IdTemplate = '{0}' AND FieldName = '{1}'", TemplateID, EscapeSqlValue(FieldName)));

				SqlHelper.ExecuteNonQuery(strEXEC.ToString(), ConnectionString, 99);
			}
			catch (Exception ex)
			{
				throw new Exception("Error al intentar modificar el campo en las propiedades. " + ex.Message);
			}
		}
		#endregion

		#region Metodos para inicializar campos personalizados
		/// <summary>
		/// Metodo que permite inicializar los registros de la tabla de pagos SAT.
		/// Principalmente es para empezar a utilizar campos personalizados existentes y no
		/// crear nuevos para no duplicar informacion.
		/// </summary>
		public void CheckFieldsPagosPagosSAT()
		{
			try
			{
				// The template id is looked up by the Pagos SAT book name on the system
				// connection. A missing row gives a null, which Convert.ToInt32 turns into 0, and
				// the helper then returns 0 without changes.
				int BookId = Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format("SELECT TOP (1) IDTEMPLATE FROM [Book_Template] WHERE BOOK_NAME = '{0}'", BookName2), GLOBAL.CONFIG.SystemConnectionString));

				#region CreateFiledsIfNotExists
				CreateFiledsIfNotExistsTemplate(BookName2, BookId);
				#endregion
			}
			catch (Exception ex)
			{
				throw ex;
			}
		}

		/// <summary>
		/// Makes sure the Pagos SAT template has a general-field record for the ParcialFisical
		/// column and the table has that column. It returns the result of Insert when a record is
		/// created, and 0 when the record already exists or the schema or book id test fails.
		/// </summary>
		private int CreateFiledsIfNotExistsTemplate(string BookName, int BookId)
		{
			CLS_DOC_GRL01 objDOCGRL = null;
			string sLLave;
			#region Consultamos si todos los campos de la tabla de manos existe
			// The column schema is used only as a precondition: a null or empty schema stops the
			// method.
			DataTable dtColumns = GetHeaderTableSchema((BookName));
			string strSQL = "select count(column_name) AS NumCols from INFORMATION_SCHEMA.COLUMNS where table_name = '" + (BookName) + "'";
			try
			{ Convert.ToString(SqlHelper.ExecuteScalar(strSQL, GLOBAL.CONFIG.SystemConnectionString, 9999)); }
			catch (Exception) { }
			#endregion
			LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template objTemplateBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template();

			if ((dtColumns != null) && (dtColumns.Columns.Count > 0) && (BookId > 0))
			{
				try
				{
					#region Campo 29. Parcial SAT
					sLLave = ParcialFisical;
					sLLave = "[" + sLLave + "]";
					objDOCGRL = new CLS_DOC_GRL01();
					objDOCGRL.Nombre = ParcialFisical;
					objDOCGRL.Cve_Doc = BookId;
					// An existing record with the same name and book id is reused; otherwise a new
					// one is filled with the same layout values.
					CLS_DOC_GRL01[] data = CLS_DOC_GRL01.SimpleHelp_FindBy(objDOCGRL);
					if (data == null || data.Length == 0)
					{
						objDOCGRL = new CLS_DOC_GRL01();
					}
					else
					{
						objDOCGRL = data[0];
					}
					objDOCGRL.C_Dato = 0;
					objDOCGRL.Coord_X = (short)5;
					objDOCGRL.Coord_Y = (short)440;
					objDOCGRL.Cve_Doc = BookId;
					objDOCGRL.Dato_Gen = ParcialFisical;
					objDOCGRL.Documentacion = string.Empty;
					objDOCGRL.F_Obs = '0';
					objDOCGRL.Idx_Tab = (short)160;
					objDOCGRL.Llave = "";
					objDOCGRL.Longitud = (short)200;
					objDOCGRL.Nombre = ParcialFisical;
					objDOCGRL.Nom_Col = ParcialFisical;
					objDOCGRL.O_Dato = '1';
					objDOCGRL.Oculto = "";
					objDOCGRL.Plantilla = BookId;
					objDOCGRL.Rel_Def = '1';
					objDOCGRL.Tipo_Sec = 'E';
					objDOCGRL.Width = (short)112;
					#endregion
					// An id of 0 means the record was not found, so the column is added to the
					// table before the record is inserted. An existing record gets the new values
					// in memory only; nothing is saved for it.
					if (objDOCGRL.Id_Dato01 == 0)
					{
						#region Alter Table
						if (!string.IsNullOrWhiteSpace(sLLave))
						{
							CLS_MAESTRA objMaestra = new CLS_MAESTRA { ConnectionString = ConnectionString };
							string tableName = objMaestra.GetHeaderTableName(BookName);
							// The column name is bracketed, and the column is always created as
							// nvarchar(200) to match Longitud.
							strSQL = string.Format(@"ALTER TABLE {0} ADD {1} nvarchar(200)", tableName, sLLave);
							SqlHelper.ExecuteNonQuery(strSQL, GLOBAL.CONFIG.SystemConnectionString, 9999);
						}
						#endregion
						return objDOCGRL.Insert();
					}
					else
					{
						return 0;
					}
				}
				catch (Exception ex)
				{
					throw new Exception("Campos Personalizados." + strSQL + ". " + ex.Message);
				}
			}
			else
			{
				return 0;
			}
		}
		#endregion Metodos para inicializar campos personalizados

		#region Metodos para inicializar campos personalizados TRASLADO
		/// <summary>
		/// Metodo que permite inicializar los registros de la tabla de traslados SAT.
		/// Principalmente es para empezar a utilizar campos personalizados existentes y no
		/// crear nuevos para no duplicar informacion.
		/// </summary>
		public void CheckFieldsPagosTrasladoSAT()
		{
			// Same lookup as for Pagos SAT, using the Traslados SAT book name; a missing template
			// gives id 0 and no changes.
			try
			{
				int BookId = Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format("SELECT TOP (1) IDTEMPLATE FROM [Book_Template] WHERE BOOK_NAME = '{0}'", BookName6), GLOBAL.CONFIG.SystemConnectionString));

				#region CreateFiledsIfNotExists
				CreateFiledsIfNotExistsTraslado(BookName6, BookId);
				#endregion
			}
			catch (Exception ex)
			{
				throw ex;
			}
		}

		/// <summary>
		/// Sets up the Traslados SAT template in three steps: a general field for the transfer
		/// column, a numeric field for the tax column, and a rename of that tax column to
		/// 'Impuesto'. It returns 1 when the steps run and 0 when the schema or book id test fails.
		/// Errors are rethrown with the last SQL text.
		/// </summary>
		private int CreateFiledsIfNotExistsTraslado(string BookName, int BookId)
		{
			CLS_DOC_GRL01 objDOCGRL = null;
			CLS_Doc_Num03 objDOCNUM = null;
			string sLLave;
			#region Consultamos si todos los campos de la tabla de manos existe
			DataTable dtColumns = GetHeaderTableSchema((BookName));
			string strSQL = "select count(column_name) AS NumCols from INFORMATION_SCHEMA.COLUMNS where table_name = '" + (BookName) + "'";
			try
			{ Convert.ToString(SqlHelper.ExecuteScalar(strSQL, GLOBAL.CONFIG.SystemConnectionString, 9999)); }
			catch (Exception) { }
			#endregion
			LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template objTemplateBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template();

			if ((dtColumns != null) && (dtColumns.Columns.Count > 0) && (BookId > 0))
			{
				try
				{
					#region Campo 62. Traslado SAT
					sLLave = TimbradoXML.Traslado;
					sLLave = "[" + sLLave + "]";
					objDOCGRL = new CLS_DOC_GRL01();
					objDOCGRL.Nombre = TimbradoXML.Traslado;
					objDOCGRL.Cve_Doc = BookId;
					CLS_DOC_GRL01[] data = CLS_DOC_GRL01.SimpleHelp_FindBy(objDOCGRL);
					if (data == null || data.Length == 0)
					{
						objDOCGRL = new CLS_DOC_GRL01();
					}
					else
					{
						objDOCGRL = data[0];
					}
					objDOCGRL.C_Dato = 0;
					objDOCGRL.Coord_X = (short)5;
					objDOCGRL.Coord_Y = (short)440;
					objDOCGRL.Cve_Doc = BookId;
					objDOCGRL.Dato_Gen = TimbradoXML.Traslado;
					objDOCGRL.Documentacion = string.Empty;
					objDOCGRL.F_Obs = '0';
					objDOCGRL.Idx_Tab = (short)160;
					objDOCGRL.Llave = "";
					objDOCGRL.Longitud = (short)200;
					objDOCGRL.Nombre = TimbradoXML.Traslado;
					objDOCGRL.Nom_Col = TimbradoXML.Traslado;
					objDOCGRL.O_Dato = '1';
					objDOCGRL.Oculto = "";
					objDOCGRL.Plantilla = BookId;
					objDOCGRL.Rel_Def = '1';
					objDOCGRL.Tipo_Sec = 'E';
					objDOCGRL.Width = (short)112;
					#endregion
					// A new general record first gets its column added as nvarchar(200) and is
					// then inserted; an existing one is left as stored.
					if (objDOCGRL.Id_Dato01 == 0)
					{
						#region Alter Table
						if (!string.IsNullOrWhiteSpace(sLLave))
						{
							CLS_MAESTRA objMaestra = new CLS_MAESTRA { ConnectionString = ConnectionString };
							string tableName = objMaestra.GetHeaderTableName(BookName);
							strSQL = string.Format(@"ALTER TABLE {0} ADD {1} nvarchar(200)", tableName, sLLave);
							SqlHelper.ExecuteNonQuery(strSQL, GLOBAL.CONFIG.SystemConnectionString, 9999);
						}
						#endregion
						objDOCGRL.Insert();
					}

					#region Campo 60. Impues SAT
					// The tax field moves from the general-field records to the numeric ones: an
					// existing general record is deleted and its column is renamed.
					sLLave = TimbradoXML.Impuesto;
					sLLave = "[" + sLLave + "]";
					objDOCGRL = new CLS_DOC_GRL01();
					objDOCGRL.Nombre = TimbradoXML.Impuesto;
					objDOCGRL.Cve_Doc = BookId;
					data = CLS_DOC_GRL01.SimpleHelp_FindBy(objDOCGRL);
					if (data == null || data.Length == 0)
					{
						objDOCGRL = new CLS_DOC_GRL01();
					}
					else
					{
						data[0].Delete();

						#region Rename
						CLS_MAESTRA objMaestra = new CLS_MAESTRA { ConnectionString = ConnectionString };
						string tableNameS = objMaestra.GetHeaderTableName(BookName);
						// sp_rename renames the column to 'Impuesto', and the same batch updates
						// the matching rows of Book_Template_Fields to that name.
						strSQL = "exec sp_rename '[" + tableNameS + "].[" + TimbradoXML.Impuesto + "]'";
						strSQL += ", N'Impuesto', 'COLUMN'";
						strSQL += ";UPDATE Book_Template_Fields SET FieldName='Impuesto' WHERE FieldName ='" + TimbradoXML.Impuesto + "'";
						SqlHelper.ExecuteNonQuery(strSQL, ConnectionString, 9999);
						#endregion
					}

					// The numeric record is found by the same name and book id, and is inserted
					// only if it does not exist yet; no column is added here.
					objDOCNUM = new CLS_Doc_Num03();
					objDOCNUM.Nombre = TimbradoXML.Impuesto;
					objDOCNUM.Cve_Doc = BookId;
					CLS_Doc_Num03[] dataNUM = CLS_Doc_Num03.SimpleHelp_FindBy(objDOCNUM);
					if (dataNUM == null || dataNUM.Length == 0)
					{
						objDOCNUM = new CLS_Doc_Num03();
					}
					else
					{
						objDOCNUM = dataNUM[0];
					}
					objDOCNUM.C_Num = 0;
					objDOCNUM.Coord_X = (short)5;
					objDOCNUM.Coord_Y = (short)440;
					objDOCNUM.Cve_Doc = BookId;
					objDOCNUM.Dato_Num = TimbradoXML.Impuesto;
					objDOCNUM.Documentacion = string.Empty;
					objDOCNUM.Idx_Tab = (short)160;
					objDOCNUM.Llave = "";
					objDOCNUM.Nombre = TimbradoXML.Impuesto;
					objDOCNUM.Nom_Col = TimbradoXML.Impuesto;
					objDOCNUM.O_Num = '1';
					objDOCNUM.Oculto = "";
					objDOCNUM.Plantilla = BookId;
					objDOCNUM.Rel_Def = '1';
					objDOCNUM.Tipo_Sec = 'E';
					objDOCNUM.Width = (short)112;
					#endregion
					if (objDOCNUM.Id_Num == 0)
					{
						objDOCNUM.Insert();
					}

					#region Rename
					// This rename runs on every pass that gets this far, whichever branch ran
					// above. Its UPDATE matches the bracketed name held in sLLave.
					string tableNameTraslado = new CLS_MAESTRA { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);
					strSQL = "exec sp_rename '[" + tableNameTraslado + "].[" + TimbradoXML.Impuesto + "]'";
					strSQL += ", N'Impuesto', 'COLUMN'";
					strSQL += ";UPDATE Book_Template_Fields SET FieldName='Impuesto' WHERE FieldName ='" + sLLave + "'";
					SqlHelper.ExecuteNonQuery(strSQL, ConnectionString, 9999);
					#endregion
				}
				catch (Exception ex)
				{
					throw new Exception("Campos Personalizados." + strSQL + ". " + ex.Message);
				}
			}
			else
			{
				return 0;
			}
			// Reached only after all three steps have finished without an exception.
			return 1;
		}

		#endregion

		#region CheckFields para docto relacionado
		/// <summary>
		/// Metodo que permite inicializar los registros de la tabla de documentos relacionados SAT.
		/// Principalmente es para empezar a utilizar campos personalizados existentes y no
		/// crear nuevos para no duplicar informacion.
		/// </summary>
		public void CheckFieldsDoctoRelacionadoSAT()
		{
			try
			{
				// Looks up the Doctos Relacionados SAT template; a missing template gives id 0 and
				// no changes.
				int BookId = Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format("SELECT TOP (1) IDTEMPLATE FROM [Book_Template] WHERE BOOK_NAME = '{0}'", BookName3), GLOBAL.CONFIG.SystemConnectionString));

				#region CreateFiledsIfNotExists
				CreateFiledsIfNotExistsDoctoRelacionado(BookName3, BookId);
				#endregion
			}
			catch (Exception ex)
			{
				throw ex;
			}
		}

		/// <summary>
		/// Makes sure the related-documents template has a general field for the document exchange
		/// rate and the table has its column. It returns 1 when this completes, whether or not
		/// anything was inserted, and 0 when the schema or book id test fails.
		/// </summary>
		private int CreateFiledsIfNotExistsDoctoRelacionado(string BookName, int BookId)
		{
			CLS_DOC_GRL01 objDOCGRL = null;
			string sLLave;
			#region Consultamos si todos los campos de la tabla de manos existe
			DataTable dtColumns = GetHeaderTableSchema((BookName));
			string strSQL = "select count(column_name) AS NumCols from INFORMATION_SCHEMA.COLUMNS where table_name = '" + (BookName) + "'";
			try
			{ Convert.ToString(SqlHelper.ExecuteScalar(strSQL, GLOBAL.CONFIG.SystemConnectionString, 9999)); }
			catch (Exception) { }
			#endregion
			LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template objTemplateBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template();

			if ((dtColumns != null) && (dtColumns.Columns.Count > 0) && (BookId > 0))
			{
				try
				{
					#region Campo 17. Tipo de Cambio
					sLLave = TimbradoXML.TipoCambioDR;
					sLLave = "[" + sLLave + "]";
					objDOCGRL = new CLS_DOC_GRL01();
					objDOCGRL.Nombre = TimbradoXML.TipoCambioDR;
					objDOCGRL.Cve_Doc = BookId;
					CLS_DOC_GRL01[] data = CLS_DOC_GRL01.SimpleHelp_FindBy(objDOCGRL);
					if (data == null || data.Length == 0)
					{
						objDOCGRL = new CLS_DOC_GRL01();
					}
					else
					{
						objDOCGRL = data[0];
					}
					objDOCGRL.C_Dato = 0;
					objDOCGRL.Coord_X = (short)5;
					objDOCGRL.Coord_Y = (short)440;
					objDOCGRL.Cve_Doc = BookId;
					objDOCGRL.Dato_Gen = TimbradoXML.TipoCambioDR;
					objDOCGRL.Documentacion = string.Empty;
					objDOCGRL.F_Obs = '0';
					objDOCGRL.Idx_Tab = (short)160;
					objDOCGRL.Llave = "";
					objDOCGRL.Longitud = (short)200;
					objDOCGRL.Nombre = TimbradoXML.TipoCambioDR;
					objDOCGRL.Nom_Col = TimbradoXML.TipoCambioDR;
					objDOCGRL.O_Dato = '1';
					objDOCGRL.Oculto = "";
					objDOCGRL.Plantilla = BookId;
					objDOCGRL.Rel_Def = '1';
					objDOCGRL.Tipo_Sec = 'E';
					objDOCGRL.Width = (short)112;
					#endregion
					// Only a missing record leads to the ALTER TABLE and the insert; an existing
					// one is left as stored.
					if (objDOCGRL.Id_Dato01 == 0)
					{
						#region Alter Table
						if (!string.IsNullOrWhiteSpace(sLLave))
						{
							CLS_MAESTRA objMaestra = new CLS_MAESTRA { ConnectionString = ConnectionString };
							string tableName = objMaestra.GetHeaderTableName(BookName);
							strSQL = string.Format(@"ALTER TABLE {0} ADD {1} nvarchar(200)", tableName, sLLave);
							SqlHelper.ExecuteNonQuery(strSQL, GLOBAL.CONFIG.SystemConnectionString, 9999);
						}
						#endregion
						objDOCGRL.Insert();
					}

					return 1;
				}
				catch (Exception ex)
				{
					throw new Exception("Campos Personalizados." + strSQL + ". " + ex.Message);
				}
			}
			else
			{
				return 0;
			}
		}
		#endregion

		#region CheckFields para retencion
		/// <summary>
		/// Metodo que permite inicializar los registros de la tabla de retenciones SAT.
		/// Principalmente es para empezar a utilizar campos personalizados existentes y no
		/// crear nuevos para no duplicar informacion.
		/// </summary>
		public void CheckFieldsPagosRetencionSAT()
		{
			try
			{
				// Looks up the Retenciones SAT template; a missing template gives id 0 and no
				// changes.
				int BookId = Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format("SELECT TOP (1) IDTEMPLATE FROM [Book_Template] WHERE BOOK_NAME = '{0}'", BookName5), GLOBAL.CONFIG.SystemConnectionString));

				#region CreateFiledsIfNotExists
				CreateFiledsIfNotExistsRetencion(BookName5, BookId);
				#endregion
			}
			catch (Exception ex)
			{
				throw ex;
			}
		}

		/// <summary>
		/// Makes sure the Retenciones SAT template has general fields for Retencion, TasaOCuota and
		/// TipoFactor and a numeric field for the tax. Each missing record gets its table column
		/// first and is then inserted. It returns 1 after all four checks and 0 when the schema or
		/// book id test fails.
		/// </summary>
		private int CreateFiledsIfNotExistsRetencion(string BookName, int BookId)
		{
			CLS_DOC_GRL01 objDOCGRL = null;
			CLS_Doc_Num03 objDOCNUM = null;
			string sLLave;
			#region Consultamos si todos los campos de la tabla de manos existe
			DataTable dtColumns = GetHeaderTableSchema((BookName));
			string strSQL = "select count(column_name) AS NumCols from INFORMATION_SCHEMA.COLUMNS where table_name = '" + (BookName) + "'";
			try
			{ Convert.ToString(SqlHelper.ExecuteScalar(strSQL, GLOBAL.CONFIG.SystemConnectionString, 9999)); }
			catch (Exception) { }
			#endregion
			LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template objTemplateBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template();

			if ((dtColumns != null) && (dtColumns.Columns.Count > 0) && (BookId > 0))
			{
				try
				{
					#region Campo Retencion
					sLLave = TimbradoXML.Retencion;
					sLLave = "[" + sLLave + "]";
					objDOCGRL = new CLS_DOC_GRL01();
					objDOCGRL.Nombre = TimbradoXML.Retencion;
					objDOCGRL.Cve_Doc = BookId;
					CLS_DOC_GRL01[] data = CLS_DOC_GRL01.SimpleHelp_FindBy(objDOCGRL);
					if (data == null || data.Length == 0)
					{
						objDOCGRL = new CLS_DOC_GRL01();
					}
					else
					{
						objDOCGRL = data[0];
					}
					objDOCGRL.C_Dato = 0;
					objDOCGRL.Coord_X = (short)5;
					objDOCGRL.Coord_Y = (short)440;
					objDOCGRL.Cve_Doc = BookId;
					objDOCGRL.Dato_Gen = TimbradoXML.Retencion;
					objDOCGRL.Documentacion = string.Empty;
					objDOCGRL.F_Obs = '0';
					objDOCGRL.Idx_Tab = (short)160;
					objDOCGRL.Llave = "";
					objDOCGRL.Longitud = (short)200;
					objDOCGRL.Nombre = TimbradoXML.Retencion;
					objDOCGRL.Nom_Col = TimbradoXML.Retencion;
					objDOCGRL.O_Dato = '1';
					objDOCGRL.Oculto = "";
					objDOCGRL.Plantilla = BookId;
					objDOCGRL.Rel_Def = '1';
					objDOCGRL.Tipo_Sec = 'E';
					objDOCGRL.Width = (short)112;
					#endregion
					if (objDOCGRL.Id_Dato01 == 0)
					{
						#region Alter Table
						if (!string.IsNullOrWhiteSpace(sLLave))
						{
							CLS_MAESTRA objMaestra = new CLS_MAESTRA { ConnectionString = ConnectionString };
							string tableName = objMaestra.GetHeaderTableName(BookName);
							strSQL = string.Format(@"ALTER TABLE {0} ADD {1} nvarchar(200)", tableName, sLLave);
							SqlHelper.ExecuteNonQuery(strSQL, GLOBAL.CONFIG.SystemConnectionString, 9999);
						}
						#endregion
						objDOCGRL.Insert();
					}

					#region Campo TasaOCuota
					// The TasaOCuota and TipoFactor columns are created as nvarchar(200) here;
					// AlterTipoFactorANDTasaOCuota recreates them elsewhere at nvarchar(50).
					sLLave = "TasaOCuota";
					sLLave = "[" + sLLave + "]";
					objDOCGRL = new CLS_DOC_GRL01();
					objDOCGRL.Nombre = "TasaOCuota";
					objDOCGRL.Cve_Doc = BookId;
					CLS_DOC_GRL01[] dataa = CLS_DOC_GRL01.SimpleHelp_FindBy(objDOCGRL);
					if (dataa == null || dataa.Length == 0)
					{
						objDOCGRL = new CLS_DOC_GRL01();
					}
					else
					{
						objDOCGRL = dataa[0];
					}
					objDOCGRL.C_Dato = 0;
					objDOCGRL.Coord_X = (short)5;
					objDOCGRL.Coord_Y = (short)440;
					objDOCGRL.Cve_Doc = BookId;
					objDOCGRL.Dato_Gen = "TasaOCuota";
					objDOCGRL.Documentacion = string.Empty;
					objDOCGRL.F_Obs = '0';
					objDOCGRL.Idx_Tab = (short)160;
					objDOCGRL.Llave = "";
					objDOCGRL.Longitud = (short)200;
					objDOCGRL.Nombre = "TasaOCuota";
					objDOCGRL.Nom_Col = "TasaOCuota";
					objDOCGRL.O_Dato = '1';
					objDOCGRL.Oculto = "";
					objDOCGRL.Plantilla = BookId;
					objDOCGRL.Rel_Def = '1';
					objDOCGRL.Tipo_Sec = 'E';
					objDOCGRL.Width = (short)112;
					#endregion
					if (objDOCGRL.Id_Dato01 == 0)
					{
						#region Alter Table
						if (!string.IsNullOrWhiteSpace(sLLave))
						{
							CLS_MAESTRA objMaestra = new CLS_MAESTRA { ConnectionString = ConnectionString };
							string tableName = objMaestra.GetHeaderTableName(BookName);
							strSQL = string.Format(@"ALTER TABLE {0} ADD {1} nvarchar(200)", tableName, sLLave);
							SqlHelper.ExecuteNonQuery(strSQL, GLOBAL.CONFIG.SystemConnectionString, 9999);
						}
						#endregion
						objDOCGRL.Insert();
					}

					#region Campo TipoFactor
					sLLave = "TipoFactor";
					sLLave = "[" + sLLave + "]";
					objDOCGRL = new CLS_DOC_GRL01();
					objDOCGRL.Nombre = "TipoFactor";
					objDOCGRL.Cve_Doc = BookId;
					data = CLS_DOC_GRL01.SimpleHelp_FindBy(objDOCGRL);
					if (data == null || data.Length == 0)
					{
						objDOCGRL = new CLS_DOC_GRL01();
					}
					else
					{
						objDOCGRL = data[0];
					}
					objDOCGRL.C_Dato = 0;
					objDOCGRL.Coord_X = (short)5;
					objDOCGRL.Coord_Y = (short)440;
					objDOCGRL.Cve_Doc = BookId;
					objDOCGRL.Dato_Gen = "TipoFactor";
					objDOCGRL.Documentacion = string.Empty;
					objDOCGRL.F_Obs = '0';
					objDOCGRL.Idx_Tab = (short)160;
					objDOCGRL.Llave = "";
					objDOCGRL.Longitud = (short)200;
					objDOCGRL.Nombre = "TipoFactor";
					objDOCGRL.Nom_Col = "TipoFactor";
					objDOCGRL.O_Dato = '1';
					objDOCGRL.Oculto = "";
					objDOCGRL.Plantilla = BookId;
					objDOCGRL.Rel_Def = '1';
					objDOCGRL.Tipo_Sec = 'E';
					objDOCGRL.Width = (short)112;
					#endregion
					if (objDOCGRL.Id_Dato01 == 0)
					{
						#region Alter Table
						if (!string.IsNullOrWhiteSpace(sLLave))
						{
							CLS_MAESTRA objMaestra = new CLS_MAESTRA { ConnectionString = ConnectionString };
							string tableName = objMaestra.GetHeaderTableName(BookName);
							strSQL = string.Format(@"ALTER TABLE {0} ADD {1} nvarchar(200)", tableName, sLLave);
							SqlHelper.ExecuteNonQuery(strSQL, GLOBAL.CONFIG.SystemConnectionString, 9999);
						}
						#endregion
						objDOCGRL.Insert();
					}

					#region Campo 20. Impuesto
					// The tax is kept as a numeric-section record, but its column is added as
					// nchar(1), which holds a single character.
					sLLave = TimbradoXML.Impuesto;
					sLLave = "[" + sLLave + "]";
					objDOCNUM = new CLS_Doc_Num03();
					objDOCNUM.Nombre = TimbradoXML.Impuesto;
					objDOCNUM.Cve_Doc = BookId;
					CLS_Doc_Num03[] dataNUM = CLS_Doc_Num03.SimpleHelp_FindBy(objDOCNUM);
					if (dataNUM == null || dataNUM.Length == 0)
					{
						objDOCNUM = new CLS_Doc_Num03();
					}
					else
					{
						objDOCNUM = dataNUM[0];
					}
					objDOCNUM.Coord_X = (short)5;
					objDOCNUM.Coord_Y = (short)440;
					objDOCNUM.Cve_Doc = BookId;
					objDOCNUM.Dato_Num = TimbradoXML.Impuesto;
					objDOCNUM.Documentacion = string.Empty;
					objDOCNUM.Idx_Tab = (short)160;
					objDOCNUM.Llave = "";
					objDOCNUM.Nombre = TimbradoXML.Impuesto;
					objDOCNUM.Nom_Col = TimbradoXML.Impuesto;
					objDOCNUM.O_Num = '1';
					objDOCNUM.Oculto = "";
					objDOCNUM.Plantilla = BookId;
					objDOCNUM.Rel_Def = '1';
					objDOCNUM.Tipo_Sec = 'E';
					objDOCNUM.Width = (short)112;
					#endregion
					if (objDOCNUM.Id_Num == 0)
					{
						#region Alter Table
						if (!string.IsNullOrWhiteSpace(sLLave))
						{
							CLS_MAESTRA objMaestra = new CLS_MAESTRA { ConnectionString = ConnectionString };
							string tableName = objMaestra.GetHeaderTableName(BookName);
							strSQL = string.Format(@"ALTER TABLE {0} ADD {1} nchar(1)", tableName, sLLave);
							SqlHelper.ExecuteNonQuery(strSQL, GLOBAL.CONFIG.SystemConnectionString, 9999);
						}
						#endregion
						objDOCNUM.Insert();
					}
					return 1;
				}
				catch (Exception ex)
				{
					throw new Exception("Campos Personalizados." + strSQL + ". " + ex.Message);
				}
			}
			else
			{
				return 0;
			}
		}

		#endregion

		#region Métodos Adicionales
		/// <summary>
		/// Returns the name, data type and maximum length of every column in a book's physical
		/// table, read from INFORMATION_SCHEMA on the system connection.
		/// </summary>
		public DataTable GetHeaderTableSchema(string BookName)
		{
			DataTable table = null;

			try
			{
				// A null or blank book name returns null without a query.
				if ((BookName != null) && (BookName.Trim() != string.Empty))
				{
					string tableName = new CLS_MAESTRA().GetHeaderTableName(BookName);

					// A book that resolves to no table name also returns null; callers treat null
					// as "skip".
					if ((tableName != null) && (tableName.Trim() != string.Empty))
					{
						table = SqlHelper.ExecuteDatatable(string.Format(@"select COLUMN_NAME as FName, DATA_TYPE as FType, CHARACTER_MAXIMUM_LENGTH as FSize from INFORMATION_SCHEMA.COLUMNS where table_name = '{0}'", tableName), GLOBAL.CONFIG.SystemConnectionString);
					}
				}

				return table;
			}
			catch (Exception e)
			{
				throw e;
			}
		}
		#endregion
	}
}
