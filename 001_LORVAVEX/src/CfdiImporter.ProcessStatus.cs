/*
 * Records import progress and cancellation data in a database. Each status method builds one SQL
 * batch as a string and runs it through SqlHelper.ExecuteNonQuery with GetConnectionString(). Each
 * batch has the same shape: two shared leading fragments, a method-specific middle, then five
 * shared trailing fragments. Every fragment comes from string.Format over a StringLookup.wk
 * template, with wk(996495537L) among its arguments. The methods share the processId field, and
 * the cancellation overloads also read generalConfig.TipoFecha to pick a date field. ImportCfdXml
 * reads one XML file into v3.3 and v3.2 comprobante objects for CreateNomina12Object3_3.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;

internal sealed partial class CfdiImporter
{
	/// <summary>
	/// Writes one outcome: imported becomes 1 or 0, and message and uuid pass through sqlEscape,
	/// with a null uuid first replaced by an empty string. Any exception from building or running
	/// the batch is caught and discarded, so the caller gets no sign that the write failed.
	/// </summary>
	private void UpdateProcessCfdi(bool imported, string message, string uuid)
	{
		try
		{
			// The order of appends is the order of statements in the batch, so the two leading
			// fragments must stay before the method-specific one and the five trailing fragments
			// after it.
			string text = string.Empty;
			text += string.Format(StringLookup.wk(996497529L), StringLookup.wk(996495537L));
			text += string.Format(StringLookup.wk(996497509L), StringLookup.wk(996495537L));
			// Arguments fill the template by position: index 0 is wk(996497486L), 1 the flag, 2
			// the escaped message, 3 the escaped uuid and 4 wk(996495537L). For example, imported
			// true with a null uuid gives 1 and an empty string.
			text += string.Format(StringLookup.wk(996497415L), StringLookup.wk(996497486L), imported ? 1 : 0, LORVAVEX.PROCNASA.Funciones.sqlEscape(message), LORVAVEX.PROCNASA.Funciones.sqlEscape(uuid ?? string.Empty), StringLookup.wk(996495537L));
			text += string.Format(StringLookup.wk(996497902L), StringLookup.wk(996495537L));
			text += string.Format(StringLookup.wk(996497807L), StringLookup.wk(996495537L));
			text += string.Format(StringLookup.wk(996497853L), StringLookup.wk(996495537L));
			text += string.Format(StringLookup.wk(996497831L), StringLookup.wk(996495537L));
			text += string.Format(StringLookup.wk(996497729L), StringLookup.wk(996495537L));
			// The whole concatenated text runs as one command, and no result is read or checked.
			LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(text, GetConnectionString());
		}
		catch (Exception)
		{
		}
	}

	/// <summary>
	/// Formats sessionId and the processId field into a single statement as plain integers, with no
	/// escaping. Unlike UpdateProcessCfdi, a failure here reaches the caller.
	/// </summary>
	private void LogSession(int sessionId)
	{
		try
		{
			string text = string.Empty;
			text += string.Format(StringLookup.wk(996497529L), StringLookup.wk(996495537L));
			text += string.Format(StringLookup.wk(996497509L), StringLookup.wk(996495537L));
			text += string.Format(StringLookup.wk(996497773L), StringLookup.wk(996497603L), sessionId, processId, StringLookup.wk(996495537L));
			text += string.Format(StringLookup.wk(996497902L), StringLookup.wk(996495537L));
			text += string.Format(StringLookup.wk(996497807L), StringLookup.wk(996495537L));
			text += string.Format(StringLookup.wk(996497853L), StringLookup.wk(996495537L));
			text += string.Format(StringLookup.wk(996497831L), StringLookup.wk(996495537L));
			text += string.Format(StringLookup.wk(996497729L), StringLookup.wk(996495537L));
			LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(text, GetConnectionString());
		}
		catch (Exception ex)
		{
			// The original exception is replaced by a new Exception whose text is wk(996497705L)
			// formatted with ex.Message, so callers get the message text but not the original
			// exception type.
			throw new Exception(string.Format(StringLookup.wk(996497705L), ex.Message));
		}
	}

	private void UpdateImportProcess(int recordId, int cfdiType, string errorText)
	{
		try
		{
			// cfdiType picks a pair of values. 0 gives wk(996498167L) and wk(996498056L), and any
			// other value, such as 1 or -1, gives wk(996498125L) and wk(996498146L). The pair
			// fills the same argument positions in both branches below.
			string firstValue = ((cfdiType != 0) ? StringLookup.wk(996498125L) : StringLookup.wk(996498167L));
			string secondValue = ((cfdiType != 0) ? StringLookup.wk(996498146L) : StringLookup.wk(996498056L));
			string text = string.Empty;
			text += string.Format(StringLookup.wk(996497529L), StringLookup.wk(996495537L));
			text += string.Format(StringLookup.wk(996497509L), StringLookup.wk(996495537L));
			// A null or empty errorText takes the single-statement path, and any other text
			// selects the longer nine-fragment sequence. errorText itself is only tested here and
			// is never formatted into the SQL.
			if (string.IsNullOrEmpty(errorText))
			{
				text += string.Format(StringLookup.wk(996498102L), StringLookup.wk(996497603L), recordId, processId, StringLookup.wk(996495537L), firstValue, secondValue);
			}
			else
			{
				text += string.Format(StringLookup.wk(996498038L), StringLookup.wk(996495537L));
				text += string.Format(StringLookup.wk(996497939L), StringLookup.wk(996495537L));
				text += string.Format(StringLookup.wk(996497966L), StringLookup.wk(996495537L));
				// Uses the params object[] overload explicitly, and its three values fill
				// positions 0 to 2 like the other calls. This fragment gets processId but not
				// recordId.
				text += string.Format(StringLookup.wk(996498430L), new object[3] { StringLookup.wk(996497603L), processId, StringLookup.wk(996495537L) });
				text += string.Format(StringLookup.wk(996498300L), StringLookup.wk(996495537L));
				// This fragment combines recordId, processId and firstValue, and the fragment two
				// steps later adds secondValue as well.
				text += string.Format(StringLookup.wk(996498225L), StringLookup.wk(996497603L), recordId, processId, StringLookup.wk(996495537L), firstValue);
				text += string.Format(StringLookup.wk(996484342L), StringLookup.wk(996495537L));
				text += string.Format(StringLookup.wk(996484251L), StringLookup.wk(996497603L), recordId, processId, StringLookup.wk(996495537L), firstValue, secondValue);
				text += string.Format(StringLookup.wk(996484185L), StringLookup.wk(996495537L));
			}
			text += string.Format(StringLookup.wk(996497902L), StringLookup.wk(996495537L));
			text += string.Format(StringLookup.wk(996497807L), StringLookup.wk(996495537L));
			text += string.Format(StringLookup.wk(996497853L), StringLookup.wk(996495537L));
			text += string.Format(StringLookup.wk(996497831L), StringLookup.wk(996495537L));
			text += string.Format(StringLookup.wk(996497729L), StringLookup.wk(996495537L));
			LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(text, GetConnectionString());
		}
		catch (Exception ex)
		{
			// Uses the same wrapping as LogSession, so any SqlHelper failure reaches the caller as
			// a plain Exception carrying only the message.
			throw new Exception(string.Format(StringLookup.wk(996497705L), ex.Message));
		}
	}

	/// <summary>
	/// Builds a batch for the current processId against the header table that
	/// masterData.GetHeaderTableName returns for wk(996425505L). Exceptions are swallowed, so a
	/// failed lookup or execution stays invisible to the caller.
	/// </summary>
	public void MarkMasterCancelled()
	{
		try
		{
			string text = string.Empty;
			string headerTableName = masterData.GetHeaderTableName(StringLookup.wk(996425505L));
			// The date field depends on generalConfig.TipoFecha. If it equals wk(996484169L),
			// wk(996442031L) is used; any other value, including null, gives wk(996441941L).
			text = ((!(generalConfig.TipoFecha == StringLookup.wk(996484169L))) ? StringLookup.wk(996441941L) : StringLookup.wk(996442031L));
			string sql = string.Empty;
			sql += string.Format(StringLookup.wk(996497529L), StringLookup.wk(996495537L));
			sql += string.Format(StringLookup.wk(996497509L), StringLookup.wk(996495537L));
			sql += string.Format(StringLookup.wk(996484206L), StringLookup.wk(996495537L));
			sql += string.Format(StringLookup.wk(996484105L), StringLookup.wk(996495537L));
			sql += string.Format(StringLookup.wk(996484130L), processId, StringLookup.wk(996495537L));
			// The timestamp is DateTime.Now on the local machine at build time, formatted with the
			// wk(996439066L) pattern, which all three overloads use.
			sql += string.Format(StringLookup.wk(996484543L), headerTableName, text, processId, StringLookup.wk(996495537L), DateTime.Now.ToString(StringLookup.wk(996439066L)));
			sql += string.Format(StringLookup.wk(996497902L), StringLookup.wk(996495537L));
			sql += string.Format(StringLookup.wk(996497807L), StringLookup.wk(996495537L));
			sql += string.Format(StringLookup.wk(996497853L), StringLookup.wk(996495537L));
			sql += string.Format(StringLookup.wk(996497831L), StringLookup.wk(996495537L));
			sql += string.Format(StringLookup.wk(996497729L), StringLookup.wk(996495537L));
			LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sql, GetConnectionString());
		}
		catch (Exception)
		{
		}
	}

	/// <summary>
	/// Does nothing when uuids is null or empty. Otherwise the whole string is escaped once and
	/// formatted in as a single value, so whatever list format the caller uses passes through
	/// unchanged.
	/// </summary>
	public void MarkMasterCancelled(string uuids)
	{
		try
		{
			if (!string.IsNullOrEmpty(uuids))
			{
				string text = string.Empty;
				// Picks the date field from generalConfig.TipoFecha compared with wk(996432064L),
				// then targets the table given by wk(996495903L) directly rather than through
				// masterData.
				text = ((!(generalConfig.TipoFecha == StringLookup.wk(996432064L))) ? StringLookup.wk(996441941L) : StringLookup.wk(996442031L));
				string sql = string.Empty;
				sql += string.Format(StringLookup.wk(996497529L), StringLookup.wk(996495537L));
				sql += string.Format(StringLookup.wk(996497509L), StringLookup.wk(996495537L));
				sql += string.Format(StringLookup.wk(996484681L), StringLookup.wk(996495903L), text, processId, StringLookup.wk(996495537L), DateTime.Now.ToString(StringLookup.wk(996439066L)), LORVAVEX.PROCNASA.Funciones.sqlEscape(uuids));
				sql += string.Format(StringLookup.wk(996497902L), StringLookup.wk(996495537L));
				sql += string.Format(StringLookup.wk(996497807L), StringLookup.wk(996495537L));
				sql += string.Format(StringLookup.wk(996497853L), StringLookup.wk(996495537L));
				sql += string.Format(StringLookup.wk(996497831L), StringLookup.wk(996495537L));
				sql += string.Format(StringLookup.wk(996497729L), StringLookup.wk(996495537L));
				LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sql, GetConnectionString());
			}
		}
		catch (Exception)
		{
		}
	}

	/// <summary>
	/// Each row supplies item[0], which is escaped into the statement, and item[1], an optional
	/// date. Every row needs at least two elements or indexing throws. A null or empty list skips
	/// all work, and unlike the other overloads, exceptions are rethrown.
	/// </summary>
	public void MarkMasterCancelled(List<string[]> rows)
	{
		try
		{
			if (rows != null && rows.Count >= 1)
			{
				string dateField = ((!(generalConfig.TipoFecha == StringLookup.wk(996432064L))) ? StringLookup.wk(996441941L) : StringLookup.wk(996442031L));
				string text = string.Empty;
				text += string.Format(StringLookup.wk(996497529L), StringLookup.wk(996495537L));
				text += string.Format(StringLookup.wk(996497509L), StringLookup.wk(996495537L));
				foreach (string[] item in rows)
				{
					// A null or empty item[1] adds no date clause. Otherwise the value is trimmed,
					// parsed by Convert.ToDateTime under the current culture and reformatted with
					// wk(996439066L). An unparsable value throws FormatException before anything
					// runs, so no row of the batch is written.
					string dateClause = (string.IsNullOrEmpty(item[1]) ? string.Empty : string.Format(StringLookup.wk(996485054L), Convert.ToDateTime(item[1].ToString().Trim()).ToString(StringLookup.wk(996439066L))));
					// Appends one statement per row inside the same batch, so three rows give
					// three statements, all run in one call. DateTime.Now is read per row, so the
					// timestamps of different rows can differ slightly.
					text += string.Format(StringLookup.wk(996484954L), StringLookup.wk(996495903L), dateField, processId, StringLookup.wk(996495537L), DateTime.Now.ToString(StringLookup.wk(996439066L)), LORVAVEX.PROCNASA.Funciones.sqlEscape(item[0] ?? string.Empty), dateClause);
				}
				text += string.Format(StringLookup.wk(996497902L), StringLookup.wk(996495537L));
				text += string.Format(StringLookup.wk(996497807L), StringLookup.wk(996495537L));
				text += string.Format(StringLookup.wk(996497853L), StringLookup.wk(996495537L));
				text += string.Format(StringLookup.wk(996497831L), StringLookup.wk(996495537L));
				text += string.Format(StringLookup.wk(996497729L), StringLookup.wk(996495537L));
				LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(text, GetConnectionString());
			}
		}
		catch (Exception)
		{
			// A bare throw keeps the original exception and stack trace, so the caller sees, for
			// example, the FormatException from a bad date.
			throw;
		}
	}

	/// <summary>
	/// Calls IsReadableXml 150000 times with the same wk(996483213L) argument and ignores every
	/// result. Everything runs on the calling thread, so the message box appears only after the
	/// last iteration.
	/// </summary>
	public void RunLoadTest()
	{
		for (int i = 0; i < 150000; i++)
		{
			IsReadableXml(StringLookup.wk(996483213L));
		}
		MessageBox.Show(StringLookup.wk(996483170L));
	}

	/// <summary>
	/// Reads the XML at path wk(996483096L) three ways: as text through CLS_IoXML_BAL, as a cfdv3_3
	/// Comprobante via LoadFromFile, and later as a DataSet. The results are combined into master
	/// and comprobante info objects.
	/// </summary>
	public void ImportCfdXml()
	{
		LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL cLS_CompaniaBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL();
		LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo facturakInfo = cLS_CompaniaBAL.GetCompaniaInfo();
		string text = (StringLookup.wk(996483096L));
		LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3.Comprobante comprobante = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3.Comprobante();
		LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_gMaestraInfo cLS_gMaestraInfo = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_gMaestraInfo();
		LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_IoXML_BAL cLS_IoXML_BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_IoXML_BAL();
		// Company info from GetCompaniaInfo is attached to the BAL before the validation and read
		// calls that follow.
		cLS_IoXML_BAL.FacturakInfo = facturakInfo;
		// The return value of IsValid is not used, so processing continues whatever it reports.
		cLS_IoXML_BAL.IsValid(text);
		cLS_gMaestraInfo.XML = cLS_IoXML_BAL.ReadTextFile(text, null);
		comprobante = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(text);
		// The returned object replaces cLS_gMaestraInfo, and its uuid and Origen are read further
		// down.
		cLS_gMaestraInfo = cLS_IoXML_BAL.GetXMLInfo3_3(cLS_gMaestraInfo, comprobante, new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_BitacoraInfo());
		cLS_IoXML_BAL.GetImpuestosTrasladados();
		cLS_IoXML_BAL.GetImpuestosRetenidos();
		cLS_IoXML_BAL.GetPagos();
		string headerTableName = masterData.GetHeaderTableName(StringLookup.wk(996417701L));
		string headerTableName2 = masterData.GetHeaderTableName(StringLookup.wk(996419517L));
		string headerTableName3 = masterData.GetHeaderTableName(StringLookup.wk(996428319L));
		string detailTableName = masterData.GetDetailTableName(StringLookup.wk(996428319L));
		string headerTableName5 = masterData.GetHeaderTableName(StringLookup.wk(996428768L));
		string headerTableName6 = masterData.GetHeaderTableName(StringLookup.wk(996428673L));
		string headerTableName7 = masterData.GetHeaderTableName(StringLookup.wk(996428630L));
		string headerTableName8 = masterData.GetHeaderTableName(StringLookup.wk(996428658L));
		string headerTableName9 = masterData.GetHeaderTableName(StringLookup.wk(996428558L));
		string headerTableName10 = masterData.GetHeaderTableName(StringLookup.wk(996423436L));
		LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_ReciboSAT_BAL cLS_ReciboSAT_BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_ReciboSAT_BAL();
		LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante comprobante2 = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante();
		CFDLib.Entities.Complementos.Nomina12.NominaEntity nominaEntity = new CFDLib.Entities.Complementos.Nomina12.NominaEntity();
		// Builds the comprobante info in two stages. A first object is created from the master
		// info, then CreategComprobanteObject3_3 receives it together with the v3.3 comprobante
		// and the file path, and its result replaces it.
		LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_gComprobanteInfo cLS_gComprobanteInfo = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer.CLS_IoXMLBAL.CreategComprobanteObject(null, cLS_gMaestraInfo, 0);
		cLS_gComprobanteInfo = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer.CLS_IoXMLBAL().CreategComprobanteObject3_3(cLS_gComprobanteInfo, comprobante, text);
		string uuid = cLS_gMaestraInfo.uuid;
		LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante comprobante3 = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante();
		// Only when Origen equals wk(996471523L) are the v3.3 fields copied into a v3.2
		// comprobante and passed to CreateNomina12Object3_3; any other Origen skips that step.
		if (cLS_gMaestraInfo.Origen == StringLookup.wk(996471523L))
		{
			comprobante2.Complemento = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteComplemento();
			comprobante2.Complemento.Any = comprobante.Complemento.Any;
			comprobante2.Emisor = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteEmisor();
			comprobante2.Emisor.rfc = comprobante.Emisor.Rfc;
			comprobante2.Emisor.nombre = comprobante.Emisor.Nombre;
			comprobante2.Receptor = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteReceptor();
			comprobante2.Receptor.rfc = comprobante.Receptor.Rfc;
			comprobante2.Receptor.nombre = comprobante.Receptor.Nombre;
			// The v3.2 receptor gets a Domicilio whose ten fields are all empty strings, so it has
			// an address object but no address data.
			comprobante2.Receptor.Domicilio = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.t_Ubicacion();
			comprobante2.Receptor.Domicilio.calle = string.Empty;
			comprobante2.Receptor.Domicilio.noExterior = string.Empty;
			comprobante2.Receptor.Domicilio.noInterior = string.Empty;
			comprobante2.Receptor.Domicilio.referencia = string.Empty;
			comprobante2.Receptor.Domicilio.colonia = string.Empty;
			comprobante2.Receptor.Domicilio.localidad = string.Empty;
			comprobante2.Receptor.Domicilio.municipio = string.Empty;
			comprobante2.Receptor.Domicilio.estado = string.Empty;
			comprobante2.Receptor.Domicilio.pais = string.Empty;
			comprobante2.Receptor.Domicilio.codigoPostal = string.Empty;
			comprobante2.serie = comprobante.Serie;
			comprobante2.folio = comprobante.Folio;
			comprobante2.Moneda = comprobante.Moneda;
			// TipoCambio is the only field here passed through ToString(); the others are assigned
			// directly.
			comprobante2.TipoCambio = comprobante.TipoCambio.ToString();
			// Field names differ between the two versions: MetodoPago fills metodoDePago and
			// FormaPago fills formaDePago, and in the concept loop ClaveUnidad fills unidad.
			comprobante2.metodoDePago = comprobante.MetodoPago;
			comprobante2.condicionesDePago = comprobante.CondicionesDePago;
			comprobante2.formaDePago = comprobante.FormaPago;
			comprobante2.subTotal = comprobante.SubTotal;
			comprobante2.total = comprobante.Total;
			comprobante2.Conceptos = new List<LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteConcepto>();
			var conceptos = comprobante.Conceptos;
			// Each v3.3 concept becomes one v3.2 concept in the same order, so both lists have the
			// same length and positions.
			foreach (LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3.ComprobanteConcepto comprobanteConcepto in conceptos)
			{
				LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteConcepto item = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteConcepto
				{
					cantidad = comprobanteConcepto.Cantidad,
					descripcion = comprobanteConcepto.Descripcion,
					importe = comprobanteConcepto.Importe,
					noIdentificacion = comprobanteConcepto.NoIdentificacion,
					unidad = comprobanteConcepto.ClaveUnidad,
					valorUnitario = comprobanteConcepto.ValorUnitario
				};
				comprobante2.Conceptos.Add(item);
			}
			// Requires at least one concept, because with an empty list index 0 throws
			// ArgumentOutOfRangeException.
			comprobante2.Conceptos[0].descripcion = comprobante.Conceptos[0].Descripcion;
			DataSet dataSet = new DataSet();
			// The same file path is read again, this time into a DataSet, which
			// CreateNomina12Object3_3 receives alongside the rebuilt v3.2 comprobante.
			dataSet.ReadXml(text);
			cLS_ReciboSAT_BAL.CreateNomina12Object3_3(dataSet, comprobante2);
		}
		LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.CLS_gMaestraSAT_DAL cLS_gMaestraSAT_DAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.CLS_gMaestraSAT_DAL();
	}
}
