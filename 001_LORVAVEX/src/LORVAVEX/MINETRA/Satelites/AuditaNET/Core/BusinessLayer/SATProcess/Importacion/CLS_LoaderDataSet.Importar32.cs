/*
 * Copies the data of a CFD version 3.2 comprobante into tables of the shared in-memory `dataSet`
 * and drives the import of a version 3.3 comprobante, with a rollback when that import fails. Each
 * loader builds detached rows and appends them to a named table. Most row identifiers come from
 * the table's current row count, so the order in which rows are appended fixes the numbers they
 * get. `ImportComprobante` calls its loaders in a fixed order and counts the steps that have
 * finished. If one throws, `RemoveRelatedRows` deletes the rows written by the finished steps and
 * the error is rethrown. The two XML readers load the file again from disk instead of using the
 * deserialized object.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Xml;
using Cfd32 = CFDlibSerializer.Entities.Cfd32;
using Cfd33 = CFDlibSerializer.Entities.Cfd33;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
	/// <summary>
	/// Clase que contiene las métodos para cargar los comprobantes para imporatar
	/// a la base de datos
	/// </summary>
	public partial class CLS_LoaderDataSet
	{
		/// <summary>
		/// Método que se encarga de cargar los datos basicos del comprobante
		/// </summary>
		/// <param name="LcObj_Comprobante">Objeto que contiene la información del comprobante</param>
		/// <param name="LcDtSet_Caption">Información de la tabla caption</param>
		/// <param name="LiNumero">Número de comprobante del consolidado</param>
		/// <returns>Identificador del comprobante recién cargado</returns>
		private int LfiImportarGeneral32(Cfd32.Comprobante LcObj_Comprobante, DataSet LcDtSet_Caption, int LiNumero)
		{
			// Any failure is rethrown as a plain Exception that carries only the message, so
			// callers see neither the original exception type nor its stack trace.
			try
			{
				// The new identifier is the row count plus one, which matches the 1-based position
				// the row will take once added; with 4 rows already present, the new row gets 5.
				int LiIden = dataSet.Tables["CPC_COMPROBANTE"].Rows.Count + 1;
				// NewRow only creates a detached row with the table's schema, and it joins the
				// table only at the final Rows.Add, so an exception raised while filling it leaves
				// CPC_COMPROBANTE unchanged.
				DataRow LcNewRow = dataSet.Tables["CPC_COMPROBANTE"].NewRow();

				// SE CREA UN NUEVO REGISTRO ***************************************************
				LcNewRow["CARCHIVO"] = DBNull.Value;
				// This identifier is also what the method returns; the concept and tax loaders
				// receive it and store it as their link back to this row.
				LcNewRow["IIDENTIFICADOR"] = LiIden;
				// The creation stamp uses the local clock and is taken when the row is built.
				LcNewRow["DFECHAALTA"] = DateTime.Now;
				LcNewRow["DFECHAMODIFICA"] = DBNull.Value;
				// The user name comes from the global session user and is not read from the
				// comprobante.
				LcNewRow["CNOMBREUSUARIO"] = PROCNASA.GLOBAL.gUsuario.Login;
				LcNewRow["CVALORVALIDACION"] = DBNull.Value;
				LcNewRow["DFECHAVALIDACION"] = DBNull.Value;
				// New rows start with hash 0, version 0 and the active flag set to 1; the tax,
				// source and complement loaders below write the same defaults.
				LcNewRow["CHASH"] = 0;
				LcNewRow["IVERSION"] = 0;
				LcNewRow["seActivo"] = 1;

				// Payment terms and discount are copied directly from the deserialized attributes,
				// with no conversion.
				LcNewRow["CFINALPAGO"] = LcObj_Comprobante.condicionesDePago;
				LcNewRow["DDESCUENTO"] = LcObj_Comprobante.descuento;

				// CEmisor**************************************
				LcNewRow["CMUNICIPIOEMISOR"] = LcObj_Comprobante.Emisor.DomicilioFiscal.calle;
				// Emisor.DomicilioFiscal is dereferenced for every column, so a comprobante
				// without an issuer fiscal address fails here with a NullReferenceException, which
				// the catch rethrows.
				LcNewRow["CCIUDADEMISOR"] = LcObj_Comprobante.Emisor.DomicilioFiscal.codigoPostal;
				LcNewRow["CDOMICILIOCOMPEMISOR"] = LcObj_Comprobante.Emisor.DomicilioFiscal.colonia;
				LcNewRow["CENTIDADFEDEMISOR"] = LcObj_Comprobante.Emisor.DomicilioFiscal.estado;
				LcNewRow["CCALLEEMISOR"] = LcObj_Comprobante.Emisor.DomicilioFiscal.municipio;
				LcNewRow["CNUMEROEXTERIOR"] = LcObj_Comprobante.Emisor.DomicilioFiscal.noExterior;
				LcNewRow["CPAISEMISOR"] = LcObj_Comprobante.Emisor.DomicilioFiscal.pais;

				// The issuer's name and RFC are read from the Emisor node itself, not from its
				// address.
				LcNewRow["CNOMBREEMISOR"] = LcObj_Comprobante.Emisor.nombre;
				LcNewRow["SRFCEMISOR"] = LcObj_Comprobante.Emisor.rfc;
				// Fuera de CEmisor***********************************

				// Campos de datos de Comprobante
				LcNewRow["CFORMAPAGO"] = LcObj_Comprobante.formaDePago;
				// The certificate number goes into the column reserved for version 3.2
				// comprobantes.
				LcNewRow["CNUMECERTIFICADO32"] = LcObj_Comprobante.noCertificado;

				// CReceptor************************************
				LcNewRow["CMUNICIPIORECEPTOR"] = LcObj_Comprobante.Receptor.Domicilio.calle;
				// Receptor.Domicilio must be present, because every column in this block
				// dereferences it.
				LcNewRow["CCIUDADRECEPTOR"] = LcObj_Comprobante.Receptor.Domicilio.codigoPostal;
				LcNewRow["CDOMICILIOCOMPRECEPTOR"] = LcObj_Comprobante.Receptor.Domicilio.colonia;
				LcNewRow["CENTIDADFEDRECEPTOR"] = LcObj_Comprobante.Receptor.Domicilio.estado;
				LcNewRow["CCALLERECEPTOR"] = LcObj_Comprobante.Receptor.Domicilio.municipio;
				LcNewRow["CNUMEROEXTERI"] = LcObj_Comprobante.Receptor.Domicilio.noExterior;
				LcNewRow["CPAISRECEPTOR"] = LcObj_Comprobante.Receptor.Domicilio.pais;

				// The receiver's name and RFC are copied the same way as the issuer's.
				LcNewRow["CNOMBRERECEPTOR"] = LcObj_Comprobante.Receptor.nombre;
				LcNewRow["SRFCRECEPTOR"] = LcObj_Comprobante.Receptor.rfc;
				// Fuera de CReceptor***********************************

				// Campos mas sobre el comprobante
				LcNewRow["CSERIE"] = LcObj_Comprobante.serie;
				// Series and folio are copied as the comprobante carries them.
				LcNewRow["CFOLIO"] = LcObj_Comprobante.folio;

				// Otros
				LcNewRow[StringLookup.wk(996535874)] = DBNull.Value;
				// These looked-up columns are always left null by the 3.2 loader.
				LcNewRow[StringLookup.wk(996416253)] = DBNull.Value;
				LcNewRow[StringLookup.wk(996535919)] = DBNull.Value;
				LcNewRow[StringLookup.wk(996535829)] = DBNull.Value;
				LcNewRow[StringLookup.wk(996532896)] = DBNull.Value;
				LcNewRow[StringLookup.wk(996535862)] = DBNull.Value;

				//Datos fiscales
				LcNewRow["CTIPODEMONEDA"] = LcDtSet_Caption.Tables["Conexiones"].Rows[0]["CTIPODEMONEDA"].ToString();
				// The same looked-up column name is used on both sides, so the value passes from
				// the caption row into this row unchanged.
				LcNewRow[StringLookup.wk(996438229)] = LcDtSet_Caption.Tables["Conexiones"].Rows[0][StringLookup.wk(996438229)].ToString();
				// LiNumero links this row to the CPC_CFDV32 row; `RemoveRelatedRows` later finds
				// comprobante rows through IIDENTIFICADORXML.
				LcNewRow["IIDENTIFICADORXML"] = LiNumero;
				LcNewRow["CTIPOCOMPROBACUBRE"] = Convert.ToDouble(dataSet.Tables["CPC_CFDV32"].Rows[LiNumero - 1]["CTIPOCOMPROBACUBRE"].ToString());
				// Subtotal and total are copied as they are, with no recalculation.
				LcNewRow["DSUBTOTAL"] = LcObj_Comprobante.subTotal;
				LcNewRow["DTOTAL"] = LcObj_Comprobante.total;

				// Datos para obtener los impuestos Trasladados*************
				LcNewRow["CIMPTRANLOCALTRASLADADO"] = DBNull.Value;
				LcNewRow["DIMPUESTOTRASLADOLOCAL"] = DBNull.Value;
				LcNewRow["DIMPUESTOTRASLADOFEDERAL"] = DBNull.Value;
				LcNewRow["DIMPUESTOTRASLADO"] = DBNull.Value;
				LcNewRow["DIMPUESTOTRASLADOLOCALPAGADO"] = DBNull.Value;
				LcNewRow["DIMPUESTOTRASLADOFEDERALPAGADO"] = DBNull.Value;
				LcNewRow["DIMPUESTOTRASLADOPAGADO"] = DBNull.Value;

				// Datos tabla CAPTION
				LcNewRow[StringLookup.wk(996420219)] = LcDtSet_Caption.Tables["Conexiones"].Rows[0][StringLookup.wk(996420219)].ToString();
				// The caption column KUSR18 is written into CUSR18; the two names differ.
				LcNewRow["CUSR18"] = LcDtSet_Caption.Tables["Conexiones"].Rows[0]["KUSR18"].ToString();

				// Se agrega el Nuevo registro a la tabla
				LcNewRow.Table.Rows.Add(LcNewRow);

				// The caller uses this identifier as the parent key for the concept and tax rows.
				return LiIden;
			}
			catch (Exception e)
			{
				// As in the other loaders, only the message survives the rethrow.
				throw new Exception(e.Message);
			}
		}

		/// <summary>
		/// Método que se encarga de cargar los conceptos del comprobante
		/// </summary>
		/// <param name="LcObj_Comprobante">Objeto que contiene la información del comprobante</param>
		/// <param name="LiIdentificadorGeneral">Identificador del Comprobante al que pertenece.</param>
		private void LfsImportarConcepto32(Cfd32.Comprobante LcObj_Comprobante, int LiIdentificadorGeneral)
		{
			// The method writes one CPC_FACTURACONCEPT row per concept; if Conceptos is null, the
			// foreach throws and the catch rethrows.
			try
			{
				foreach (Cfd32.ComprobanteConcepto concepto in LcObj_Comprobante.Conceptos)
				{
					// Each concept gets a fresh GUID stored in Identificador_XML. The rollback
					// uses this GUID to find the concept's own tax rows in another table.
					Guid LsGuid_Partida = Guid.NewGuid();

					DataRow LcDtRw_Concepto = dataSet.Tables["CPC_FACTURACONCEPT"].NewRow();
					LcDtRw_Concepto["CARCHIVO"] = DBNull.Value;
					// IIDENTIFICADOR holds the parent comprobante's identifier, not a per-row
					// counter, so all concepts of one comprobante share the same value.
					LcDtRw_Concepto["IIDENTIFICADOR"] = LiIdentificadorGeneral;
					LcDtRw_Concepto["DFECHAALTA"] = DateTime.Now;
					LcDtRw_Concepto["DFECHAMODIFICA"] = DBNull.Value;
					LcDtRw_Concepto["DFECHAVALIDACION"] = DBNull.Value;
					LcDtRw_Concepto["CNOMBREUSUARIO"] = PROCNASA.GLOBAL.gUsuario.Login;
					// The concept rows set only the creation stamp, user and active flag; hash,
					// version and validation value are not written here.
					LcDtRw_Concepto["seActivo"] = 1;

					// Description, identification number and unit are copied as text.
					LcDtRw_Concepto["CDESCRIPCION"] = concepto.descripcion;
					LcDtRw_Concepto["CNOIDENTIFICACION"] = concepto.noIdentificacion;
					LcDtRw_Concepto["CUNIDAD"] = concepto.unidad;
					// This group of looked-up columns is always null for 3.2 concepts.
					LcDtRw_Concepto[StringLookup.wk(996466861)] = DBNull.Value;
					LcDtRw_Concepto[StringLookup.wk(996420597)] = DBNull.Value;
					LcDtRw_Concepto[StringLookup.wk(996420577)] = DBNull.Value;
					LcDtRw_Concepto[StringLookup.wk(996466798)] = DBNull.Value;
					LcDtRw_Concepto[StringLookup.wk(996466711)] = DBNull.Value;
					LcDtRw_Concepto[StringLookup.wk(996467094)] = DBNull.Value;
					LcDtRw_Concepto[StringLookup.wk(996467134)] = DBNull.Value;

					// Quantity, amount and unit price come straight from the concept's attributes.
					LcDtRw_Concepto["DCANTIDAD"] = concepto.cantidad;
					LcDtRw_Concepto["DIMPORTE"] = concepto.importe;
					LcDtRw_Concepto["DPRECIO"] = concepto.valorUnitario;

					// This second group of looked-up columns is also left null.
					LcDtRw_Concepto[StringLookup.wk(996466777)] = DBNull.Value;
					LcDtRw_Concepto[StringLookup.wk(996466753)] = DBNull.Value;
					LcDtRw_Concepto[StringLookup.wk(996466750)] = DBNull.Value;
					LcDtRw_Concepto[StringLookup.wk(996466725)] = DBNull.Value;
					LcDtRw_Concepto[StringLookup.wk(996467151)] = DBNull.Value;
					LcDtRw_Concepto[StringLookup.wk(996467197)] = DBNull.Value;
					LcDtRw_Concepto[StringLookup.wk(996467178)] = DBNull.Value;
					LcDtRw_Concepto[StringLookup.wk(996467108)] = DBNull.Value;
					LcDtRw_Concepto[StringLookup.wk(996467018)] = DBNull.Value;
					LcDtRw_Concepto[StringLookup.wk(996467059)] = DBNull.Value;
					// The GUID is stored as its standard string form, which the rollback filter
					// compares against.
					LcDtRw_Concepto["Identificador_XML"] = LsGuid_Partida.ToString();

					// Se agrega el Nuevo registro a la tabla
					LcDtRw_Concepto.Table.Rows.Add(LcDtRw_Concepto);
				}
			}
			catch (Exception e)
			{
				// The message is kept and the original exception is dropped.
				throw new Exception(e.Message);
			}
		}

		/// <summary>
		/// Método que se encarga de cargar los impuestos del comprobante
		/// </summary>
		private void LfsImportarImpuestos32(Cfd32.Comprobante LcObj_Comprobante, int LiIdentificadorGeneral)
		{
			// Transferred taxes are loaded before withheld ones; if the first call fails, the
			// second does not run.
			try
			{
				// Both loaders receive the parent identifier and store it as
				// IIDENTIFICADORAUTOMAT.
				LfsImportarImpuestosTrasladados32(LcObj_Comprobante, LiIdentificadorGeneral);
				LfsImportarImpuestosRetenciones32(LcObj_Comprobante, LiIdentificadorGeneral);
			}
			catch (Exception e)
			{
				// The method name is put in front of the inner message so the failing stage can be
				// identified.
				throw new Exception("Method: LfsImportarImpuestos32 " + e.Message);
			}
		}

		/// <summary> 
		/// Método que se encarga de cargar los impuestos trasladados del comprobante
		/// </summary>
		/// <param name="LcObj_Comprobante">Objeto que contiene la información del comprobante</param>
		/// <param name="LiIdentificadorGeneral">Identificador del Comprobante al que pertenece.</param>
		private void LfsImportarImpuestosTrasladados32(Cfd32.Comprobante LcObj_Comprobante, int LiIdentificadorGeneral)
		{
			try
			{
				// Impuestos must be non-null, and Traslados is enumerated directly, so a missing
				// node throws.
				foreach (Cfd32.ComprobanteImpuestosTraslado impuesto in LcObj_Comprobante.Impuestos.Traslados)
				{
					// The count is read again on each iteration, so the numbers keep rising: with
					// 2 rows already present, the first tax gets 3 and the next gets 4.
					int LiIdReg = dataSet.Tables[StringLookup.wk(996459644)].Rows.Count;

					// Inserción de los datos en la tabla de Impuestos***********
					DataRow LcDtRw_Fact = dataSet.Tables[StringLookup.wk(996459644)].NewRow();
					// IIDENTIFICADOR1 and IIDENTIFICADOR both receive this counter, so the link to
					// the comprobante is held only by IIDENTIFICADORAUTOMAT.
					LcDtRw_Fact["IIDENTIFICADOR1"] = LiIdReg + 1;
					LcDtRw_Fact["CARCHIVO"] = DBNull.Value;
					LcDtRw_Fact["IIDENTIFICADOR"] = LiIdReg + 1;
					LcDtRw_Fact["DFECHAALTA"] = DateTime.Now;
					LcDtRw_Fact["DFECHAMODIFICA"] = DBNull.Value;
					LcDtRw_Fact["CNOMBREUSUARIO"] = PROCNASA.GLOBAL.gUsuario.Login;
					LcDtRw_Fact["CVALORVALIDACION"] = DBNull.Value;
					LcDtRw_Fact["DFECHAVALIDACION"] = DBNull.Value;
					LcDtRw_Fact["CHASH"] = 0;
					LcDtRw_Fact["IVERSION"] = 0;
					LcDtRw_Fact["seActivo"] = 1;

					// The tax type, rate and amount come from the transfer node; the amount goes
					// into a looked-up column.
					LcDtRw_Fact["CTIPOIMPUESTO"] = impuesto.impuesto;
					LcDtRw_Fact["CINFORMACION_101"] = DBNull.Value;
					// Step 5 of `RemoveRelatedRows` deletes transferred taxes by matching this
					// column against the parent identifier.
					LcDtRw_Fact["IIDENTIFICADORAUTOMAT"] = LiIdentificadorGeneral;
					LcDtRw_Fact["DPORCENTAJEIMPUESTO"] = impuesto.tasa;
					LcDtRw_Fact[StringLookup.wk(996417715)] = impuesto.importe;
					// The transfer column stays null; only the looked-up amount column carries the
					// value.
					LcDtRw_Fact["DTRASLADO"] = DBNull.Value;

					// The row joins the table only here, so a failure in one iteration leaves
					// earlier taxes added and later ones missing.
					LcDtRw_Fact.Table.Rows.Add(LcDtRw_Fact);
				}
			}
			catch (Exception e)
			{
				throw new Exception(e.Message);
			}
		}

		/// <summary> 
		/// Método que se encarga de cargar los impuestos retenidos del comprobante
		/// </summary>
		/// <param name="LcObj_Comprobante">Objeto que contiene la información del comprobante</param>
		/// <param name="LiIdentificadorGeneral">Identificador del Comprobante al que pertenece.</param>
		private void LfsImportarImpuestosRetenciones32(Cfd32.Comprobante LcObj_Comprobante, int LiIdentificadorGeneral)
		{
			try
			{
				// Retenciones is enumerated the same way as Traslados, and a null collection
				// throws.
				foreach (Cfd32.ComprobanteImpuestosRetencion retencion in LcObj_Comprobante.Impuestos.Retenciones)
				{
					// This uses the same counting scheme as transferred taxes, but applied to the
					// withholding table.
					int LiIdReg = dataSet.Tables[StringLookup.wk(996459619)].Rows.Count;

					// Inserción de los datos en la tabla de Impuestos***********
					DataRow LcDtRw_Fact = dataSet.Tables[StringLookup.wk(996459619)].NewRow();
					// The defaults match the transfer rows, while the rate, CINFORMACION_101 and
					// DTRASLADO are never set for withholdings.
					LcDtRw_Fact["IIDENTIFICADOR1"] = LiIdReg + 1;
					LcDtRw_Fact["CARCHIVO"] = DBNull.Value;
					LcDtRw_Fact["IIDENTIFICADOR"] = LiIdReg + 1;
					LcDtRw_Fact["DFECHAALTA"] = DateTime.Now;
					LcDtRw_Fact["DFECHAMODIFICA"] = DBNull.Value;
					LcDtRw_Fact["CNOMBREUSUARIO"] = PROCNASA.GLOBAL.gUsuario.Login;
					LcDtRw_Fact["CVALORVALIDACION"] = DBNull.Value;
					LcDtRw_Fact["DFECHAVALIDACION"] = DBNull.Value;
					LcDtRw_Fact["CHASH"] = 0;
					LcDtRw_Fact["IVERSION"] = 0;
					LcDtRw_Fact["seActivo"] = 1;
					// Only the tax type and amount are taken from each withholding;
					// IIDENTIFICADORAUTOMAT gives step 5 of the rollback its match.
					LcDtRw_Fact["CTIPOIMPUESTO"] = retencion.impuesto;
					LcDtRw_Fact["IIDENTIFICADORAUTOMAT"] = LiIdentificadorGeneral;
					LcDtRw_Fact[StringLookup.wk(996417715)] = retencion.importe;

					LcDtRw_Fact.Table.Rows.Add(LcDtRw_Fact);
				}
			}
			catch (Exception e)
			{
				throw new Exception(e.Message);
			}
		}

		/// <summary>
		/// Método para leer el XML y extraer los datos requeridos
		/// </summary>
		/// <param name="LsRutaXml">Ruta del XML origen de datos.</param>
		/// <param name="LiNumero">Número de comprobante del consolidado</param>
		private void InsertXmlSourceRow(string LsRutaXml, int LiNumero)
		{
			// The XML file is parsed again from its path, separately from the deserialized
			// comprobante object.
			XmlDocument XMLDoc = new XmlDocument();
			// With XmlResolver set to null, XmlDocument does not fetch external DTDs or entities
			// while loading.
			XMLDoc.XmlResolver = null;
			string LsValor = string.Empty;

			try
			{
				// Load errors are swallowed: the document stays empty, DocumentElement stays null
				// and no row is written.
				XMLDoc.Load(LsRutaXml);
			}
			catch (Exception)
			{
			}

			// DocumentElement is null when the load failed, and that is what skips the whole
			// insert.
			if (XMLDoc != null && XMLDoc.DocumentElement != null)
			{
				// Matching elements are visited in document order; the first one with non-blank
				// text supplies the value and ends the loop.
				foreach (XmlNode Eti_Nodo in XMLDoc.GetElementsByTagName(StringLookup.wk(996426465)))
				{
					LsValor = Eti_Nodo.InnerText;

					// Blank or whitespace-only text does not count, so the loop moves on to the
					// next match.
					if (!string.IsNullOrWhiteSpace(LsValor))
						break;
				}

				// If no element matches, or every match is blank, the method returns without
				// adding a row.
				if (!string.IsNullOrWhiteSpace(LsValor))
				{
					// The source row's identifiers are the current count plus one, written to both
					// IIDENTIFICADOR1 and IIDENTIFICADOR.
					int LiIden = dataSet.Tables[StringLookup.wk(996426014)].Rows.Count;

					// SE CREA UN NUEVO REGISTRO ***************************************************
					var LdrRowEmch = dataSet.Tables[StringLookup.wk(996426014)].NewRow();

					// Campos default de todos los archivos
					LdrRowEmch["IIDENTIFICADOR1"] = LiIden + 1;
					LdrRowEmch["CARCHIVO"] = DBNull.Value;
					LdrRowEmch["IIDENTIFICADOR"] = LiIden + 1;
					LdrRowEmch["DFECHAALTA"] = DateTime.Now;
					LdrRowEmch["DFECHAMODIFICA"] = DBNull.Value;
					LdrRowEmch["CNOMBREUSUARIO"] = PROCNASA.GLOBAL.gUsuario.Login;
					LdrRowEmch["CVALORVALIDACION"] = DBNull.Value;
					LdrRowEmch["DFECHAVALIDACION"] = DBNull.Value;
					LdrRowEmch["CHASH"] = 0;
					LdrRowEmch["IVERSION"] = 0;
					LdrRowEmch["seActivo"] = 1;

					// The text is stored in a column whose name is the same looked-up string as
					// the element tag.
					LdrRowEmch[StringLookup.wk(996426465)] = LsValor;

					// LiNumero is read as a 1-based position into CPC_CFDV32; `ImportComprobante`
					// passes the parent identifier here, so that identifier must equal the parent
					// row's position.
					LdrRowEmch[StringLookup.wk(996438229)] = dataSet.Tables["CPC_CFDV32"].Rows[LiNumero - 1][StringLookup.wk(996438229)].ToString();

					// The row is added only after all columns are set, so a failed CPC_CFDV32
					// lookup leaves the table unchanged.
					LdrRowEmch.Table.Rows.Add(LdrRowEmch);
				}
			}
		}

		/// <summary>
		/// Método para leer el XML y extraer los datos de sus complementos
		/// </summary>
		/// <param name="LsRutaXml">Ruta del XML origen de datos.</param>
		/// <param name="LiNumero">Número de comprobante del consolidado</param>
		private void InsertXmlComplementRows(string LsRutaXml, int LiNumero)
		{
			// This parse follows the same rules as the source-row reader: no external resolution,
			// and load failures are ignored.
			XmlDocument XMLDoc = new XmlDocument();
			XMLDoc.XmlResolver = null;

			try
			{
				XMLDoc.Load(LsRutaXml);
			}
			catch (Exception)
			{
			}

			// Errors in the complement and detail parsing below are rethrown with a looked-up
			// prefix in front of the message.
			try
			{
				// Each element with the looked-up tag adds one complement row; if there are none,
				// the loop does nothing.
				foreach (XmlNode node in XMLDoc.GetElementsByTagName(StringLookup.wk(996486677)))
				{
					// The complement identifier is the count plus one and becomes the parent key
					// that the detail rows copy.
					int LiIden = dataSet.Tables[StringLookup.wk(996485479)].Rows.Count + 1;

					var LcRow = dataSet.Tables[StringLookup.wk(996485479)].NewRow();

					LcRow["CARCHIVO"] = DBNull.Value;
					LcRow["IIDENTIFICADOR"] = LiIden;
					LcRow["DFECHAALTA"] = DateTime.Now;
					LcRow["DFECHAMODIFICA"] = DBNull.Value;
					LcRow["CNOMBREUSUARIO"] = PROCNASA.GLOBAL.gUsuario.Login;
					LcRow["CVALORVALIDACION"] = DBNull.Value;
					LcRow["DFECHAVALIDACION"] = DBNull.Value;
					LcRow["CHASH"] = 0;
					LcRow["IVERSION"] = 0;
					LcRow["seActivo"] = 1;

					// Attribute names are lowercased before comparison; attributes that match no
					// branch are ignored, and their columns keep their default value.
					foreach (XmlAttribute attri in node.Attributes)
					{
						string attriyName = attri.Name.ToLower();

						if (attriyName == StringLookup.wk(996418152))
						{
							LcRow[StringLookup.wk(996418152)] = Convert.ToDouble(attri.Value);
						}
						else if (attriyName == StringLookup.wk(996418123))
						{
							// Several attributes are stored under a column name different from the
							// attribute name.
							LcRow[StringLookup.wk(996416028)] = attri.Value;
						}
						else if (attriyName == StringLookup.wk(996486703))
						{
							LcRow[StringLookup.wk(996416046)] = attri.Value;
						}
						else if (attriyName == StringLookup.wk(996487128))
						{
							LcRow[StringLookup.wk(996416501)] = attri.Value;
						}
						else if (attriyName == StringLookup.wk(996416391))
						{
							// Only this branch copies the CPC_CFDV32 value, so that column is
							// filled only when this attribute is present.
							LcRow[StringLookup.wk(996416391)] = Convert.ToDouble(attri.Value);
							LcRow[StringLookup.wk(996438229)] = dataSet.Tables["CPC_CFDV32"].Rows[LiNumero - 1][StringLookup.wk(996438229)].ToString();
						}
					}
					// The row is added whether or not any attribute matched.
					LcRow.Table.Rows.Add(LcRow);
				}

				// For the detail section, only the first element with this tag is searched for
				// detail nodes.
				XmlNodeList LcNodos = XMLDoc.GetElementsByTagName(StringLookup.wk(996487107));

				// GetElementsByTagName returns an empty list rather than null, so the Count check
				// is what skips the section.
				if (LcNodos != null && LcNodos.Count > 0)
				{
					// Detail nodes are the descendants of the first section element that carry the
					// second looked-up tag.
					foreach (XmlNode node in ((XmlElement)LcNodos[0]).GetElementsByTagName(StringLookup.wk(996487139)))
					{
						// LiIdReg numbers the detail rows; LiIdPadre points at the last complement
						// row written so far.
						int LiIdReg = dataSet.Tables[StringLookup.wk(996485390)].Rows.Count;
						int LiIdPadre = dataSet.Tables[StringLookup.wk(996485479)].Rows.Count;

						var LcRowDetalle = dataSet.Tables[StringLookup.wk(996485390)].NewRow();

						LcRowDetalle["CARCHIVO"] = DBNull.Value;
						LcRowDetalle["IIDENTIFICADOR1"] = LiIdReg + 1;
						// Every detail row is attached to the most recently added complement row;
						// if the complement table is empty, Rows[-1] throws.
						LcRowDetalle["IIDENTIFICADOR"] = dataSet.Tables[StringLookup.wk(996485479)].Rows[LiIdPadre - 1]["IIDENTIFICADOR"];
						LcRowDetalle["DFECHAALTA"] = DateTime.Now;
						LcRowDetalle["DFECHAMODIFICA"] = DBNull.Value;
						LcRowDetalle["DFECHAVALIDACION"] = DBNull.Value;
						LcRowDetalle["CNOMBREUSUARIO"] = PROCNASA.GLOBAL.gUsuario.Login;
						LcRowDetalle["seActivo"] = 1;

						foreach (XmlAttribute attri in node.Attributes)
						{
							string attriyName = attri.Name.ToLower();

							if (attriyName == StringLookup.wk(996416420))
							{
								LcRowDetalle[StringLookup.wk(996416420)] = attri.Value;
							}
							else if (attriyName == StringLookup.wk(996417866))
							{
								// This attribute is parsed as a date with Convert.ToDateTime, so
								// an unparseable value throws.
								LcRowDetalle[StringLookup.wk(996417866)] = Convert.ToDateTime(attri.Value);
							}
							else if (attriyName == StringLookup.wk(996420802))
							{
								LcRowDetalle[StringLookup.wk(996420802)] = attri.Value;
							}
							else if (attriyName == StringLookup.wk(996418099))
							{
								LcRowDetalle[StringLookup.wk(996418099)] = attri.Value;
							}
							else if (attriyName == StringLookup.wk(996420856))
							{
								LcRowDetalle[StringLookup.wk(996420856)] = attri.Value;
							}
							else if (attriyName == StringLookup.wk(996487044))
							{
								// This attribute is also written under a different looked-up
								// column name.
								LcRowDetalle[StringLookup.wk(996416314)] = attri.Value;
							}
							else if (attriyName == StringLookup.wk(996417715))
							{
								// The amount is parsed as a double, like the numeric complement
								// attributes.
								LcRowDetalle[StringLookup.wk(996417715)] = Convert.ToDouble(attri.Value);
							}
						}
						// Detail rows are appended one at a time, so an exception partway through
						// keeps the rows already added.
						LcRowDetalle.Table.Rows.Add(LcRowDetalle);
					}
				}
			}
			catch (Exception e)
			{
				// The looked-up prefix is added in front of the original message.
				throw new Exception(StringLookup.wk(996536166) + e.Message);
			}
		}

		/// <summary>
		/// Funcion general de importación a partir del DataSet
		/// </summary>
		/// <param name="LcDtSet_Caption">Información de la tabla caption</param>
		/// <param name="LcObj_CFDV33">Comprobante V 3.3 origen de datos.</param>
		/// <param name="LssComprobante">Comprobante origen de datos.</param>
		/// <param name="LssRutaXml">Ruta del XML origen de datos.</param>
		private void ImportComprobante(DataSet LcDtSet_Caption, Cfd33.Comprobante LcObj_CFDV33, string LssComprobante, string LssRutaXml)
		{
			// Se utiliza para manejar el identificador del comprobante anterior
			int LiIdentificadorPadre = 0;
			// Both identifiers start at 0, so a failure in the first step rolls back with
			// identifier 0.
			int LiIdentificadorComprobanteCodigo = 0;
			// Se utiliza para saber hasta qué paso se realizó la carga
			int LiPaso = 0;

			// The catch hands the step count to `RemoveRelatedRows` with LbEliminarTodo false and
			// then rethrows, keeping the original exception as the inner exception.
			try
			{
				LiIdentificadorPadre = 0;
				LiIdentificadorComprobanteCodigo = 0;
				LiPaso = 0;

				// Importación de datos generales de la factura
				LiIdentificadorPadre = AddComprobanteRow(LcObj_CFDV33, LcDtSet_Caption, LssComprobante);
				// LiPaso is set only after a call returns, so it counts completed steps: if
				// `InsertComprobante33` throws, LiPaso is still 2.
				LiPaso = 1;
				// The related-CFDI rows are keyed by the parent identifier returned by
				// `AddComprobanteRow`.
				InsertCfdiRelacionados(LcObj_CFDV33, LiIdentificadorPadre);
				LiPaso = 2;

				// Factura Códigos
				LiIdentificadorComprobanteCodigo = InsertComprobante33(LcObj_CFDV33, LcDtSet_Caption, LiIdentificadorPadre);
				// The codes comprobante identifier feeds the complement loaders and steps 3 and 4
				// of the rollback.
				LiPaso = 3;
				// Complements are keyed by the codes identifier, not by the parent.
				ImportComplements(LcObj_CFDV33, LiIdentificadorComprobanteCodigo);
				LiPaso = 4;

				// Importación de datos para el concepto de la factura
				InsertConceptRows(LcObj_CFDV33, LiIdentificadorPadre);
				// Steps 5 to 10 all pass the parent identifier, which the XML readers treat as a
				// 1-based row position in CPC_CFDV32.
				LiPaso = 5;
				// The XML file is read again here for the source row, and again in the next step
				// for complements.
				InsertXmlSourceRow(LssRutaXml, LiIdentificadorPadre);
				LiPaso = 6;
				// Complement rows from the XML are covered by step 7 of the rollback.
				InsertXmlComplementRows(LssRutaXml, LiIdentificadorPadre);
				LiPaso = 7;
				// Rows added here are matched by step 8 of the rollback.
				AddComplementRows(LcObj_CFDV33, LiIdentificadorPadre);
				LiPaso = 8;
				// This loader receives the comprobante string itself rather than the file path.
				LoadXmlRows(LssComprobante, LiIdentificadorPadre);
				LiPaso = 9;
				// This loader receives both the parent and the codes identifier.
				LoadComplementData(LcObj_CFDV33, LiIdentificadorPadre, LiIdentificadorComprobanteCodigo);
				LiPaso = 10;
				// The nulls fill the parameters that are unused for a 3.3 import.
				ImportNominaRows(LssRutaXml, null, LcObj_CFDV33, null, LiIdentificadorPadre, LiIdentificadorComprobanteCodigo, LcDtSet_Caption);
				// After step 11 the counter stops changing, so a failure in the catalog loaders
				// below rolls back as if step 11 had failed.
				LiPaso = 11;

				// The identifier comes from the last CPC_CFDV32 row, which assumes that the row
				// added for this comprobante is still the last one.
				string LsIdentificador = dataSet.Tables["CPC_CFDV32"].Rows[dataSet.Tables["CPC_CFDV32"].Rows.Count - 1][StringLookup.wk(996436257)].ToString();

				// Carga de los datos para la tabla de Clientes o proveedores
				if (LoaderSettings.Clients)
				{
					// Each catalog loader runs only when its LoaderSettings flag is set, and each
					// takes the identifier read above.
					AddReceptorRow33(LcObj_CFDV33, LsIdentificador);
				}
				if (LoaderSettings.Suppliers)
				{
					// The supplier catalog is filled from the issuer data.
					AddEmisorRow33(LcObj_CFDV33, LsIdentificador);
				}
				if (LoaderSettings.Employees)
				{
					// This employee loader also receives the caption DataSet.
					AddNominaReceptorRow33(LcDtSet_Caption, LcObj_CFDV33, LsIdentificador);
				}
				if (LoaderSettings.Products)
				{
					// The product catalogs come from the concepts, either alone or together with
					// the issuer.
					AddConceptRows33(LcObj_CFDV33, LsIdentificador);
				}
				if (LoaderSettings.ProductSuppliers)
				{
					AddConceptEmisorRows33(LcObj_CFDV33, LsIdentificador);
				}
				if (LoaderSettings.ProductEmployees)
				{
					// This loader name carries a 32 suffix but is given the 3.3 comprobante.
					AddNominaDetailRows32(LcDtSet_Caption, LcObj_CFDV33, LsIdentificador);
				}
			}
			catch (Exception e)
			{
				// Se borraron los datos de la tabla general, para así evitar registros yacargados erroneamente
				RemoveRelatedRows(LiIdentificadorPadre, LiIdentificadorComprobanteCodigo, LiPaso, false);
				// Se manda un mesaje
				throw new Exception("Método: LfsMainLogic32To33 " + e.Message, e);
			}
		}

		/// <summary>
		/// Elimina los registros relacionados al comprobante según el paso de carga alcanzado
		/// </summary>
		/// <param name="LiIdentificadorPadre">Identificador del comprobante</param>
		/// <param name="LiIdentificadorCodigo">Identificador del comprobante de códigos</param>
		/// <param name="LiPaso">Paso de carga alcanzado</param>
		/// <param name="LbEliminarTodo">Indica si también se eliminan los registros generales</param>
		private void RemoveRelatedRows(int LiIdentificadorPadre, int LiIdentificadorCodigo, int LiPaso, bool LbEliminarTodo)
		{
			// Errors are rethrown with a looked-up suffix, and the original exception is dropped.
			try
			{
				// LsValor is filled only in the step-1 block, so the value-based filters in later
				// steps use an empty value when no general row matched.
				string LsValor = string.Empty;

				// Step 1 finds the general CPC_CFDV32 rows of the parent and records a key value
				// from them; the rows themselves are removed only when LbEliminarTodo is true.
				if (LiPaso >= 1)
				{
					// The filter is built from a looked-up format string with a column name and
					// the identifier as arguments.
					DataRow[] LaGenerales = dataSet.Tables["CPC_CFDV32"].Select(string.Format(StringLookup.wk(996536217), "IIDENTIFICADOR", LiIdentificadorPadre));
					if (LaGenerales != null && LaGenerales.Length != 0)
					{
						foreach (DataRow LcRow in LaGenerales)
						{
							// Single quotes are doubled so the value can sit inside a quoted
							// filter literal: a'b becomes a''b.
							LsValor = LcRow[StringLookup.wk(996438229)].ToString().Replace("'", "''");
							if (LbEliminarTodo)
							{
								// Select returns a separate array, so removing rows from the table
								// while looping over it is allowed.
								dataSet.Tables["CPC_CFDV32"].Rows.Remove(LcRow);
							}
						}
					}
				}

				// Step 2 removes related-CFDI rows and their detail rows, both matched on the same
				// looked-up column against the parent.
				if (LiPaso >= 2)
				{
					DataRow[] LaRelacionados = dataSet.Tables[StringLookup.wk(996485855)].Select(string.Format(StringLookup.wk(996536217), StringLookup.wk(996415549), LiIdentificadorPadre));
					if (LaRelacionados != null && LaRelacionados.Length != 0)
					{
						foreach (DataRow LcRow in LaRelacionados)
						{
							dataSet.Tables[StringLookup.wk(996485855)].Rows.Remove(LcRow);
						}
					}

					DataRow[] LaRelacionadosDet = dataSet.Tables[StringLookup.wk(996485832)].Select(string.Format(StringLookup.wk(996536217), StringLookup.wk(996415549), LiIdentificadorPadre));
					if (LaRelacionadosDet != null && LaRelacionadosDet.Length != 0)
					{
						foreach (DataRow LcRow in LaRelacionadosDet)
						{
							dataSet.Tables[StringLookup.wk(996485832)].Rows.Remove(LcRow);
						}
					}
				}

				// Steps 3 and 4 run only when LbEliminarTodo is true; `ImportComprobante` passes
				// false, while the recursive calls below pass true.
				if (LiPaso >= 3 && LbEliminarTodo)
				{
					DataRow[] LaComprobantes = dataSet.Tables["CPC_COMPROBANTE"].Select(string.Format(StringLookup.wk(996536217), "IIDENTIFICADOR", LiIdentificadorCodigo));
					if (LaComprobantes != null && LaComprobantes.Length != 0)
					{
						foreach (DataRow LcRow in LaComprobantes)
						{
							dataSet.Tables["CPC_COMPROBANTE"].Rows.Remove(LcRow);
						}
					}
				}

				if (LiPaso >= 4 && LbEliminarTodo)
				{
					// Concepts are matched by IIDENTIFICADOR against the codes identifier, and
					// each concept's tax rows are found through its Identificador_XML GUID.
					DataRow[] LaConceptos = dataSet.Tables["CPC_FACTURACONCEPT"].Select(string.Format(StringLookup.wk(996536217), "IIDENTIFICADOR", LiIdentificadorCodigo));
					if (LaConceptos != null && LaConceptos.Length != 0)
					{
						foreach (DataRow LcConcepto in LaConceptos)
						{
							// This uses a second looked-up format string, different from the one
							// used for numeric filters.
							DataRow[] LaImpuestos = dataSet.Tables[StringLookup.wk(996485625)].Select(string.Format(StringLookup.wk(996536201), "Identificador_XML", LcConcepto["Identificador_XML"]));
							if (LaImpuestos != null && LaImpuestos.Length != 0)
							{
								foreach (DataRow LcRow in LaImpuestos)
								{
									dataSet.Tables[StringLookup.wk(996485625)].Rows.Remove(LcRow);
								}
							}
							// A concept is removed only after its tax rows, so the GUID is still
							// readable while the taxes are looked up.
							dataSet.Tables["CPC_FACTURACONCEPT"].Rows.Remove(LcConcepto);
						}
					}
				}

				// Step 5 removes transferred and withheld taxes whose IIDENTIFICADORAUTOMAT equals
				// the parent identifier.
				if (LiPaso >= 5)
				{
					DataRow[] LaTraslados = dataSet.Tables[StringLookup.wk(996459644)].Select(string.Format(StringLookup.wk(996536217), "IIDENTIFICADORAUTOMAT", LiIdentificadorPadre));
					if (LaTraslados != null && LaTraslados.Length != 0)
					{
						foreach (DataRow LcRow in LaTraslados)
						{
							dataSet.Tables[StringLookup.wk(996459644)].Rows.Remove(LcRow);
						}
					}

					DataRow[] LaRetenciones = dataSet.Tables[StringLookup.wk(996459619)].Select(string.Format(StringLookup.wk(996536217), "IIDENTIFICADORAUTOMAT", LiIdentificadorPadre));
					if (LaRetenciones != null && LaRetenciones.Length != 0)
					{
						foreach (DataRow LcRow in LaRetenciones)
						{
							dataSet.Tables[StringLookup.wk(996459619)].Rows.Remove(LcRow);
						}
					}
				}

				if (LiPaso >= 6)
				{
					// Steps 6, 7 and 9 build their filters by placing LsValor between two
					// looked-up fragments rather than by identifier.
					DataRow[] LaOrigen = dataSet.Tables[StringLookup.wk(996426014)].Select(StringLookup.wk(996536247) + LsValor + StringLookup.wk(996456288));
					if (LaOrigen != null && LaOrigen.Length != 0)
					{
						foreach (DataRow LcRow in LaOrigen)
						{
							dataSet.Tables[StringLookup.wk(996426014)].Rows.Remove(LcRow);
						}
					}
				}

				if (LiPaso >= 7)
				{
					// For each complement row, its detail rows are found by the complement's
					// IIDENTIFICADOR and removed before the complement itself.
					DataRow[] LaComplementos = dataSet.Tables[StringLookup.wk(996485479)].Select(StringLookup.wk(996536247) + LsValor + StringLookup.wk(996456288));
					if (LaComplementos != null && LaComplementos.Length != 0)
					{
						foreach (DataRow LcComplemento in LaComplementos)
						{
							DataRow[] LaDetalles = dataSet.Tables[StringLookup.wk(996485390)].Select(StringLookup.wk(996536232) + LcComplemento["IIDENTIFICADOR"].ToString());
							if (LaDetalles != null && LaDetalles.Length != 0)
							{
								foreach (DataRow LcRow in LaDetalles)
								{
									dataSet.Tables[StringLookup.wk(996485390)].Rows.Remove(LcRow);
								}
							}
							dataSet.Tables[StringLookup.wk(996485479)].Rows.Remove(LcComplemento);
						}
					}
				}

				if (LiPaso >= 8)
				{
					// Step 8 removes payments matched against the parent, each payment's detail
					// rows, and document rows selected with the payment's IIDENTIFICADOR.
					DataRow[] LaPagos = dataSet.Tables[StringLookup.wk(996485507)].Select(string.Format(StringLookup.wk(996536217), StringLookup.wk(996485817), LiIdentificadorPadre));
					if (LaPagos != null && LaPagos.Length != 0)
					{
						foreach (DataRow LcPago in LaPagos)
						{
							DataRow[] LaPagosDet = dataSet.Tables[StringLookup.wk(996485548)].Select(StringLookup.wk(996536151) + LcPago["IIDENTIFICADOR"].ToString());
							if (LaPagosDet != null && LaPagosDet.Length != 0)
							{
								foreach (DataRow LcPagoDet in LaPagosDet)
								{
									DataRow[] LaDocumentos = dataSet.Tables[StringLookup.wk(996485452)].Select(StringLookup.wk(996536151) + LcPago["IIDENTIFICADOR"].ToString());
									if (LaDocumentos != null && LaDocumentos.Length != 0)
									{
										foreach (DataRow LcRow in LaDocumentos)
										{
											dataSet.Tables[StringLookup.wk(996485452)].Rows.Remove(LcRow);
										}
									}
									dataSet.Tables[StringLookup.wk(996485548)].Rows.Remove(LcPagoDet);
								}
							}
							dataSet.Tables[StringLookup.wk(996485507)].Rows.Remove(LcPago);
						}
					}
				}

				if (LiPaso >= 9)
				{
					// Step 9 removes the rows whose filter matches the recorded key value.
					DataRow[] LaRegistros = dataSet.Tables[StringLookup.wk(996418961)].Select(StringLookup.wk(996536247) + LsValor + StringLookup.wk(996456288));
					if (LaRegistros != null && LaRegistros.Length != 0)
					{
						foreach (DataRow LcRow in LaRegistros)
						{
							dataSet.Tables[StringLookup.wk(996418961)].Rows.Remove(LcRow);
						}
					}
				}

				// Steps 10 and 11 use equality, not >=. Once steps 1 to 9 have run for the parent,
				// each matching general row gets its payroll rows removed and then a recursive
				// pass with step 9 and LbEliminarTodo true.
				if (LiPaso == 10)
				{
					// Every general row that shares the recorded key value is found, not only the
					// parent row.
					DataRow[] LaGenerales = dataSet.Tables["CPC_CFDV32"].Select(StringLookup.wk(996536130) + LsValor + StringLookup.wk(996536175));
					// The identifiers are copied out first, because the recursive calls remove the
					// general rows that were selected.
					List<int> LlIdentificadores = new List<int>();
					foreach (DataRow LcRow in LaGenerales)
					{
						LlIdentificadores.Add(Convert.ToInt32(LcRow["IIDENTIFICADOR"]));
					}

					if (LaGenerales != null && LaGenerales.Length != 0)
					{
						foreach (int LiIdentificador in LlIdentificadores)
						{
							DataRow[] LaNominas = dataSet.Tables[StringLookup.wk(996485602)].Select(string.Format(StringLookup.wk(996536217), StringLookup.wk(996485817), LiIdentificador));
							if (LaNominas != null && LaNominas.Length != 0)
							{
								foreach (DataRow LcRow in LaNominas)
								{
									dataSet.Tables[StringLookup.wk(996485602)].Rows.Remove(LcRow);
								}
							}

							// The comprobante row linked through IIDENTIFICADORXML is needed for
							// the recursive call; if none exists, LaComprobantes[0] throws.
							DataRow[] LaComprobantes = dataSet.Tables["CPC_COMPROBANTE"].Select(string.Format(StringLookup.wk(996536217), "IIDENTIFICADORXML", LiIdentificador));

							// Payroll detail rows are removed from the deepest level up:
							// perceptions, then the two deduction sub-tables, then deductions,
							// then the detail row.
							DataRow[] LaNominaDet = dataSet.Tables[StringLookup.wk(996498897)].Select(string.Format(StringLookup.wk(996536217), StringLookup.wk(996485817), LiIdentificador));
							if (LaNominaDet != null && LaNominaDet.Length != 0)
							{
								foreach (DataRow LcNominaDet in LaNominaDet)
								{
									DataRow[] LaPercepciones = dataSet.Tables[StringLookup.wk(996498933)].Select(StringLookup.wk(996536151) + LcNominaDet["IIDENTIFICADOR"].ToString());
									if (LaPercepciones != null && LaPercepciones.Length != 0)
									{
										foreach (DataRow LcRow in LaPercepciones)
										{
											dataSet.Tables[StringLookup.wk(996498933)].Rows.Remove(LcRow);
										}
									}

									DataRow[] LaDeducciones = dataSet.Tables[StringLookup.wk(996498829)].Select(StringLookup.wk(996536151) + LcNominaDet["IIDENTIFICADOR"].ToString());
									if (LaDeducciones != null && LaDeducciones.Length != 0)
									{
										foreach (DataRow LcDeduccion in LaDeducciones)
										{
											// Both deduction sub-tables are matched on the
											// deduction's IIDENTIFICADOR.
											DataRow[] LaDetalleA = dataSet.Tables[StringLookup.wk(996498764)].Select(StringLookup.wk(996536151) + LcDeduccion["IIDENTIFICADOR"].ToString());
											if (LaDetalleA != null && LaDetalleA.Length != 0)
											{
												foreach (DataRow LcRow in LaDetalleA)
												{
													dataSet.Tables[StringLookup.wk(996498764)].Rows.Remove(LcRow);
												}
											}

											DataRow[] LaDetalleB = dataSet.Tables[StringLookup.wk(996498860)].Select(StringLookup.wk(996536151) + LcDeduccion["IIDENTIFICADOR"].ToString());
											if (LaDetalleB != null && LaDetalleB.Length != 0)
											{
												foreach (DataRow LcRow in LaDetalleB)
												{
													dataSet.Tables[StringLookup.wk(996498860)].Rows.Remove(LcRow);
												}
											}
											dataSet.Tables[StringLookup.wk(996498829)].Rows.Remove(LcDeduccion);
										}
									}
									dataSet.Tables[StringLookup.wk(996498897)].Rows.Remove(LcNominaDet);
								}
							}

							// The recursive call passes 9, so it runs steps 1 to 9 with full
							// deletion but never reaches the step 10 or 11 branches again.
							RemoveRelatedRows(LiIdentificador, Convert.ToInt32(LaComprobantes[0]["IIDENTIFICADOR"]), 9, true);
						}
					}
				}

				if (LiPaso == 11)
				{
					// Step 11 removes consulta rows for each matching general row before the same
					// recursive step-9 pass.
					DataRow[] LaGenerales = dataSet.Tables["CPC_CFDV32"].Select(StringLookup.wk(996536130) + LsValor + StringLookup.wk(996536175));
					if (LaGenerales != null && LaGenerales.Length != 0)
					{
						foreach (DataRow LcGeneral in LaGenerales)
						{
							DataRow[] LaComprobantes = dataSet.Tables["CPC_COMPROBANTE"].Select(string.Format(StringLookup.wk(996536217), "IIDENTIFICADORXML", LcGeneral["IIDENTIFICADOR"]));
							// If no comprobante row is linked, the identifier stays 0, and both
							// the consulta filter and the recursive call use 0.
							int LiIdentificadorComprobante = 0;
							if (LaComprobantes != null && LaComprobantes.Length != 0)
							{
								LiIdentificadorComprobante = Convert.ToInt32(LaComprobantes[0]["IIDENTIFICADOR"]);
							}

							DataRow[] LaConsultas = dataSet.Tables[StringLookup.wk(996414716)].Select(string.Format(StringLookup.wk(996536217), StringLookup.wk(996485799), LiIdentificadorComprobante));
							if (LaConsultas != null && LaConsultas.Length != 0)
							{
								foreach (DataRow LcRow in LaConsultas)
								{
									dataSet.Tables[StringLookup.wk(996414716)].Rows.Remove(LcRow);
								}
							}

							// The general row's own identifier is passed as the parent, so each
							// matching general row is cleaned up separately.
							RemoveRelatedRows(Convert.ToInt32(LcGeneral["IIDENTIFICADOR"]), LiIdentificadorComprobante, 9, true);
						}
					}
				}

				// This branch runs only for a step count of 12 or more and deletes rows matched
				// against the parent identifier.
				if (LiPaso >= 12)
				{
					DataRow[] LaRegistros = dataSet.Tables[StringLookup.wk(996485429)].Select(string.Format(StringLookup.wk(996536217), StringLookup.wk(996485747), LiIdentificadorPadre));
					if (LaRegistros != null && LaRegistros.Length != 0)
					{
						foreach (DataRow LcRow in LaRegistros)
						{
							dataSet.Tables[StringLookup.wk(996485429)].Rows.Remove(LcRow);
						}
					}
				}
			}
			catch (Exception e)
			{
				// The looked-up suffix is added after the original message.
				throw new Exception(e.Message + StringLookup.wk(996533749));
			}
		}
	}
}
