/*
 * Builds a payroll entity for a Cfd40 Comprobante from two sources. The flat tables of a DataSet
 * (Nomina, Nomina_Deducciones and their child tables) give the header totals, dates, deductions,
 * Incapacidades and OtrosPagos. The nomina12:Nomina elements inside the comprobante's Complemento
 * give Emisor, Receptor and Percepciones. Both passes write into one NominaEntity instance, so the
 * XML data is layered onto what the tables filled in. The DataSet must hold a Nomina table with at
 * least one row, or the result is null and the XML is never read. ValidDate is a separate helper
 * that replaces out-of-range dates with the current time.
 */
using System;
using System.Data;
using System.Collections.Generic;
using System.Xml;
using CFDLib.Entities.Complementos.Nomina12;


namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
	public partial class CLS_LoaderDataSet
	{
		/// <summary>
		/// Returns null when the DataSet is null or has no non-empty Nomina table; otherwise it
		/// returns the populated entity. Only row 0 of Nomina and of Nomina_Deducciones is read,
		/// while the child tables contribute every row. Any exception raised inside is rethrown by
		/// the catch at the end, including the one from the deductions check.
		/// </summary>
		private NominaEntity BuildPayrollEntity(DataSet dataSet, CFDlibSerializer.Entities.Cfd40.Comprobante comprobante)
		{
			NominaEntity result;
			try
			{
				// nomina, payroll and built below all refer to this one instance, so writes
				// through any of them land on the returned object.
				NominaEntity nomina = new NominaEntity();
				// The null check short-circuits, so a null dataSet reaches the else branch and
				// yields null instead of throwing.
				if (dataSet != null && dataSet.Tables.Contains("Nomina") && dataSet.Tables["Nomina"].Rows.Count > 0)
				{
					NominaEntity payroll = nomina;
					// Each field is copied only when its column exists. A DataSet inferred from a
					// document that lacks an attribute therefore leaves that property at its
					// default rather than failing.
					if (dataSet.Tables["Nomina"].Columns.Contains("Version"))
					{
						// Text fields are copied through ToString with no DBNull check.
						payroll.Version = dataSet.Tables["Nomina"].Rows[0]["Version"].ToString();
					}
					if (dataSet.Tables["Nomina"].Columns.Contains("TipoNomina"))
					{
						payroll.TipoNomina = dataSet.Tables["Nomina"].Rows[0]["TipoNomina"].ToString();
					}
					// Numeric cells are also checked against DBNull and then converted through
					// their string form with Convert.ToDecimal, which follows the current culture.
					// For example, a cell holding "1500.50" becomes 1500.50m where '.' is the
					// decimal separator.
					if (dataSet.Tables["Nomina"].Columns.Contains("TotalPercepciones") && dataSet.Tables["Nomina"].Rows[0]["TotalPercepciones"] != DBNull.Value)
					{
						payroll.TotalPercepciones = Convert.ToDecimal(dataSet.Tables["Nomina"].Rows[0]["TotalPercepciones"].ToString());
					}
					if (dataSet.Tables["Nomina"].Columns.Contains("TotalDeducciones") && dataSet.Tables["Nomina"].Rows[0]["TotalDeducciones"] != DBNull.Value)
					{
						payroll.TotalDeducciones = Convert.ToDecimal(dataSet.Tables["Nomina"].Rows[0]["TotalDeducciones"].ToString());
					}
					if (dataSet.Tables["Nomina"].Columns.Contains("TotalOtrosPagos") && dataSet.Tables["Nomina"].Rows[0]["TotalOtrosPagos"] != DBNull.Value)
					{
						payroll.TotalOtrosPagos = Convert.ToDecimal(dataSet.Tables["Nomina"].Rows[0]["TotalOtrosPagos"].ToString());
					}
					if (dataSet.Tables["Nomina"].Columns.Contains("NumDiasPagados") && dataSet.Tables["Nomina"].Rows[0]["NumDiasPagados"] != DBNull.Value)
					{
						payroll.NumDiasPagados = Convert.ToDecimal(dataSet.Tables["Nomina"].Rows[0]["NumDiasPagados"].ToString());
					}
					// Date columns are parsed with DateTime.Parse on the cell's string form,
					// without a DBNull check. A value that cannot be parsed throws and ends in the
					// catch below.
					if (dataSet.Tables["Nomina"].Columns.Contains("FechaInicialPago"))
					{
						payroll.FechaInicialPago = System.DateTime.Parse(dataSet.Tables["Nomina"].Rows[0]["FechaInicialPago"].ToString());
					}
					if (dataSet.Tables["Nomina"].Columns.Contains("FechaFinalPago"))
					{
						payroll.FechaFinalPago = System.DateTime.Parse(dataSet.Tables["Nomina"].Rows[0]["FechaFinalPago"].ToString());
					}
					if (dataSet.Tables["Nomina"].Columns.Contains("FechaPago"))
					{
						payroll.FechaPago = System.DateTime.Parse(dataSet.Tables["Nomina"].Rows[0]["FechaPago"].ToString());
					}
					// Deducciones is created only when its table has rows, and its totals again
					// come from row 0 alone.
					if (dataSet.Tables.Contains("Nomina_Deducciones") && dataSet.Tables["Nomina_Deducciones"].Rows.Count > 0)
					{
						payroll.Deducciones = new DeduccionesEntity();
						// TotalImpuestosRetenidos and TotalOtrasDeducciones stay at their defaults
						// when the column is absent or the cell is DBNull.
						if (dataSet.Tables["Nomina_Deducciones"].Columns.Contains("TotalImpuestosRetenidos") && dataSet.Tables["Nomina_Deducciones"].Rows[0]["TotalImpuestosRetenidos"] != DBNull.Value)
						{
							payroll.Deducciones.TotalImpuestosRetenidos = Convert.ToDecimal(dataSet.Tables["Nomina_Deducciones"].Rows[0]["TotalImpuestosRetenidos"].ToString());
						}
						if (dataSet.Tables["Nomina_Deducciones"].Columns.Contains("TotalOtrasDeducciones") && dataSet.Tables["Nomina_Deducciones"].Rows[0]["TotalOtrasDeducciones"] != DBNull.Value)
						{
							payroll.Deducciones.TotalOtrasDeducciones = Convert.ToDecimal(dataSet.Tables["Nomina_Deducciones"].Rows[0]["TotalOtrasDeducciones"].ToString());
						}
						// Every row of the Deduccion table is added, in table order, to a fresh
						// list. The rows are not matched against the parent Deducciones row.
						if (dataSet.Tables.Contains("Nomina_Deducciones_Deduccion") && dataSet.Tables["Nomina_Deducciones_Deduccion"].Rows.Count > 0)
						{
							payroll.Deducciones.Deducciones = new List<DeduccionEntity>();
							foreach (DataRow deduccionRow in dataSet.Tables["Nomina_Deducciones_Deduccion"].Rows)
							{
								DeduccionEntity deduccion = new DeduccionEntity();
								if (dataSet.Tables["Nomina_Deducciones_Deduccion"].Columns.Contains("Clave"))
								{
									deduccion.Clave = deduccionRow["Clave"].ToString();
								}
								if (dataSet.Tables["Nomina_Deducciones_Deduccion"].Columns.Contains("Concepto"))
								{
									deduccion.Concepto = deduccionRow["Concepto"].ToString();
								}
								if (dataSet.Tables["Nomina_Deducciones_Deduccion"].Columns.Contains("Importe") && deduccionRow["Importe"] != DBNull.Value)
								{
									deduccion.Importe = Convert.ToDecimal(deduccionRow["Importe"].ToString());
								}
								if (dataSet.Tables["Nomina_Deducciones_Deduccion"].Columns.Contains("TipoDeduccion"))
								{
									deduccion.TipoDeduccion = deduccionRow["TipoDeduccion"].ToString();
								}
								payroll.Deducciones.Deducciones.Add(deduccion);
							}
						}
						else
						{
							// Reached when a Deducciones row exists but there are no individual
							// Deduccion rows. The catch at the end wraps this message before it
							// reaches the caller.
							throw new Exception("LORVAVEX: No existen deducciones en la nómina.");
						}
					}
					// The container table and the item table must both exist and the item table
					// must have rows; otherwise Incapacidades stays unassigned. Each item row
					// becomes one entity.
					if (dataSet.Tables.Contains("Nomina_Incapacidades") && dataSet.Tables.Contains("Nomina_Incapacidades_Incapacidad") && dataSet.Tables["Nomina_Incapacidades_Incapacidad"].Rows.Count > 0)
					{
						payroll.Incapacidades = new List<IncapacidadEntity>();
						foreach (DataRow incapacidadRow in dataSet.Tables["Nomina_Incapacidades_Incapacidad"].Rows)
						{
							IncapacidadEntity incapacidad = new IncapacidadEntity();
							if (dataSet.Tables["Nomina_Incapacidades_Incapacidad"].Columns.Contains("ImporteMonetario") && incapacidadRow["ImporteMonetario"] != DBNull.Value)
							{
								incapacidad.ImporteMonetario = Convert.ToDecimal(incapacidadRow["ImporteMonetario"].ToString());
							}
							if (dataSet.Tables["Nomina_Incapacidades_Incapacidad"].Columns.Contains("DiasIncapacidad") && incapacidadRow["DiasIncapacidad"] != DBNull.Value)
							{
								// DiasIncapacidad goes through Convert.ToInt32 on the string. So
								// "3" gives 3, while decimal text such as "3.0" throws a
								// FormatException.
								incapacidad.DiasIncapacidad = Convert.ToInt32(incapacidadRow["DiasIncapacidad"].ToString());
							}
							if (dataSet.Tables["Nomina_Incapacidades_Incapacidad"].Columns.Contains("TipoIncapacidad"))
							{
								incapacidad.TipoIncapacidad = incapacidadRow["TipoIncapacidad"].ToString();
							}
							payroll.Incapacidades.Add(incapacidad);
						}
					}
					// Same pattern as Incapacidades: OtrosPagos is filled only when both tables
					// exist and the item table has rows.
					if (dataSet.Tables.Contains("Nomina_OtrosPagos") && dataSet.Tables.Contains("Nomina_OtrosPagos_OtroPago") && dataSet.Tables["Nomina_OtrosPagos_OtroPago"].Rows.Count > 0)
					{
						payroll.OtrosPagos = new List<OtroPagoEntity>();
						foreach (DataRow otroPagoRow in dataSet.Tables["Nomina_OtrosPagos_OtroPago"].Rows)
						{
							OtroPagoEntity otroPago = new OtroPagoEntity();
							if (dataSet.Tables["Nomina_OtrosPagos_OtroPago"].Columns.Contains("TipoOtroPago"))
							{
								otroPago.TipoOtroPago = otroPagoRow["TipoOtroPago"].ToString();
							}
							if (dataSet.Tables["Nomina_OtrosPagos_OtroPago"].Columns.Contains("Clave"))
							{
								otroPago.Clave = otroPagoRow["Clave"].ToString();
							}
							if (dataSet.Tables["Nomina_OtrosPagos_OtroPago"].Columns.Contains("Concepto"))
							{
								otroPago.Concepto = otroPagoRow["Concepto"].ToString();
							}
							if (dataSet.Tables["Nomina_OtrosPagos_OtroPago"].Columns.Contains("Importe") && otroPagoRow["Importe"] != DBNull.Value)
							{
								otroPago.Importe = Convert.ToDecimal(otroPagoRow["Importe"].ToString());
							}
							// The subsidy table is scanned in full for each other-payment row. A
							// row is used only when IsChildRowOf returns true for it and the
							// current otroPagoRow. If several rows match, each replaces the
							// previous one, so the last becomes otroPago.SubsidioAlEmpleo.
							if (dataSet.Tables.Contains("Nomina_OtrosPagos_OtroPago_SubsidioAlEmpleo"))
							{
								foreach (DataRow subsidioRow in dataSet.Tables["Nomina_OtrosPagos_OtroPago_SubsidioAlEmpleo"].Rows)
								{
									if (!IsChildRowOf(subsidioRow, otroPagoRow))
									{
										continue;
									}
									SubsidioAlEmpleoEntity subsidio = new SubsidioAlEmpleoEntity();
									if (dataSet.Tables["Nomina_OtrosPagos_OtroPago_SubsidioAlEmpleo"].Columns.Contains("SubsidioCausado") && subsidioRow["SubsidioCausado"] != DBNull.Value)
									{
										subsidio.SubsidioCausado = Convert.ToDecimal(subsidioRow["SubsidioCausado"].ToString());
									}
									otroPago.SubsidioAlEmpleo = subsidio;
								}
							}
							// The compensation table is filtered the same way with IsChildRowOf,
							// and again the last matching row is the one kept on otroPago.
							if (dataSet.Tables.Contains("Nomina_OtrosPagos_OtroPago_CompensacionSaldosAFavor"))
							{
								foreach (DataRow compensacionRow in dataSet.Tables["Nomina_OtrosPagos_OtroPago_CompensacionSaldosAFavor"].Rows)
								{
									if (!IsChildRowOf(compensacionRow, otroPagoRow))
									{
										continue;
									}
									CompensacionSaldosAFavorEntity compensacion = new CompensacionSaldosAFavorEntity();
									if (dataSet.Tables["Nomina_OtrosPagos_OtroPago_CompensacionSaldosAFavor"].Columns.Contains("SaldoAFavor") && compensacionRow["SaldoAFavor"] != DBNull.Value)
									{
										compensacion.SaldoAFavor = Convert.ToDecimal(compensacionRow["SaldoAFavor"].ToString());
									}
									if (dataSet.Tables["Nomina_OtrosPagos_OtroPago_CompensacionSaldosAFavor"].Columns.Contains("Año"))
									{
										// Año is parsed with Int32.Parse without a DBNull check,
										// unlike the decimal fields around it.
										compensacion.Año = Int32.Parse(compensacionRow["Año"].ToString());
									}
									if (dataSet.Tables["Nomina_OtrosPagos_OtroPago_CompensacionSaldosAFavor"].Columns.Contains("RemanenteSalFav") && compensacionRow["RemanenteSalFav"] != DBNull.Value)
									{
										compensacion.RemanenteSalFav = Convert.ToDecimal(compensacionRow["RemanenteSalFav"].ToString());
									}
									otroPago.CompensacionSaldosAFavor = compensacion;
								}
							}
							payroll.OtrosPagos.Add(otroPago);
						}
					}
					// The XML pass runs only when Complemento.Any holds elements. Each element
					// named nomina12:Nomina is read, and if there are several, later ones
					// overwrite the Emisor, Receptor and Percepciones set by earlier ones.
					if (comprobante.Complemento.Any != null && comprobante.Complemento.Any.Length != 0)
					{
						foreach (XmlElement element in comprobante.Complemento.Any)
						{
							// The comparison uses the qualified name, so the element is read only
							// when its prefix is nomina12.
							if (element.Name == "nomina12:Nomina")
							{
								// GetElementsByTagName searches all descendants of the Nomina
								// element, and only the first Emisor match is read.
								if (element.GetElementsByTagName("nomina12:Emisor").Count > 0)
								{
									nomina.Emisor = new EmisorEntity();
									// The Emisor element's OuterXml is parsed as an element
									// fragment and loaded into a new DataSet. ReadXml infers the
									// schema, turning the element's attributes into columns of the
									// first table and nested elements into further tables.
									XmlTextReader emisorReader = new XmlTextReader(element.GetElementsByTagName("nomina12:Emisor").Item(0).OuterXml, XmlNodeType.Element, null);
									DataSet emisorSet = new DataSet();
									emisorSet.ReadXml(emisorReader);
									if (emisorSet.Tables.Count > 0)
									{
										DataTable emisorTable = new DataTable();
										emisorTable = emisorSet.Tables[0];
										// Each row overwrites the values of the previous one, so
										// if several rows appear the last one wins.
										foreach (DataRow emisorRow in emisorTable.Rows)
										{
											if (emisorTable.Columns.Contains("RfcPatronOrigen"))
											{
												nomina.Emisor.RfcPatronOrigen = emisorRow["RfcPatronOrigen"].ToString();
											}
											if (emisorTable.Columns.Contains("Curp"))
											{
												nomina.Emisor.Curp = emisorRow["Curp"].ToString();
											}
											if (emisorTable.Columns.Contains("RegistroPatronal"))
											{
												nomina.Emisor.RegistroPatronal = emisorRow["RegistroPatronal"].ToString();
											}
										}
									}
									// Each EntidadSNCF row builds a new entity that replaces the
									// previous one, so with several rows only the last is kept.
									// When the table has no rows, the empty entity assigned first
									// remains.
									if (emisorSet.Tables.Contains("EntidadSNCF"))
									{
										payroll.Emisor.EntidadSNCF = new EntidadSNCFEntity();
										foreach (DataRow entidadRow in emisorSet.Tables["EntidadSNCF"].Rows)
										{
											EntidadSNCFEntity entidad = new EntidadSNCFEntity();
											if (emisorSet.Tables["EntidadSNCF"].Columns.Contains("OrigenRecurso"))
											{
												entidad.OrigenRecurso = entidadRow["OrigenRecurso"].ToString();
											}
											if (emisorSet.Tables["EntidadSNCF"].Columns.Contains("MontoRecursoPropio") && entidadRow["MontoRecursoPropio"] != DBNull.Value)
											{
												entidad.MontoRecursoPropio = Convert.ToDecimal(entidadRow["MontoRecursoPropio"].ToString());
											}
											payroll.Emisor.EntidadSNCF = entidad;
										}
									}
								}
								// Receptor is read the same way as Emisor: first match only,
								// parsed into a DataSet whose first table holds the Receptor
								// attributes.
								if (element.GetElementsByTagName("nomina12:Receptor").Count > 0)
								{
									nomina.Receptor = new ReceptorEntity();
									XmlTextReader receptorReader = new XmlTextReader(element.GetElementsByTagName("nomina12:Receptor").Item(0).OuterXml, XmlNodeType.Element, null);
									DataSet receptorSet = new DataSet();
									receptorSet.ReadXml(receptorReader);
									DataTable receptorTable = new DataTable();
									receptorTable = receptorSet.Tables[0];
									foreach (DataRow receptorRow in receptorTable.Rows)
									{
										if (receptorTable.Columns.Contains("ClaveEntFed"))
										{
											nomina.Receptor.ClaveEntFed = receptorRow["ClaveEntFed"].ToString();
										}
										// The salary fields are the only Receptor values with a
										// DBNull check. The others go through ToString directly.
										if (receptorTable.Columns.Contains("SalarioDiarioIntegrado") && receptorRow["SalarioDiarioIntegrado"] != DBNull.Value)
										{
											nomina.Receptor.SalarioDiarioIntegrado = Convert.ToDecimal(receptorRow["SalarioDiarioIntegrado"].ToString());
										}
										if (receptorTable.Columns.Contains("SalarioBaseCotApor") && receptorRow["SalarioBaseCotApor"] != DBNull.Value)
										{
											nomina.Receptor.SalarioBaseCotApor = Convert.ToDecimal(receptorRow["SalarioBaseCotApor"].ToString());
										}
										if (receptorTable.Columns.Contains("Banco"))
										{
											nomina.Receptor.Banco = receptorRow["Banco"].ToString();
										}
										if (receptorTable.Columns.Contains("PeriodicidadPago"))
										{
											nomina.Receptor.PeriodicidadPago = receptorRow["PeriodicidadPago"].ToString();
										}
										if (receptorTable.Columns.Contains("RiesgoPuesto"))
										{
											nomina.Receptor.RiesgoPuesto = receptorRow["RiesgoPuesto"].ToString();
										}
										if (receptorTable.Columns.Contains("Puesto"))
										{
											nomina.Receptor.Puesto = receptorRow["Puesto"].ToString();
										}
										if (receptorTable.Columns.Contains("Departamento"))
										{
											nomina.Receptor.Departamento = receptorRow["Departamento"].ToString();
										}
										if (receptorTable.Columns.Contains("NumEmpleado"))
										{
											nomina.Receptor.NumEmpleado = receptorRow["NumEmpleado"].ToString();
										}
										if (receptorTable.Columns.Contains("TipoRegimen"))
										{
											nomina.Receptor.TipoRegimen = receptorRow["TipoRegimen"].ToString();
										}
										if (receptorTable.Columns.Contains("TipoJornada"))
										{
											nomina.Receptor.TipoJornada = receptorRow["TipoJornada"].ToString();
										}
										if (receptorTable.Columns.Contains("Sindicalizado"))
										{
											nomina.Receptor.Sindicalizado = receptorRow["Sindicalizado"].ToString();
										}
										if (receptorTable.Columns.Contains("TipoContrato"))
										{
											nomina.Receptor.TipoContrato = receptorRow["TipoContrato"].ToString();
										}
										if (receptorTable.Columns.Contains("Antigüedad"))
										{
											nomina.Receptor.Antigüedad = receptorRow["Antigüedad"].ToString();
										}
										// FechaInicioRelLaboral is parsed with DateTime.Parse and
										// no DBNull check, so text that cannot be parsed ends in
										// the catch.
										if (receptorTable.Columns.Contains("FechaInicioRelLaboral"))
										{
											nomina.Receptor.FechaInicioRelLaboral = DateTime.Parse(receptorRow["FechaInicioRelLaboral"].ToString());
										}
										if (receptorTable.Columns.Contains("NumSeguridadSocial"))
										{
											nomina.Receptor.NumSeguridadSocial = receptorRow["NumSeguridadSocial"].ToString();
										}
										if (receptorTable.Columns.Contains("Curp"))
										{
											nomina.Receptor.Curp = receptorRow["Curp"].ToString();
										}
										if (receptorTable.Columns.Contains("CuentaBancaria"))
										{
											nomina.Receptor.CuentaBancaria = receptorRow["CuentaBancaria"].ToString();
										}
									}
									// SubContratacion rows are all appended, each as its own
									// entity. This differs from EntidadSNCF, where the last row
									// replaces earlier ones.
									if (receptorSet.Tables.Contains("SubContratacion"))
									{
										payroll.Receptor.SubContrataciones = new List<SubContratacionEntity>();
										foreach (DataRow subContratacionRow in receptorSet.Tables["SubContratacion"].Rows)
										{
											SubContratacionEntity subContratacion = new SubContratacionEntity();
											if (receptorSet.Tables["SubContratacion"].Columns.Contains("RfcLabora"))
											{
												subContratacion.RfcLabora = subContratacionRow["RfcLabora"].ToString();
											}
											if (receptorSet.Tables["SubContratacion"].Columns.Contains("PorcentajeTiempo") && subContratacionRow["PorcentajeTiempo"] != DBNull.Value)
											{
												subContratacion.PorcentajeTiempo = Convert.ToDecimal(subContratacionRow["PorcentajeTiempo"].ToString());
											}
											payroll.Receptor.SubContrataciones.Add(subContratacion);
										}
									}
								}
								// Percepciones are read straight from XML attributes rather than
								// through a DataSet. Each switch picks the attribute names it
								// knows and ignores any other.
								if (element.GetElementsByTagName("nomina12:Percepciones").Count > 0)
								{
									payroll.Percepciones = new PercepcionesEntity();
									// Only the first Percepciones element found under this Nomina
									// element supplies the totals.
									foreach (XmlAttribute percepcionesAttribute in element.GetElementsByTagName("nomina12:Percepciones").Item(0).Attributes)
									{
										string attributeName = percepcionesAttribute.Name;
										switch (attributeName)
										{
											case "TotalExento":
												// Convert.ToDecimal on the attribute text follows
												// the current culture, so "1000.00" gives 1000.00m
												// with a '.' separator.
												payroll.Percepciones.TotalExento = Convert.ToDecimal(percepcionesAttribute.Value);
												break;
											case "TotalGravado":
												payroll.Percepciones.TotalGravado = Convert.ToDecimal(percepcionesAttribute.Value);
												break;
											case "TotalSueldos":
												payroll.Percepciones.TotalSueldos = Convert.ToDecimal(percepcionesAttribute.Value);
												break;
										}
									}
									// The list is created before the loop, so Percepciones with no
									// Percepcion children still gets an empty list rather than
									// null.
									payroll.Percepciones.Percepciones = new List<PercepcionEntity>();
									// This is a descendant search at any depth under the Nomina
									// element. Every Percepcion node is collected in document
									// order, wherever it sits.
									foreach (XmlNode percepcionNode in element.GetElementsByTagName("nomina12:Percepcion"))
									{
										PercepcionEntity percepcion = new PercepcionEntity();
										foreach (XmlAttribute percepcionAttribute in percepcionNode.Attributes)
										{
											string attributeName = percepcionAttribute.Name;
											switch (attributeName)
											{
												case "Clave":
													percepcion.Clave = percepcionAttribute.Value;
													break;
												case "Concepto":
													percepcion.Concepto = percepcionAttribute.Value;
													break;
												case "ImporteExento":
													percepcion.ImporteExento = Convert.ToDecimal(percepcionAttribute.Value);
													break;
												case "ImporteGravado":
													percepcion.ImporteGravado = Convert.ToDecimal(percepcionAttribute.Value);
													break;
												case "TipoPercepcion":
													percepcion.TipoPercepcion = percepcionAttribute.Value;
													break;
											}
										}
										// A new list is made for each Percepcion and assigned even
										// when empty. Only direct children named
										// nomina12:HorasExtra count here, unlike the descendant
										// search used for Percepcion.
										List<HorasExtraEntity> horasExtraList = new List<HorasExtraEntity>();
										foreach (XmlNode horasExtraNode in percepcionNode.ChildNodes)
										{
											if (horasExtraNode.Name.ToString() == "nomina12:HorasExtra")
											{
												HorasExtraEntity horasExtra = new HorasExtraEntity();
												foreach (XmlAttribute horasExtraAttribute in horasExtraNode.Attributes)
												{
													string attributeName = horasExtraAttribute.Name;
													switch (attributeName)
													{
														case "TipoHoras":
															horasExtra.TipoHoras = horasExtraAttribute.Value;
															break;
														case "HorasExtra":
															// HorasExtra and Dias use Convert.ToInt32, so they
															// must be whole-number text; ImportePagado is a
															// decimal.
															horasExtra.HorasExtra = Convert.ToInt32(horasExtraAttribute.Value);
															break;
														case "Dias":
															horasExtra.Dias = Convert.ToInt32(horasExtraAttribute.Value);
															break;
														case "ImportePagado":
															horasExtra.ImportePagado = Convert.ToDecimal(horasExtraAttribute.Value);
															break;
													}
												}
												horasExtraList.Add(horasExtra);
											}
										}
										percepcion.HorasExtra = horasExtraList;
										// A second pass over the same children picks out
										// AccionesOTitulos. If more than one exists, the last one
										// assigned is kept.
										foreach (XmlNode accionesNode in percepcionNode.ChildNodes)
										{
											if (accionesNode.Name.ToString() == "nomina12:AccionesOTitulos")
											{
												AccionesOTitulosEntity acciones = new AccionesOTitulosEntity();
												foreach (XmlAttribute accionesAttribute in accionesNode.Attributes)
												{
													string attributeName = accionesAttribute.Name;
													switch (attributeName)
													{
														case "ValorMercado":
															acciones.ValorMercado = Convert.ToDecimal(accionesAttribute.Value);
															break;
														case "PrecioAlOtorgarse":
															acciones.PrecioAlOtorgarse = Convert.ToDecimal(accionesAttribute.Value);
															break;
													}
												}
												percepcion.AccionesOTitulos = acciones;
											}
										}
										payroll.Percepciones.Percepciones.Add(percepcion);
									}
									// JubilacionPensionRetiro is searched across the whole Nomina
									// element, not only inside Percepciones. Each match overwrites
									// the previous one, so the last in document order is kept.
									foreach (XmlNode jubilacionNode in element.GetElementsByTagName("nomina12:JubilacionPensionRetiro"))
									{
										JubilacionPensionRetiroEntity jubilacion = new JubilacionPensionRetiroEntity();
										foreach (XmlAttribute jubilacionAttribute in jubilacionNode.Attributes)
										{
											string attributeName = jubilacionAttribute.Name;
											switch (attributeName)
											{
												case "TotalUnaExhibicion":
													jubilacion.TotalUnaExhibicion = Convert.ToDecimal(jubilacionAttribute.Value);
													break;
												case "TotalParcialidad":
													jubilacion.TotalParcialidad = Convert.ToDecimal(jubilacionAttribute.Value);
													break;
												case "MontoDiario":
													jubilacion.MontoDiario = Convert.ToDecimal(jubilacionAttribute.Value);
													break;
												case "IngresoAcumulable":
													jubilacion.IngresoAcumulable = Convert.ToDecimal(jubilacionAttribute.Value);
													break;
												case "IngresoNoAcumulable":
													jubilacion.IngresoNoAcumulable = Convert.ToDecimal(jubilacionAttribute.Value);
													break;
											}
										}
										payroll.Percepciones.JubilacionPensionRetiro = jubilacion;
									}
									// SeparacionIndemnizacion follows the same rule: whole-element
									// search, with the last match kept.
									foreach (XmlNode separacionNode in element.GetElementsByTagName("nomina12:SeparacionIndemnizacion"))
									{
										SeparacionIndemnizacionEntity separacion = new SeparacionIndemnizacionEntity();
										foreach (XmlAttribute separacionAttribute in separacionNode.Attributes)
										{
											string attributeName = separacionAttribute.Name;
											switch (attributeName)
											{
												// NumAñosServicio is converted with Convert.ToInt32,
												// while the other fields are decimals.
												case "NumAñosServicio":
													separacion.NumAñosServicio = Convert.ToInt32(separacionAttribute.Value);
													break;
												case "TotalPagado":
													separacion.TotalPagado = Convert.ToDecimal(separacionAttribute.Value);
													break;
												case "UltimoSueldoMensOrd":
													separacion.UltimoSueldoMensOrd = Convert.ToDecimal(separacionAttribute.Value);
													break;
												case "IngresoAcumulable":
													separacion.IngresoAcumulable = Convert.ToDecimal(separacionAttribute.Value);
													break;
												case "IngresoNoAcumulable":
													separacion.IngresoNoAcumulable = Convert.ToDecimal(separacionAttribute.Value);
													break;
											}
										}
										payroll.Percepciones.SeparacionIndemnizacion = separacion;
									}
								}
							}
						}
					}
					// built is the same instance as nomina, so result carries everything both
					// passes wrote.
					NominaEntity built = nomina;
					result = built;
				}
				else
				{
					result = null;
				}
			}
			catch (Exception ex)
			{
				// The new exception keeps only text. For a FormatException with message M, the
				// caller sees M, then LORVAVEX:, then the stack trace, with no separator between
				// them. The original exception type is lost and it is not attached as
				// InnerException.
				throw new Exception(ex.Message + "LORVAVEX:" + ex.StackTrace);
			}
			return result;
		}
		/// <summary>
		/// Returns the date unchanged only when it is strictly between DateTime.MinValue and
		/// DateTime.MaxValue. Either bound itself is replaced by DateTime.Now, the local current
		/// time. For example, an unassigned DateTime equals MinValue and comes back as the current
		/// time, while any date in range is returned as given.
		/// </summary>
		public DateTime ValidDate(DateTime date)
		{
			if (date > DateTime.MinValue && date < DateTime.MaxValue)
			{
				return date;
			}
			return System.DateTime.Now;
		}
	}
}
