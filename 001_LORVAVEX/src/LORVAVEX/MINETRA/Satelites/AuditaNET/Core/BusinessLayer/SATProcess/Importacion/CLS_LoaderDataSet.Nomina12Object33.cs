/*
 * Builds a payroll complement entity (NominaEntity) from two sources. An already loaded DataSet
 * supplies the payroll header, deductions, disabilities and other payments. The raw XmlElement
 * nodes under Comprobante.Complemento.Any supply the employer, the employee and the perceptions.
 * CreateNomina12Object3_3 does all the mapping in one pass, reading each optional value only when
 * its table, column or attribute is present. Nested rows under each OTRO_PAGO row are found
 * through GetChildRowsOf, which follows a DataRelation when one exists and otherwise returns every
 * row of the child table. The XML sections run only when the NOMINA table has rows, and any
 * failure comes back as one plain Exception carrying the original message and stack trace.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Xml;
using CFDlibSerializer.Entities.Cfd33;
using CFDLib.Entities.Complementos.Nomina12;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        #region 4.0

        /// <summary>
        /// Returns null when Ds is null or its NOMINA table is missing or empty; otherwise returns
        /// the filled entity. Comprobante is read only after that check, and
        /// Comprobante.Complemento is dereferenced there without a null check, so it must be set
        /// whenever NOMINA has rows.
        /// </summary>
        public NominaEntity CreateNomina12Object3_3(DataSet Ds, Comprobante Comprobante)
        {
            NominaEntity n12ObjectEntity = null;
            try
            {
                #region Nómina 1.2
                // The entity is created before the table check and then dropped in the else
                // branch, so a caller gets either null or an entity built from a NOMINA row.
                n12ObjectEntity = new NominaEntity();
                // The && short-circuits, so a null DataSet or a missing NOMINA table never reaches
                // the Tables["NOMINA"].Rows access.
                if (Ds != null && Ds.Tables.Contains("NOMINA") && Ds.Tables["NOMINA"].Rows.Count > 0)
                {
                    #region Datos Nominas

                    // n12Object and n12ObjectEntity name the same instance. The DataSet sections
                    // write through the first and the XML sections through the second, and both
                    // land on the returned object.
                    NominaEntity n12Object = n12ObjectEntity;

                    // Only row 0 of NOMINA is read, and any further rows are ignored. String
                    // fields have no DBNull guard, so a null cell becomes the empty string that
                    // DBNull.ToString returns.
                    if (Ds.Tables["NOMINA"].Columns.Contains("Version"))
                        n12Object.Version = Ds.Tables["NOMINA"].Rows[0]["Version"].ToString();
                    if (Ds.Tables["NOMINA"].Columns.Contains("TipoNomina"))
                        n12Object.TipoNomina = Ds.Tables["NOMINA"].Rows[0]["TipoNomina"].ToString();
                    // Numeric totals are skipped when the cell is DBNull, which leaves the
                    // entity's default. Values pass through ToString and Convert.ToDecimal, which
                    // parses with the current thread culture.
                    if (Ds.Tables["NOMINA"].Columns.Contains("TotalPercepciones") && Ds.Tables["NOMINA"].Rows[0]["TotalPercepciones"] != DBNull.Value)
                        n12Object.TotalPercepciones = Convert.ToDecimal(Ds.Tables["NOMINA"].Rows[0]["TotalPercepciones"].ToString());
                    if (Ds.Tables["NOMINA"].Columns.Contains("TotalDeducciones") && Ds.Tables["NOMINA"].Rows[0]["TotalDeducciones"] != DBNull.Value)
                        n12Object.TotalDeducciones = Convert.ToDecimal(Ds.Tables["NOMINA"].Rows[0]["TotalDeducciones"].ToString());
                    if (Ds.Tables["NOMINA"].Columns.Contains("TotalOtrosPagos") && Ds.Tables["NOMINA"].Rows[0]["TotalOtrosPagos"] != DBNull.Value)
                        n12Object.TotalOtrosPagos = Convert.ToDecimal(Ds.Tables["NOMINA"].Rows[0]["TotalOtrosPagos"].ToString());
                    if (Ds.Tables["NOMINA"].Columns.Contains("NumDiasPagados") && Ds.Tables["NOMINA"].Rows[0]["NumDiasPagados"] != DBNull.Value)
                        n12Object.NumDiasPagados = Convert.ToDecimal(Ds.Tables["NOMINA"].Rows[0]["NumDiasPagados"].ToString());

                    // Dates go through DateTime.Parse with no DBNull guard. An empty cell reaches
                    // Parse as an empty string and throws, and the catch at the end wraps that
                    // exception.
                    if (Ds.Tables["NOMINA"].Columns.Contains("FechaInicialPago"))
                        n12Object.FechaInicialPago = DateTime.Parse(Ds.Tables["NOMINA"].Rows[0]["FechaInicialPago"].ToString());
                    if (Ds.Tables["NOMINA"].Columns.Contains("FechaFinalPago"))
                        n12Object.FechaFinalPago = DateTime.Parse(Ds.Tables["NOMINA"].Rows[0]["FechaFinalPago"].ToString());
                    // The source column is FecPago, while the target property is FechaPago.
                    if (Ds.Tables["NOMINA"].Columns.Contains("FecPago"))
                        n12Object.FechaPago = DateTime.Parse(Ds.Tables["NOMINA"].Rows[0]["FecPago"].ToString());

                    #endregion

                    #region Complemento Deducciones
                    // Deducciones is assigned only when the DEDUCCIONES table has rows; otherwise
                    // this method never touches the property.
                    if (Ds.Tables.Contains("DEDUCCIONES") && Ds.Tables["DEDUCCIONES"].Rows.Count > 0)
                    {
                        n12Object.Deducciones = new CFDLib.Entities.Complementos.Nomina12.DeduccionesEntity();
                        // Both deduction totals come from row 0 of DEDUCCIONES only.
                        if (Ds.Tables["DEDUCCIONES"].Columns.Contains("TotalImpuestosRetenidos") && Ds.Tables["DEDUCCIONES"].Rows[0]["TotalImpuestosRetenidos"] != DBNull.Value)
                            n12Object.Deducciones.TotalImpuestosRetenidos = Convert.ToDecimal(Ds.Tables["DEDUCCIONES"].Rows[0]["TotalImpuestosRetenidos"].ToString());
                        if (Ds.Tables["DEDUCCIONES"].Columns.Contains("TotalOtrasDeducciones") && Ds.Tables["DEDUCCIONES"].Rows[0]["TotalOtrasDeducciones"] != DBNull.Value)
                            n12Object.Deducciones.TotalOtrasDeducciones = Convert.ToDecimal(Ds.Tables["DEDUCCIONES"].Rows[0]["TotalOtrasDeducciones"].ToString());
                        // A DEDUCCIONES row with no DEDUCCION rows is treated as an error. The
                        // else branch throws, the catch below rewraps the exception, and the whole
                        // load fails instead of returning empty deductions.
                        if (Ds.Tables.Contains("DEDUCCION") && Ds.Tables["DEDUCCION"].Rows.Count > 0)
                        {
                            n12Object.Deducciones.Deducciones = new List<DeduccionEntity>();
                            // Every DEDUCCION row in the DataSet is collected with no parent
                            // filtering, so all detail rows end up under the single Deducciones
                            // entity.
                            foreach (DataRow dedu in Ds.Tables["DEDUCCION"].Rows)
                            {
                                var new_ded = new DeduccionEntity();
                                if (Ds.Tables["DEDUCCION"].Columns.Contains("Clave"))
                                    new_ded.Clave = dedu["Clave"].ToString();
                                if (Ds.Tables["DEDUCCION"].Columns.Contains("Concepto"))
                                    new_ded.Concepto = dedu["Concepto"].ToString();
                                // Importe is guarded against DBNull like the totals. Clave,
                                // Concepto and TipoDeduccion are copied as text.
                                if (Ds.Tables["DEDUCCION"].Columns.Contains("Importe") && dedu["Importe"] != DBNull.Value)
                                    new_ded.Importe = Convert.ToDecimal(dedu["Importe"].ToString());
                                if (Ds.Tables["DEDUCCION"].Columns.Contains("TipoDeduccion"))
                                    new_ded.TipoDeduccion = dedu["TipoDeduccion"].ToString();
                                n12Object.Deducciones.Deducciones.Add(new_ded);
                            }
                        }
                        else
                            throw new Exception("No se pudo cargar la información de Deducciones en el XML");
                    }
                    #endregion

                    #region Incapacidades
                    // Both the INCAPACIDADES and INCAPACIDAD tables must exist, but only the
                    // INCAPACIDAD row count is checked and only its rows are read. When the
                    // condition fails, Incapacidades is not assigned at all, rather than being set
                    // to an empty list.
                    if (Ds.Tables.Contains("INCAPACIDADES") && Ds.Tables.Contains("INCAPACIDAD") && Ds.Tables["INCAPACIDAD"].Rows.Count > 0)
                    {
                        n12Object.Incapacidades = new List<IncapacidadEntity>();
                        // Each INCAPACIDAD row becomes one entry, in table order.
                        foreach (DataRow incap in Ds.Tables["INCAPACIDAD"].Rows)
                        {
                            var new_incapa = new IncapacidadEntity();
                            if (Ds.Tables["INCAPACIDAD"].Columns.Contains("ImporteMonetario") && incap["ImporteMonetario"] != DBNull.Value)
                                new_incapa.ImporteMonetario = Convert.ToDecimal(incap["ImporteMonetario"].ToString());
                            // DiasIncapacidad goes through Convert.ToInt32 on the text form. A
                            // cell holding "3" parses, but "3.5" throws FormatException and aborts
                            // the whole load.
                            if (Ds.Tables["INCAPACIDAD"].Columns.Contains("DiasIncapacidad") && incap["DiasIncapacidad"] != DBNull.Value)
                                new_incapa.DiasIncapacidad = Convert.ToInt32(incap["DiasIncapacidad"].ToString());
                            if (Ds.Tables["INCAPACIDAD"].Columns.Contains("TipoIncapacidad"))
                                new_incapa.TipoIncapacidad = incap["TipoIncapacidad"].ToString();
                            n12Object.Incapacidades.Add(new_incapa);
                        }
                    }
                    #endregion

                    #region Otros pagos
                    // Same pattern as disabilities: OTROS_PAGOS must exist, but the rows come from
                    // OTRO_PAGO.
                    if (Ds.Tables.Contains("OTROS_PAGOS") && Ds.Tables.Contains("OTRO_PAGO") && Ds.Tables["OTRO_PAGO"].Rows.Count > 0)
                    {
                        n12Object.OtrosPagos = new List<OtroPagoEntity>();
                        // Each OTRO_PAGO row becomes one OtroPagoEntity. Its nested subsidy and
                        // compensation rows are looked up for that row through GetChildRowsOf.
                        foreach (DataRow otro in Ds.Tables["OTRO_PAGO"].Rows)
                        {
                            var op_new = new OtroPagoEntity();
                            if (Ds.Tables["OTRO_PAGO"].Columns.Contains("TipoOtroPago"))
                                op_new.TipoOtroPago = otro["TipoOtroPago"].ToString();
                            if (Ds.Tables["OTRO_PAGO"].Columns.Contains("Clave"))
                                op_new.Clave = otro["Clave"].ToString();
                            if (Ds.Tables["OTRO_PAGO"].Columns.Contains("Concepto"))
                                op_new.Concepto = otro["Concepto"].ToString();
                            if (Ds.Tables["OTRO_PAGO"].Columns.Contains("Importe") && otro["Importe"] != DBNull.Value)
                                op_new.Importe = Convert.ToDecimal(otro["Importe"].ToString());

                            #region Subsidio para el employeeo
                            // The table must exist and have rows before GetChildRowsOf is called.
                            // This keeps the helper's fallback from indexing a table that is not
                            // in the DataSet.
                            if (Ds.Tables.Contains("SUBSIDIO_A_EMPLOYEEO") && Ds.Tables.Contains("SUBSIDIO_A_EMPLOYEEO") && Ds.Tables["SUBSIDIO_A_EMPLOYEEO"].Rows.Count > 0)
                            {
                                // Each subsidy row returned replaces op_new.SubsidioAlEmpleo, so
                                // the last one wins. Without a relation, every payment receives
                                // the last subsidy row of the whole table.
                                foreach (DataRow subs in GetChildRowsOf(otro, "SUBSIDIO_A_EMPLOYEEO"))
                                {
                                    var subs_new = new SubsidioAlEmpleoEntity();
                                    if (Ds.Tables["SUBSIDIO_A_EMPLOYEEO"].Columns.Contains("SubsidioCausado") && subs["SubsidioCausado"] != DBNull.Value)
                                        subs_new.SubsidioCausado = Convert.ToDecimal(subs["SubsidioCausado"].ToString());
                                    op_new.SubsidioAlEmpleo = subs_new;
                                }
                            }
                            #endregion

                            #region Compensación
                            // Same guard as the subsidy block, applied to
                            // COMPENSACION_SALDOS_A_FAVOR.
                            if (Ds.Tables.Contains("COMPENSACION_SALDOS_A_FAVOR") && Ds.Tables.Contains("COMPENSACION_SALDOS_A_FAVOR") && Ds.Tables["COMPENSACION_SALDOS_A_FAVOR"].Rows.Count > 0)
                            {
                                // Each returned row replaces CompensacionSaldosAFavor, so with
                                // several rows only the last is kept.
                                foreach (DataRow comp in GetChildRowsOf(otro, "COMPENSACION_SALDOS_A_FAVOR"))
                                {
                                    var comp_new = new CompensacionSaldosAFavorEntity();
                                    if (Ds.Tables["COMPENSACION_SALDOS_A_FAVOR"].Columns.Contains("SaldoAFavor") && comp["SaldoAFavor"] != DBNull.Value)
                                        comp_new.SaldoAFavor = Convert.ToDecimal(comp["SaldoAFavor"].ToString());
                                    // The Anio column feeds the Año property. It has no DBNull
                                    // guard, so a null cell becomes an empty string and
                                    // Convert.ToInt32 then throws.
                                    if (Ds.Tables["COMPENSACION_SALDOS_A_FAVOR"].Columns.Contains("Anio"))
                                        comp_new.Año = Convert.ToInt32(comp["Anio"].ToString());
                                    if (Ds.Tables["COMPENSACION_SALDOS_A_FAVOR"].Columns.Contains("RemanenteSalFav") && comp["RemanenteSalFav"] != DBNull.Value)
                                        comp_new.RemanenteSalFav = Convert.ToDecimal(comp["RemanenteSalFav"].ToString());

                                    op_new.CompensacionSaldosAFavor = comp_new;
                                }
                            }
                            #endregion

                            // The payment is added only after both nested sections have been
                            // attached to it.
                            n12Object.OtrosPagos.Add(op_new);
                        }
                    }
                    #endregion

                    #region Emisor
                    // From here on the data comes from the raw XML elements, not from Ds. A null
                    // or empty Any list skips the employer, employee and perception sections, and
                    // the entity keeps only the DataSet data.
                    if (Comprobante.Complemento.Any != null && Comprobante.Complemento.Any.Count > 0)
                    {
                        // The foreach casts each item in Any to XmlElement, so any other node type
                        // there fails the cast.
                        foreach (System.Xml.XmlElement element in Comprobante.Complemento.Any)
                        {
                            // The match is on the qualified name with its prefix, so a complement
                            // written with another prefix is skipped. If several nomina12:Nomina
                            // elements are present, each pass overwrites Emisor, Receptor and
                            // Percepciones, and the last one wins.
                            if (element.Name == "nomina12:Nomina")
                            {
                                // GetElementsByTagName searches all descendants of the Nomina
                                // element by qualified name. Only the first nomina12:Emisor found
                                // is used.
                                if (element.GetElementsByTagName("nomina12:Emisor").Count > 0)
                                {
                                    n12ObjectEntity.Emisor = new CFDLib.Entities.Complementos.Nomina12.EmisorEntity();
                                    // The Emisor's OuterXml is re-parsed as a standalone element
                                    // fragment. This lets DataSet.ReadXml build tables from it,
                                    // and the code reads the Emisor attributes from the first
                                    // table.
                                    XmlTextReader emiNomina = new XmlTextReader(element.GetElementsByTagName("nomina12:Emisor").Item(0).OuterXml, XmlNodeType.Element, null);

                                    DataSet dsEmiNomina = new DataSet();
                                    // The new DataSet has no schema, so ReadXml infers one from
                                    // the fragment.
                                    dsEmiNomina.ReadXml(emiNomina);

                                    DataTable dataEmisor = new DataTable();
                                    // If nothing is inferred, Emisor stays as the empty entity
                                    // created above.
                                    if (dsEmiNomina.Tables.Count > 0)
                                    {
                                        dataEmisor = dsEmiNomina.Tables[0];
                                        // Every row is visited, so with more than one row the
                                        // values of the last row remain.
                                        foreach (DataRow dataRow in dataEmisor.Rows)
                                        {
                                            if (dataEmisor.Columns.Contains("RegistroPatronal"))
                                                n12ObjectEntity.Emisor.RegistroPatronal = dataRow["RegistroPatronal"].ToString();
                                            if (dataEmisor.Columns.Contains("Curp"))
                                                n12ObjectEntity.Emisor.Curp = dataRow["Curp"].ToString();
                                            if (dataEmisor.Columns.Contains("RfcPatronOrigen"))
                                                n12ObjectEntity.Emisor.RfcPatronOrigen = dataRow["RfcPatronOrigen"].ToString();
                                        }

                                        // EntidadSNCF is read only when a table with exactly this
                                        // name is present in the inferred DataSet.
                                        if (dsEmiNomina.Tables.Contains("ENTIDAD_SNCF"))
                                        {
                                            // This empty entity is replaced by one entity per row
                                            // below. If the table has no rows, the empty one is
                                            // kept; with several rows, the last one wins.
                                            n12ObjectEntity.Emisor.EntidadSNCF = new CFDLib.Entities.Complementos.Nomina12.EntidadSNCFEntity();
                                            foreach (DataRow dataRow in dsEmiNomina.Tables["ENTIDAD_SNCF"].Rows)
                                            {
                                                CFDLib.Entities.Complementos.Nomina12.EntidadSNCFEntity entidadSNCF = new CFDLib.Entities.Complementos.Nomina12.EntidadSNCFEntity();
                                                if (dsEmiNomina.Tables["ENTIDAD_SNCF"].Columns.Contains("OrigenRecurso"))
                                                    entidadSNCF.OrigenRecurso = dataRow["OrigenRecurso"].ToString();
                                                if (dsEmiNomina.Tables["ENTIDAD_SNCF"].Columns.Contains("MontoRecursoPropio") && dataRow["MontoRecursoPropio"] != DBNull.Value)
                                                    entidadSNCF.MontoRecursoPropio = Convert.ToDecimal(dataRow["MontoRecursoPropio"].ToString());

                                                n12ObjectEntity.Emisor.EntidadSNCF = entidadSNCF;
                                            }
                                        }
                                    }
                                }
                                #endregion

                                #region Receptor
                                // The Receptor section mirrors the Emisor one: the first
                                // nomina12:Receptor descendant is re-parsed into its own DataSet,
                                // and its fields come from the first inferred table.
                                if (element.GetElementsByTagName("nomina12:Receptor").Count > 0)
                                {
                                    n12ObjectEntity.Receptor = new CFDLib.Entities.Complementos.Nomina12.ReceptorEntity();
                                    XmlTextReader recNomina = new XmlTextReader(element.GetElementsByTagName("nomina12:Receptor").Item(0).OuterXml, XmlNodeType.Element, null);

                                    DataSet dsRecNomina = new DataSet();
                                    dsRecNomina.ReadXml(recNomina);

                                    DataTable dataReceptor = new DataTable();
                                    // If nothing is inferred, Receptor stays as the empty entity
                                    // created above, and no subcontracting entries are read.
                                    if (dsRecNomina.Tables.Count > 0)
                                    {
                                        dataReceptor = dsRecNomina.Tables[0];
                                        // As with Emisor, each row overwrites the fields, so the
                                        // last row's values remain.
                                        foreach (DataRow dataRow in dataReceptor.Rows)
                                        {
                                            if (dataReceptor.Columns.Contains("Puesto"))
                                                n12ObjectEntity.Receptor.Puesto = dataRow["Puesto"].ToString();
                                            if (dataReceptor.Columns.Contains("Departamento"))
                                                n12ObjectEntity.Receptor.Departamento = dataRow["Departamento"].ToString();
                                            if (dataReceptor.Columns.Contains("NumEmpleado"))
                                                n12ObjectEntity.Receptor.NumEmpleado = dataRow["NumEmpleado"].ToString();
                                            if (dataReceptor.Columns.Contains("TipoRegimen"))
                                                n12ObjectEntity.Receptor.TipoRegimen = dataRow["TipoRegimen"].ToString();
                                            if (dataReceptor.Columns.Contains("TipoJornada"))
                                                n12ObjectEntity.Receptor.TipoJornada = dataRow["TipoJornada"].ToString();
                                            if (dataReceptor.Columns.Contains("Sindicalizado"))
                                                n12ObjectEntity.Receptor.Sindicalizado = dataRow["Sindicalizado"].ToString();
                                            if (dataReceptor.Columns.Contains("TipoContrato"))
                                                n12ObjectEntity.Receptor.TipoContrato = dataRow["TipoContrato"].ToString();
                                            if (dataReceptor.Columns.Contains("Antigüedad"))
                                                n12ObjectEntity.Receptor.Antigüedad = dataRow["Antigüedad"].ToString();
                                            // The start date is parsed with DateTime.Parse in the
                                            // current culture, with no DBNull guard. It is the
                                            // only Receptor field that is not kept as text or
                                            // decimal.
                                            if (dataReceptor.Columns.Contains("FechaInicioRelLaboral"))
                                                n12ObjectEntity.Receptor.FechaInicioRelLaboral = DateTime.Parse(dataRow["FechaInicioRelLaboral"].ToString());
                                            if (dataReceptor.Columns.Contains("NumSeguridadSocial"))
                                                n12ObjectEntity.Receptor.NumSeguridadSocial = dataRow["NumSeguridadSocial"].ToString();
                                            if (dataReceptor.Columns.Contains("Curp"))
                                                n12ObjectEntity.Receptor.Curp = dataRow["Curp"].ToString();
                                            if (dataReceptor.Columns.Contains("CuentaBancaria"))
                                                n12ObjectEntity.Receptor.CuentaBancaria = dataRow["CuentaBancaria"].ToString();
                                            if (dataReceptor.Columns.Contains("ClaveEntFed"))
                                                n12ObjectEntity.Receptor.ClaveEntFed = dataRow["ClaveEntFed"].ToString();
                                            // Only the two salary amounts are parsed as decimals,
                                            // and only these two skip DBNull cells.
                                            if (dataReceptor.Columns.Contains("SalarioDiarioIntegrado") && dataRow["SalarioDiarioIntegrado"] != DBNull.Value)
                                                n12ObjectEntity.Receptor.SalarioDiarioIntegrado = Convert.ToDecimal(dataRow["SalarioDiarioIntegrado"].ToString());
                                            if (dataReceptor.Columns.Contains("SalarioBaseCotApor") && dataRow["SalarioBaseCotApor"] != DBNull.Value)
                                                n12ObjectEntity.Receptor.SalarioBaseCotApor = Convert.ToDecimal(dataRow["SalarioBaseCotApor"].ToString());
                                            if (dataReceptor.Columns.Contains("Banco"))
                                                n12ObjectEntity.Receptor.Banco = dataRow["Banco"].ToString();
                                            if (dataReceptor.Columns.Contains("PeriodicidadPago"))
                                                n12ObjectEntity.Receptor.PeriodicidadPago = dataRow["PeriodicidadPago"].ToString();
                                            if (dataReceptor.Columns.Contains("RiesgoPuesto"))
                                                n12ObjectEntity.Receptor.RiesgoPuesto = dataRow["RiesgoPuesto"].ToString();
                                        }

                                        // Subcontracting is optional. When the table exists, the
                                        // list is always created, even if no rows follow.
                                        if (dsRecNomina.Tables.Contains("SUBCONTRATACION"))
                                        {
                                            n12ObjectEntity.Receptor.SubContrataciones = new List<SubContratacionEntity>();
                                            foreach (DataRow contratacion in dsRecNomina.Tables["SUBCONTRATACION"].Rows)
                                            {
                                                CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity subContratacion = new CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity();
                                                if (dsRecNomina.Tables["SUBCONTRATACION"].Columns.Contains("RfcLabora"))
                                                    subContratacion.RfcLabora = contratacion["RfcLabora"].ToString();
                                                if (dsRecNomina.Tables["SUBCONTRATACION"].Columns.Contains("PorcentajeTiempo") && contratacion["PorcentajeTiempo"] != DBNull.Value)
                                                    subContratacion.PorcentajeTiempo = Convert.ToDecimal(contratacion["PorcentajeTiempo"].ToString());
                                                n12ObjectEntity.Receptor.SubContrataciones.Add(subContratacion);
                                            }
                                        }
                                    }
                                }
                                #endregion

                                #region Percepciones
                                // Perceptions are read straight from the XmlAttribute collections,
                                // not from a DataSet. A switch on each attribute name picks the
                                // target property.
                                if (element.GetElementsByTagName("nomina12:Percepciones").Count > 0)
                                {
                                    n12ObjectEntity.Percepciones = new CFDLib.Entities.Complementos.Nomina12.PercepcionesEntity();
                                    // Only the first nomina12:Percepciones element supplies the
                                    // three totals, and unknown attributes fall to default.
                                    foreach (XmlAttribute xmlAttribute in element.GetElementsByTagName("nomina12:Percepciones").Item(0).Attributes)
                                    {
                                        var jodarName = xmlAttribute.Name;
                                        switch (jodarName)
                                        {
                                            case "TotalExento":
                                                n12ObjectEntity.Percepciones.TotalExento = Convert.ToDecimal(xmlAttribute.Value);
                                                break;
                                            case "TotalGravado":
                                                n12ObjectEntity.Percepciones.TotalGravado = Convert.ToDecimal(xmlAttribute.Value);
                                                break;
                                            case "TotalSueldos":
                                                n12ObjectEntity.Percepciones.TotalSueldos = Convert.ToDecimal(xmlAttribute.Value);
                                                break;
                                            default:
                                                // continue moves to the next attribute of the
                                                // enclosing foreach, which here has the same effect
                                                // as a break out of the switch.
                                                continue;
                                        }
                                    }

                                    // The list is created even when no nomina12:Percepcion element
                                    // follows, so Percepciones.Percepciones is never left null
                                    // once this block runs.
                                    n12ObjectEntity.Percepciones.Percepciones = new List<CFDLib.Entities.Complementos.Nomina12.PercepcionEntity>();
                                    // The tag match is exact on the qualified name, so
                                    // nomina12:Percepciones is not picked up here. The search
                                    // covers the whole Nomina element, not only the first
                                    // Percepciones node.
                                    foreach (XmlNode percepcion in element.GetElementsByTagName("nomina12:Percepcion"))
                                    {
                                        var per = new PercepcionEntity();
                                        foreach (XmlAttribute xmlAttribute in percepcion.Attributes)
                                        {
                                            var jodarName = xmlAttribute.Name;
                                            switch (jodarName)
                                            {
                                                case "Clave":
                                                    per.Clave = xmlAttribute.Value;
                                                    break;
                                                case "Concepto":
                                                    per.Concepto = xmlAttribute.Value;
                                                    break;
                                                case "ImporteExento":
                                                    per.ImporteExento = Convert.ToDecimal(xmlAttribute.Value);
                                                    break;
                                                case "ImporteGravado":
                                                    per.ImporteGravado = Convert.ToDecimal(xmlAttribute.Value);
                                                    break;
                                                case "TipoPercepcion":
                                                    per.TipoPercepcion = xmlAttribute.Value;
                                                    break;
                                                default:
                                                    continue;
                                            }
                                        }

                                        #region Horas extra
                                        // HorasExtra is always assigned, as an empty list when the
                                        // perception has no overtime children.
                                        var horaExtrasList = new List<HorasExtraEntity>();
                                        // Only direct children of the perception are examined.
                                        // Text or comment nodes fail the name test, so their
                                        // Attributes are never read.
                                        foreach (XmlNode horaExtraNode in percepcion.ChildNodes)
                                        {
                                            if (horaExtraNode.Name.ToString() == "nomina12:HorasExtra")
                                            {
                                                var horaExtra = new HorasExtraEntity();
                                                foreach (XmlAttribute xmlAttribute in horaExtraNode.Attributes)
                                                {
                                                    var jodarName = xmlAttribute.Name;
                                                    switch (jodarName)
                                                    {
                                                        case "TipoHoras":
                                                            horaExtra.TipoHoras = xmlAttribute.Value;
                                                            break;
                                                        case "Dias":
                                                            // Dias and HorasExtra go through Convert.ToInt32, so
                                                            // a fractional value such as "1.5" throws and aborts
                                                            // the whole load.
                                                            horaExtra.Dias = Convert.ToInt32(xmlAttribute.Value);
                                                            break;
                                                        case "HorasExtra":
                                                            horaExtra.HorasExtra = Convert.ToInt32(xmlAttribute.Value);
                                                            break;
                                                        case "ImportePagado":
                                                            horaExtra.ImportePagado = Convert.ToDecimal(xmlAttribute.Value);
                                                            break;
                                                        default:
                                                            continue;
                                                    }
                                                }
                                                horaExtrasList.Add(horaExtra);
                                            }
                                        }
                                        per.HorasExtra = horaExtrasList;
                                        #endregion

                                        #region Acciones o Titulos
                                        // A second pass over the same children looks for
                                        // AccionesOTitulos. If several are present, the last
                                        // replaces the others; if none is present, the property is
                                        // not assigned.
                                        foreach (XmlNode accionesTitulosNode in percepcion.ChildNodes)
                                        {
                                            if (accionesTitulosNode.Name.ToString() == "nomina12:AccionesOTitulos")
                                            {
                                                var accionesOtitulos = new AccionesOTitulosEntity();
                                                foreach (XmlAttribute xmlAttribute in accionesTitulosNode.Attributes)
                                                {
                                                    var jodarName = xmlAttribute.Name;
                                                    switch (jodarName)
                                                    {
                                                        case "ValorMercado":
                                                            accionesOtitulos.ValorMercado = Convert.ToDecimal(xmlAttribute.Value);
                                                            break;
                                                        case "PrecioAlOtorgarse":
                                                            accionesOtitulos.PrecioAlOtorgarse = Convert.ToDecimal(xmlAttribute.Value);
                                                            break;
                                                        default:
                                                            continue;
                                                    }
                                                }
                                                per.AccionesOTitulos = accionesOtitulos;
                                            }
                                        }
                                        #endregion

                                        // Each perception is added only after its overtime and
                                        // share data are attached.
                                        n12ObjectEntity.Percepciones.Percepciones.Add(per);
                                    }

                                    #region Jubilacion Pension Retiro
                                    // Retirement data is searched across the whole Nomina element,
                                    // not only under Percepciones. It is read only when a
                                    // Percepciones element exists, because this loop sits inside
                                    // that block.
                                    foreach (XmlNode accionesTitulosNode in element.GetElementsByTagName("nomina12:JubilacionPensionRetiro"))
                                    {
                                        var jubilacion = new JubilacionPensionRetiroEntity();
                                        foreach (XmlAttribute xmlAttribute in accionesTitulosNode.Attributes)
                                        {
                                            var jodarName = xmlAttribute.Name;
                                            switch (jodarName)
                                            {
                                                case "TotalUnaExhibicion":
                                                    jubilacion.TotalUnaExhibicion = Convert.ToDecimal(xmlAttribute.Value);
                                                    break;
                                                case "TotalParcialidad":
                                                    jubilacion.TotalParcialidad = Convert.ToDecimal(xmlAttribute.Value);
                                                    break;
                                                case "MontoDiario":
                                                    jubilacion.MontoDiario = Convert.ToDecimal(xmlAttribute.Value);
                                                    break;
                                                case "IngresoAcumulable":
                                                    jubilacion.IngresoAcumulable = Convert.ToDecimal(xmlAttribute.Value);
                                                    break;
                                                case "IngresoNoAcumulable":
                                                    jubilacion.IngresoNoAcumulable = Convert.ToDecimal(xmlAttribute.Value);
                                                    break;
                                                default:
                                                    continue;
                                            }
                                        }
                                        // Each match replaces the previous
                                        // JubilacionPensionRetiro, so only the last one survives.
                                        n12ObjectEntity.Percepciones.JubilacionPensionRetiro = jubilacion;
                                    }
                                    #endregion

                                    #region Separacion Indemnizacion
                                    // Severance data follows the same rules as retirement data: it
                                    // is searched across the whole Nomina element, and the last
                                    // match is kept.
                                    foreach (XmlNode accionesTitulosNode in element.GetElementsByTagName("nomina12:SeparacionIndemnizacion"))
                                    {
                                        var separacionIndemnizacion = new SeparacionIndemnizacionEntity();
                                        foreach (XmlAttribute xmlAttribute in accionesTitulosNode.Attributes)
                                        {
                                            var jodarName = xmlAttribute.Name;
                                            switch (jodarName)
                                            {
                                                case "NumAñosServicio":
                                                    // NumAñosServicio is parsed with Convert.ToInt32, so
                                                    // a value with a decimal part throws.
                                                    separacionIndemnizacion.NumAñosServicio = Convert.ToInt32(xmlAttribute.Value);
                                                    break;
                                                case "TotalPagado":
                                                    separacionIndemnizacion.TotalPagado = Convert.ToDecimal(xmlAttribute.Value);
                                                    break;
                                                case "UltimoSueldoMensOrd":
                                                    separacionIndemnizacion.UltimoSueldoMensOrd = Convert.ToDecimal(xmlAttribute.Value);
                                                    break;
                                                case "IngresoAcumulable":
                                                    separacionIndemnizacion.IngresoAcumulable = Convert.ToDecimal(xmlAttribute.Value);
                                                    break;
                                                case "IngresoNoAcumulable":
                                                    separacionIndemnizacion.IngresoNoAcumulable = Convert.ToDecimal(xmlAttribute.Value);
                                                    break;
                                                default:
                                                    continue;
                                            }
                                        }
                                        n12ObjectEntity.Percepciones.SeparacionIndemnizacion = separacionIndemnizacion;
                                    }
                                    #endregion
                                }
                            }
                        }
                    }
                }
                else
                    n12ObjectEntity = null;
                #endregion
                #endregion
            }
            catch (Exception ex)
            {
                // Any exception, including the deductions error thrown above, is replaced by a
                // plain Exception. Its message is the original message, a line break and the
                // original stack trace; the original type and InnerException are not carried over.
                throw new Exception(ex.Message + "\r\n" + ex.StackTrace);
            }

            // Reached with null when NOMINA was absent or empty, and with the filled entity
            // otherwise.
            return n12ObjectEntity;
        }

        /// <summary>
        /// Returns the rows of childTableName that belong to parent. The parent table's child
        /// relations are checked in order, with a case-sensitive == on the child table name, and
        /// the first match decides.
        /// </summary>
        private static DataRow[] GetChildRowsOf(DataRow parent, string childTableName)
        {
            foreach (DataRelation relation in parent.Table.ChildRelations)
            {
                // GetChildRows filters through the relation's key columns, so when a relation
                // exists each OTRO_PAGO row gets only its own nested rows.
                if (relation.ChildTable.TableName == childTableName)
                    return parent.GetChildRows(relation);
            }
            // Fallback when no relation links the two tables: Select() with no filter returns
            // every row of the child table, regardless of parent. For example, with two OTRO_PAGO
            // rows, two subsidy rows and no relation, both payments get both rows back and keep
            // the second. Tables[childTableName] returns null for a missing table, which is why
            // callers check that the table exists first.
            return parent.Table.DataSet.Tables[childTableName].Select();
        }

        #endregion
    }
}
