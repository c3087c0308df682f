/*
 * Turns a payroll complement into a NominaEntity tree and supports related import steps.
 * BuildPayrollEntity first reads payroll totals, deductions, disabilities and other payments from
 * tables already present in a DataSet. It then walks the comprobante's complement XmlElements to
 * fill emitter, receiver and perceptions, re-reading the emitter and receiver fragments into
 * DataSets of their own. IsChildRowOf ties nested other-payment rows to their parent row through
 * DataSet relations. The remaining helpers swap a few codes for fixed replacements, give a month
 * as two digits, build an underscore-joined key string, and append a related-document row to a
 * DataSet from the uuid found in an XML string.
 */
using CFDlibSerializer.Entities.Cfd32;
using LORVAVEX.PROCNASA;
using System;
using System.Collections.Generic;
using System.Data;
using System.Xml;
using CFDLib.Entities.Complementos.Nomina12;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        /// <summary>
        /// Returns null when the DataSet has no rows in a 'Nomina' table. Otherwise it builds one
        /// NominaEntity from row 0 of 'Nomina', from the deduction, disability and other-payment
        /// tables, and from the 'nomina12:Nomina' elements in _comprobante.Complemento.Any. Any
        /// failure inside, including parse errors on bad numbers or dates, is rethrown as a plain
        /// Exception whose message carries the original message and stack trace text, so the
        /// original exception type is not kept. _comprobante and its Complemento must be non-null
        /// whenever the Nomina table has rows.
        /// </summary>
        private NominaEntity BuildPayrollEntity(DataSet ds, Comprobante _comprobante)
        {
            /*Los datos del complemento de nomina viene en otro nodo o ns del xml con esta estructura
            /nodo nomina
                /nodo Emisor
                    /nodo EntidadSNCF 
                /nodo Receptor
                    /nodo SubContratacion 
                /nodo Percepciones
                    /nodo JubilacionPensionRetiro
                    /nodo SeparacionIndemnizacion
             */
            try
            {
                // datosGlobales is the single result object. registroNomina below is only a second
                // reference to it, so fields set through either name land on the same entity.
                NominaEntity datosGlobales = new NominaEntity();
                // All three checks must pass before Rows[0] is read. If any fails, the method
                // returns null rather than an empty entity, and none of the complement XML is read
                // either.
                if (ds != null && ds.Tables.Contains("Nomina") && ds.Tables["Nomina"].Rows.Count > 0)
                {
                    NominaEntity registroNomina = datosGlobales;
                    // Each scalar is copied only when its column exists, because DataSet XML
                    // inference creates columns only for attributes that appeared. A missing
                    // column leaves the property at its default. Only row 0 is read, even if the
                    // table holds more rows.
                    if (ds.Tables["Nomina"].Columns.Contains("Version"))
                        registroNomina.Version = ds.Tables["Nomina"].Rows[0]["Version"].ToString();
                    if (ds.Tables["Nomina"].Columns.Contains("TipoNomina"))
                        registroNomina.TipoNomina = ds.Tables["Nomina"].Rows[0]["TipoNomina"].ToString();
                    // Numeric fields also skip DBNull, which inference stores for rows lacking
                    // that attribute. Convert.ToDecimal of a string uses the current culture, so a
                    // value such as 1234.50 parses as expected only where that culture's decimal
                    // separator is a dot.
                    if (ds.Tables["Nomina"].Columns.Contains("TotalPercepciones") && ds.Tables["Nomina"].Rows[0]["TotalPercepciones"] != DBNull.Value)
                        registroNomina.TotalPercepciones = Convert.ToDecimal(ds.Tables["Nomina"].Rows[0]["TotalPercepciones"].ToString());
                    if (ds.Tables["Nomina"].Columns.Contains("TotalDeducciones") && ds.Tables["Nomina"].Rows[0]["TotalDeducciones"] != DBNull.Value)
                        registroNomina.TotalDeducciones = Convert.ToDecimal(ds.Tables["Nomina"].Rows[0]["TotalDeducciones"].ToString());
                    if (ds.Tables["Nomina"].Columns.Contains("TotalOtrosPagos") && ds.Tables["Nomina"].Rows[0]["TotalOtrosPagos"] != DBNull.Value)
                        registroNomina.TotalOtrosPagos = Convert.ToDecimal(ds.Tables["Nomina"].Rows[0]["TotalOtrosPagos"].ToString());
                    if (ds.Tables["Nomina"].Columns.Contains("NumDiasPagados") && ds.Tables["Nomina"].Rows[0]["NumDiasPagados"] != DBNull.Value)
                        registroNomina.NumDiasPagados = Convert.ToDecimal(ds.Tables["Nomina"].Rows[0]["NumDiasPagados"].ToString());
                    // The date columns are checked for presence but not for DBNull. A DBNull
                    // becomes an empty string, DateTime.Parse rejects it, and the whole method
                    // ends in the wrapped exception.
                    if (ds.Tables["Nomina"].Columns.Contains("FechaInicialPago"))
                        registroNomina.FechaInicialPago = DateTime.Parse(ds.Tables["Nomina"].Rows[0]["FechaInicialPago"].ToString());
                    if (ds.Tables["Nomina"].Columns.Contains("FechaFinalPago"))
                        registroNomina.FechaFinalPago = DateTime.Parse(ds.Tables["Nomina"].Rows[0]["FechaFinalPago"].ToString());
                    if (ds.Tables["Nomina"].Columns.Contains("FechaPago"))
                        registroNomina.FechaPago = DateTime.Parse(ds.Tables["Nomina"].Rows[0]["FechaPago"].ToString()); 
                    
                    // Deductions are optional. Once the summary table has rows, though, the detail
                    // table 'NominaDeducciondeduccion' must also have rows, or the method throws
                    // below.
                    if (ds.Tables.Contains("NominaDeducciones") && ds.Tables["NominaDeducciones"].Rows.Count > 0)
                    {
                        registroNomina.Deducciones = new DeduccionesEntity();
                        if (ds.Tables["NominaDeducciones"].Columns.Contains("TotalImpuestosRetenidos") && ds.Tables["NominaDeducciones"].Rows[0]["TotalImpuestosRetenidos"] != DBNull.Value)
                            registroNomina.Deducciones.TotalImpuestosRetenidos = Convert.ToDecimal(ds.Tables["NominaDeducciones"].Rows[0]["TotalImpuestosRetenidos"].ToString());
                        if (ds.Tables["NominaDeducciones"].Columns.Contains("TotalOtrasDeducciones") && ds.Tables["NominaDeducciones"].Rows[0]["TotalOtrasDeducciones"] != DBNull.Value)
                            registroNomina.Deducciones.TotalOtrasDeducciones = Convert.ToDecimal(ds.Tables["NominaDeducciones"].Rows[0]["TotalOtrasDeducciones"].ToString());
                        // Every detail row goes into one list regardless of which summary row it
                        // belongs to. No relation is consulted here, unlike the other-payment
                        // children.
                        if (ds.Tables.Contains("NominaDeducciondeduccion") && ds.Tables["NominaDeducciondeduccion"].Rows.Count > 0)
                        {
                            registroNomina.Deducciones.Deducciones = new List<DeduccionEntity>();
                            foreach (DataRow dr0 in ds.Tables["NominaDeducciondeduccion"].Rows)
                            {
                                DeduccionEntity _deduccion = new DeduccionEntity();
                                // Text fields copy a DBNull value as an empty string, since that
                                // is what DBNull gives through ToString.
                                if (ds.Tables["NominaDeducciondeduccion"].Columns.Contains("Clave"))
                                    _deduccion.Clave = dr0["Clave"].ToString();
                                if (ds.Tables["NominaDeducciondeduccion"].Columns.Contains("Concepto"))
                                    _deduccion.Concepto = dr0["Concepto"].ToString();
                                if (ds.Tables["NominaDeducciondeduccion"].Columns.Contains("Importe") && dr0["Importe"] != DBNull.Value)
                                    _deduccion.Importe = Convert.ToDecimal(dr0["Importe"].ToString());
                                if (ds.Tables["NominaDeducciondeduccion"].Columns.Contains("TipoDeduccion"))
                                    _deduccion.TipoDeduccion = dr0["TipoDeduccion"].ToString();
                                registroNomina.Deducciones.Deducciones.Add(_deduccion);
                            }
                        }
                        else
                            throw new Exception("El tag de deducciones (Nomina:Deducciones:Deduccion) no existe en el dataset...");
                    }
                    // Entry requires both the 'NominaIncapacidad' and 'NominaIncapacidades' tables
                    // to exist, and the rows read come from 'NominaIncapacidades' only.
                    if (ds.Tables.Contains("NominaIncapacidad") && ds.Tables.Contains("NominaIncapacidades") && ds.Tables["NominaIncapacidades"].Rows.Count > 0)
                    {
                        registroNomina.Incapacidades = new List<IncapacidadEntity>();
                        foreach (DataRow dr1 in ds.Tables["NominaIncapacidades"].Rows)
                        {
                            IncapacidadEntity _incapacidad = new IncapacidadEntity();
                            if (ds.Tables["NominaIncapacidades"].Columns.Contains("ImporteMonetario") && dr1["ImporteMonetario"] != DBNull.Value)
                                _incapacidad.ImporteMonetario = Convert.ToDecimal(dr1["ImporteMonetario"].ToString());
                            // DiasIncapacidad is trimmed before Convert.ToInt32, so a value like '
                            // 3 ' becomes 3. A decimal text such as '3.0' throws a
                            // FormatException.
                            if (ds.Tables["NominaIncapacidades"].Columns.Contains("DiasIncapacidad") && dr1["DiasIncapacidad"] != DBNull.Value)
                                _incapacidad.DiasIncapacidad = Convert.ToInt32(dr1["DiasIncapacidad"].ToString().Trim());
                            if (ds.Tables["NominaIncapacidades"].Columns.Contains("TipoIncapacidad"))
                                _incapacidad.TipoIncapacidad = dr1["TipoIncapacidad"].ToString();
                            registroNomina.Incapacidades.Add(_incapacidad);
                        }
                    }
                    // As with disabilities, two tables must exist, and the rows come from
                    // 'OtroPago'. Each other-payment row may own a SubsidioAlEmpleo row and a
                    // CompensacionSaldosAFavor row, matched through IsChildRowOf.
                    if (ds.Tables.Contains("NominaOtroPago") && ds.Tables.Contains("OtroPago") && ds.Tables["OtroPago"].Rows.Count > 0)
                    {
                        registroNomina.OtrosPagos = new List<OtroPagoEntity>();
                        foreach (DataRow dr2 in ds.Tables["OtroPago"].Rows)
                        {
                            OtroPagoEntity _otroPago = new OtroPagoEntity();
                            if (ds.Tables["OtroPago"].Columns.Contains("TipoOtroPago"))
                                _otroPago.TipoOtroPago = dr2["TipoOtroPago"].ToString();
                            if (ds.Tables["OtroPago"].Columns.Contains("Clave"))
                                _otroPago.Clave = dr2["Clave"].ToString();
                            if (ds.Tables["OtroPago"].Columns.Contains("Concepto"))
                                _otroPago.Concepto = dr2["Concepto"].ToString();
                            if (ds.Tables["OtroPago"].Columns.Contains("Importe") && dr2["Importe"] != DBNull.Value)
                                _otroPago.Importe = Convert.ToDecimal(dr2["Importe"].ToString());
                            // The child table is scanned in full for every OtroPago row, and
                            // IsChildRowOf filters out rows of other parents. With no relation
                            // between the tables, every row counts as a child, so each payment
                            // ends up with the subsidy of the last row.
                            if (ds.Tables.Contains("SubsidioAlEmpleo"))
                            {
                                foreach (DataRow dr3 in ds.Tables["SubsidioAlEmpleo"].Rows)
                                {
                                    if (!IsChildRowOf(dr3, dr2))
                                        continue;
                                    SubsidioAlEmpleoEntity _subsidio = new SubsidioAlEmpleoEntity();
                                    if (ds.Tables["SubsidioAlEmpleo"].Columns.Contains("SubsidioCausado") && dr3["SubsidioCausado"] != DBNull.Value)
                                        _subsidio.SubsidioCausado = Convert.ToDecimal(dr3["SubsidioCausado"].ToString());
                                    // If several child rows match, each assignment replaces the
                                    // previous one, so the last matching row wins. With no match,
                                    // SubsidioAlEmpleo is left unset.
                                    _otroPago.SubsidioAlEmpleo = _subsidio;
                                }
                            }
                            // Same matching as the subsidy block: the last child row linked to dr2
                            // becomes the payment's CompensacionSaldosAFavor.
                            if (ds.Tables.Contains("CompensacionSaldosAFavor"))
                            {
                                foreach (DataRow dr4 in ds.Tables["CompensacionSaldosAFavor"].Rows)
                                {
                                    if (!IsChildRowOf(dr4, dr2))
                                        continue;
                                    CompensacionSaldosAFavorEntity _compensacion = new CompensacionSaldosAFavorEntity();
                                    if (ds.Tables["CompensacionSaldosAFavor"].Columns.Contains("SaldoAFavor") && dr4["SaldoAFavor"] != DBNull.Value)
                                        _compensacion.SaldoAFavor = Convert.ToDecimal(dr4["SaldoAFavor"].ToString());
                                    // The column name contains 'ñ', so it must match the inferred
                                    // column exactly, including that character.
                                    if (ds.Tables["CompensacionSaldosAFavor"].Columns.Contains("Año") && dr4["Año"] != DBNull.Value)
                                        _compensacion.Año = Convert.ToInt32(dr4["Año"].ToString());
                                    if (ds.Tables["CompensacionSaldosAFavor"].Columns.Contains("RemanenteSalFav") && dr4["RemanenteSalFav"] != DBNull.Value)
                                        _compensacion.RemanenteSalFav = Convert.ToDecimal(dr4["RemanenteSalFav"].ToString());
                                    _otroPago.CompensacionSaldosAFavor = _compensacion;
                                }
                            }
                            // The payment is added only after both child lookups, so each list
                            // entry already carries its nested objects.
                            registroNomina.OtrosPagos.Add(_otroPago);
                        }
                    }
                    // Any holds the complement's raw XmlElements. Complemento itself must be
                    // non-null, or this access throws inside the try.
                    if (_comprobante.Complemento.Any != null && _comprobante.Complemento.Any.Count > 0)
                    {
                        //Buscar los atributos de Nomina en los nodos hijos como si fueran tablas
                        foreach (XmlElement element in _comprobante.Complemento.Any)
                        {
                            // Name is the qualified name, so only elements written with the
                            // 'nomina12' prefix match, and the same node under another prefix is
                            // skipped. Each match overwrites whichever of Emisor, Receptor and
                            // Percepciones it contains, so with several Nomina elements the last
                            // one holding a given child wins.
                            if (element.Name == "nomina12:Nomina")
                            {
                                // GetElementsByTagName searches all descendants by qualified name,
                                // and only the first Emisor found is read.
                                if (element.GetElementsByTagName("nomina12:Emisor").Count > 0)
                                {
                                    datosGlobales.Emisor = new EmisorEntity();
                                    // The Emisor element's OuterXml is parsed as a fragment into a
                                    // fresh DataSet. ReadXml then infers a table for Emisor, whose
                                    // attributes become columns, and a further table for each
                                    // nested child such as EntidadSNCF.
                                    XmlTextReader xmlEmisor = new XmlTextReader(element.GetElementsByTagName("nomina12:Emisor").Item(0).OuterXml, XmlNodeType.Element, null);
                                    DataSet dsEmisor = new DataSet();
                                    dsEmisor.ReadXml(xmlEmisor);
                                    // Tables[0] is taken to be the Emisor table. If it holds
                                    // several rows, later rows overwrite earlier values.
                                    if (dsEmisor.Tables.Count > 0)
                                    {
                                        DataTable dtEmisor = new DataTable();
                                        dtEmisor = dsEmisor.Tables[0];
                                        foreach (DataRow _registro in dtEmisor.Rows)
                                        {
                                            if (dtEmisor.Columns.Contains("RfcPatronOrigen"))
                                                datosGlobales.Emisor.RfcPatronOrigen = _registro["RfcPatronOrigen"].ToString();
                                            if (dtEmisor.Columns.Contains("Curp"))
                                                datosGlobales.Emisor.Curp = _registro["Curp"].ToString();
                                            if (dtEmisor.Columns.Contains("RegistroPatronal"))
                                                datosGlobales.Emisor.RegistroPatronal = _registro["RegistroPatronal"].ToString();
                                        }
                                    }
                                    if (dsEmisor.Tables.Contains("EntidadSNCF"))
                                    {
                                        // This empty entity is replaced on each row below, so the
                                        // last EntidadSNCF row wins. With no rows, the empty
                                        // entity stays.
                                        datosGlobales.Emisor.EntidadSNCF = new EntidadSNCFEntity();
                                        foreach (DataRow dr5 in dsEmisor.Tables["EntidadSNCF"].Rows)
                                        {
                                            EntidadSNCFEntity _entidadSNCF = new EntidadSNCFEntity();
                                            if (dsEmisor.Tables["EntidadSNCF"].Columns.Contains("OrigenRecurso"))
                                                _entidadSNCF.OrigenRecurso = dr5["OrigenRecurso"].ToString();
                                            if (dsEmisor.Tables["EntidadSNCF"].Columns.Contains("MontoRecursoPropio") && dr5["MontoRecursoPropio"] != DBNull.Value)
                                                _entidadSNCF.MontoRecursoPropio = Convert.ToDecimal(dr5["MontoRecursoPropio"].ToString());
                                            datosGlobales.Emisor.EntidadSNCF = _entidadSNCF;
                                        }
                                    }
                                }//GetElementsByTagName
                                // Receptor is rebuilt from the first nomina12:Receptor descendant.
                                // A Nomina element without one leaves any Receptor set by an
                                // earlier element in place.
                                if (element.GetElementsByTagName("nomina12:Receptor").Count > 0)
                                {
                                    datosGlobales.Receptor = new ReceptorEntity();
                                    // Same fragment-to-DataSet parsing as for Emisor, with
                                    // SubContratacion expected as a nested table.
                                    XmlTextReader xmlReceptor = new XmlTextReader(element.GetElementsByTagName("nomina12:Receptor").Item(0).OuterXml, XmlNodeType.Element, null);
                                    DataSet dsReceptor = new DataSet();
                                    dsReceptor.ReadXml(xmlReceptor);
                                    DataTable dtReceptor = new DataTable();
                                    // ReadXml must infer at least one table here, or Tables[0]
                                    // throws and the method ends in the wrapped exception.
                                    dtReceptor = dsReceptor.Tables[0];
                                    foreach (DataRow _registro in dtReceptor.Rows)
                                    {
                                        if (dtReceptor.Columns.Contains("ClaveEntFed"))
                                            datosGlobales.Receptor.ClaveEntFed = _registro["ClaveEntFed"].ToString();
                                        if (dtReceptor.Columns.Contains("SalarioDiarioIntegrado") && _registro["SalarioDiarioIntegrado"] != DBNull.Value)
                                            datosGlobales.Receptor.SalarioDiarioIntegrado = Convert.ToDecimal(_registro["SalarioDiarioIntegrado"].ToString());
                                        if (dtReceptor.Columns.Contains("SalarioBaseCotApor") && _registro["SalarioBaseCotApor"] != DBNull.Value)
                                            datosGlobales.Receptor.SalarioBaseCotApor = Convert.ToDecimal(_registro["SalarioBaseCotApor"].ToString());
                                        if (dtReceptor.Columns.Contains("Banco"))
                                            datosGlobales.Receptor.Banco = _registro["Banco"].ToString();
                                        if (dtReceptor.Columns.Contains("PeriodicidadPago"))
                                            datosGlobales.Receptor.PeriodicidadPago = _registro["PeriodicidadPago"].ToString();
                                        if (dtReceptor.Columns.Contains("RiesgoPuesto"))
                                            datosGlobales.Receptor.RiesgoPuesto = _registro["RiesgoPuesto"].ToString();
                                        if (dtReceptor.Columns.Contains("Puesto"))
                                            datosGlobales.Receptor.Puesto = _registro["Puesto"].ToString();
                                        if (dtReceptor.Columns.Contains("Departamento"))
                                            datosGlobales.Receptor.Departamento = _registro["Departamento"].ToString();
                                        if (dtReceptor.Columns.Contains("NumEmpleado"))
                                            datosGlobales.Receptor.NumEmpleado = _registro["NumEmpleado"].ToString();
                                        if (dtReceptor.Columns.Contains("TipoRegimen"))
                                            datosGlobales.Receptor.TipoRegimen = _registro["TipoRegimen"].ToString();
                                        if (dtReceptor.Columns.Contains("TipoJornada"))
                                            datosGlobales.Receptor.TipoJornada = _registro["TipoJornada"].ToString();
                                        if (dtReceptor.Columns.Contains("Sindicalizado"))
                                            datosGlobales.Receptor.Sindicalizado = _registro["Sindicalizado"].ToString();
                                        if (dtReceptor.Columns.Contains("TipoContrato"))
                                            datosGlobales.Receptor.TipoContrato = _registro["TipoContrato"].ToString();
                                        // The column name contains 'ü' and must match the
                                        // attribute name exactly.
                                        if (dtReceptor.Columns.Contains("Antigüedad"))
                                            datosGlobales.Receptor.Antigüedad = _registro["Antigüedad"].ToString();
                                        // As with the payroll dates, a DBNull here reaches
                                        // DateTime.Parse as an empty string and throws.
                                        if (dtReceptor.Columns.Contains("FechaInicioRelLaboral"))
                                            datosGlobales.Receptor.FechaInicioRelLaboral = DateTime.Parse(_registro["FechaInicioRelLaboral"].ToString());
                                        if (dtReceptor.Columns.Contains("NumSeguridadSocial"))
                                            datosGlobales.Receptor.NumSeguridadSocial = _registro["NumSeguridadSocial"].ToString();
                                        if (dtReceptor.Columns.Contains("Curp"))
                                            datosGlobales.Receptor.Curp = _registro["Curp"].ToString();
                                        if (dtReceptor.Columns.Contains("CuentaBancaria"))
                                            datosGlobales.Receptor.CuentaBancaria = _registro["CuentaBancaria"].ToString();
                                    }
                                    // Each SubContratacion row is kept, giving a list, whereas the
                                    // single-valued children elsewhere keep only their last row.
                                    if (dsReceptor.Tables.Contains("SubContratacion"))
                                    {
                                        datosGlobales.Receptor.SubContrataciones = new List<SubContratacionEntity>();
                                        foreach (DataRow dr6 in dsReceptor.Tables["SubContratacion"].Rows)
                                        {
                                            SubContratacionEntity _subcontratacion = new SubContratacionEntity();
                                            if (dsReceptor.Tables["SubContratacion"].Columns.Contains("RfcLabora"))
                                                _subcontratacion.RfcLabora = dr6["RfcLabora"].ToString();
                                            if (dsReceptor.Tables["SubContratacion"].Columns.Contains("PorcentajeTiempo") && dr6["PorcentajeTiempo"] != DBNull.Value)
                                                _subcontratacion.PorcentajeTiempo = Convert.ToDecimal(dr6["PorcentajeTiempo"].ToString());
                                            datosGlobales.Receptor.SubContrataciones.Add(_subcontratacion);
                                        }
                                    }
                                }//GetElementsByTagName
                                // Percepciones is read straight from the XML nodes rather than
                                // through a DataSet. The attributes of the first Percepciones
                                // element fill the totals, and attribute names not listed in the
                                // switch are ignored.
                                if (element.GetElementsByTagName("nomina12:Percepciones").Count > 0)
                                {
                                    datosGlobales.Percepciones = new PercepcionesEntity();
                                    foreach (XmlAttribute attr in element.GetElementsByTagName("nomina12:Percepciones").Item(0).Attributes) //One node
                                    {
                                        switch (attr.Name)
                                        {
                                            case "TotalExento":
                                                // Convert.ToDecimal(string) uses the current culture
                                                // here too, and an empty attribute value throws.
                                                datosGlobales.Percepciones.TotalExento = Convert.ToDecimal(attr.Value);
                                                break;
                                            case "TotalGravado":
                                                datosGlobales.Percepciones.TotalGravado = Convert.ToDecimal(attr.Value);
                                                break;
                                            case "TotalSueldos":
                                                datosGlobales.Percepciones.TotalSueldos = Convert.ToDecimal(attr.Value);
                                                break;
                                        }
                                    }
                                    // The list is created even when no Percepcion node exists, so
                                    // callers get an empty list rather than null.
                                    datosGlobales.Percepciones.Percepciones = new List<PercepcionEntity>(); //Multiple nodes
                                    // This search covers all descendants of the Nomina element.
                                    // Because the name is compared whole, 'nomina12:Percepcion'
                                    // does not match 'nomina12:Percepciones'.
                                    foreach (XmlNode node in element.GetElementsByTagName("nomina12:Percepcion")) //Multiple nodes
                                    {
                                        PercepcionEntity _percepcion = new PercepcionEntity();
                                        foreach (XmlAttribute attr in node.Attributes)
                                        {
                                            switch (attr.Name)
                                            {
                                                case "Clave":
                                                    _percepcion.Clave = attr.Value;
                                                    break;
                                                case "Concepto":
                                                    _percepcion.Concepto = attr.Value;
                                                    break;
                                                case "ImporteExento":
                                                    _percepcion.ImporteExento = Convert.ToDecimal(attr.Value);
                                                    break;
                                                case "ImporteGravado":
                                                    _percepcion.ImporteGravado = Convert.ToDecimal(attr.Value);
                                                    break;
                                                case "TipoPercepcion":
                                                    _percepcion.TipoPercepcion = attr.Value;
                                                    break;
                                            }
                                        }
                                        // Only direct children named 'nomina12:HorasExtra' are
                                        // collected. HorasExtra is always assigned, and is empty
                                        // when the percepción has none.
                                        List<HorasExtraEntity> horasExtras = new List<HorasExtraEntity>();
                                        foreach (XmlNode horasExtra in node.ChildNodes)
                                        {
                                            if (horasExtra.Name.ToString() == "nomina12:HorasExtra")
                                            {
                                                HorasExtraEntity extrasdt = new HorasExtraEntity();

                                                foreach (XmlAttribute attr in horasExtra.Attributes)
                                                {
                                                    switch (attr.Name)
                                                    {
                                                        case "TipoHoras":
                                                            extrasdt.TipoHoras = attr.Value;
                                                            break;
                                                        case "Dias":
                                                            // Dias and HorasExtra go through Convert.ToInt32, so
                                                            // a value such as '2.5' throws while '2' becomes 2.
                                                            extrasdt.Dias = Convert.ToInt32(attr.Value);
                                                            break;
                                                        case "HorasExtra":
                                                            extrasdt.HorasExtra = Convert.ToInt32(attr.Value);
                                                            break;
                                                        case "ImportePagado":
                                                            extrasdt.ImportePagado = Convert.ToDecimal(attr.Value);
                                                            break;
                                                    }
                                                }

                                                horasExtras.Add(extrasdt);
                                            }

                                        }
                                        _percepcion.HorasExtra = horasExtras;

                                        // A second pass over the same children picks up
                                        // AccionesOTitulos. If more than one exists, the last one
                                        // is kept.
                                        foreach (XmlNode accionTitulo in node.ChildNodes)
                                        {
                                            if (accionTitulo.Name.ToString() == "nomina12:AccionesOTitulos")
                                            {
                                                // Attributes other than the two listed are ignored,
                                                // so a node with neither still yields an entity with
                                                // default amounts.
                                                AccionesOTitulosEntity titulos = new AccionesOTitulosEntity();

                                                foreach (XmlAttribute attr in accionTitulo.Attributes)
                                                {
                                                    switch (attr.Name)
                                                    {
                                                        case "ValorMercado":
                                                            titulos.ValorMercado = Convert.ToDecimal(attr.Value);
                                                            break;
                                                        case "PrecioAlOtorgarse":
                                                            titulos.PrecioAlOtorgarse = Convert.ToDecimal(attr.Value);
                                                            break;

                                                    }
                                                }
                                                _percepcion.AccionesOTitulos = titulos;
                                            }
                                        }
                                        datosGlobales.Percepciones.Percepciones.Add(_percepcion);
                                    }
                                    // Each match replaces JubilacionPensionRetiro, so with several
                                    // such nodes only the last one's values remain. With none, the
                                    // property is left unset.
                                    foreach (XmlNode node in element.GetElementsByTagName("nomina12:JubilacionPensionRetiro")) //Multiple nodes
                                    {
                                        JubilacionPensionRetiroEntity _jubilacion = new JubilacionPensionRetiroEntity();
                                        foreach (XmlAttribute attr in node.Attributes) //One node
                                        {
                                            switch (attr.Name)
                                            {
                                                case "TotalUnaExhibicion":
                                                    _jubilacion.TotalUnaExhibicion = Convert.ToDecimal(attr.Value);
                                                    break;
                                                case "TotalParcialidad":
                                                    _jubilacion.TotalParcialidad = Convert.ToDecimal(attr.Value);
                                                    break;
                                                case "MontoDiario":
                                                    _jubilacion.MontoDiario = Convert.ToDecimal(attr.Value);
                                                    break;
                                                case "IngresoAcumulable":
                                                    _jubilacion.IngresoAcumulable = Convert.ToDecimal(attr.Value);
                                                    break;
                                                case "IngresoNoAcumulable":
                                                    _jubilacion.IngresoNoAcumulable = Convert.ToDecimal(attr.Value);
                                                    break;
                                            }
                                        }
                                        datosGlobales.Percepciones.JubilacionPensionRetiro = _jubilacion;
                                    }
                                    // Same replace-on-each-match handling as
                                    // JubilacionPensionRetiro, and NumAñosServicio is parsed as an
                                    // integer.
                                    foreach (XmlNode node in element.GetElementsByTagName("nomina12:SeparacionIndemnizacion")) //Multiple nodes
                                    {
                                        SeparacionIndemnizacionEntity _separacion = new SeparacionIndemnizacionEntity();
                                        foreach (XmlAttribute attr in node.Attributes) //One node
                                        {
                                            switch (attr.Name)
                                            {
                                                case "NumAñosServicio":
                                                    _separacion.NumAñosServicio = Convert.ToInt32(attr.Value);
                                                    break;
                                                case "TotalPagado":
                                                    _separacion.TotalPagado = Convert.ToDecimal(attr.Value);
                                                    break;
                                                case "UltimoSueldoMensOrd":
                                                    _separacion.UltimoSueldoMensOrd = Convert.ToDecimal(attr.Value);
                                                    break;
                                                case "IngresoAcumulable":
                                                    _separacion.IngresoAcumulable = Convert.ToDecimal(attr.Value);
                                                    break;
                                                case "IngresoNoAcumulable":
                                                    _separacion.IngresoNoAcumulable = Convert.ToDecimal(attr.Value);
                                                    break;
                                            }
                                        }
                                        datosGlobales.Percepciones.SeparacionIndemnizacion = _separacion;
                                    }
                                }//GetElementsByTagName
                            }
                        }
                    }
                    // Returned even when no complement element matched. In that case only the
                    // fields taken from the DataSet are set.
                    return datosGlobales;
                }
                else
                    return null;
            }
            catch (Exception ex)
            {
                // Folding the stack trace into the message keeps the location of the failure,
                // since the new exception has no InnerException.
                throw new Exception(ex.Message + "\n\nTraza: " + ex.StackTrace);
            }
        }

        /// <summary>
        /// Finds the first relation on child's table whose parent table is parent's table, and
        /// reports whether child's parent row through it is that very parent. GetParentRow returns
        /// the related row, and == compares references, so a match means the same DataRow object.
        /// When no such relation exists the method returns true, so every row counts as a child of
        /// any parent.
        /// </summary>
        private static bool IsChildRowOf(DataRow child, DataRow parent)
        {
            foreach (DataRelation rel in child.Table.ParentRelations)
            {
                if (rel.ParentTable == parent.Table)
                    return child.GetParentRow(rel) == parent;
            }
            return true;
        }

        /// <summary>
        /// Upper-cases the code so the comparison ignores case, and returns a fixed replacement for
        /// five codes, with 'MM' and 'NAR' both giving 'A47'. Any other code comes back
        /// lower-cased, so 'cs' gives 'H87' while 'Pza' gives 'pza'. A null clave throws on
        /// ToUpper.
        /// </summary>
        private string NormalizeCode(string clave)
        {
            string x = clave.ToUpper();
            switch (x)
            {
                case "W4":
                    return "K06";
                case "CS":
                    return "H87";
                case "MM":
                    return "A47";
                case "KM":
                    return "KMT";
                case "NAR":
                    return "A47";
                default:
                    return clave.ToLower();
            }
        }

        /// <summary>
        /// Returns the month as a two-digit string, so month 3 gives '03'. DateTime.Month is always
        /// 1 through 12, so one of the cases always returns.
        /// </summary>
        private string GetSpanishMonthName(DateTime fecha)
        {
            switch (fecha.Month)
            {
                case 01:
                    return "01";
                case 02:
                    return "02";
                case 03:
                    return "03";
                case 04:
                    return "04";
                case 05:
                    return "05";
                case 06:
                    return "06";
                case 07:
                    return "07";
                case 08:
                    return "08";
                case 09:
                    return "09";
                case 10:
                    return "10";
                case 11:
                    return "11";
                case 12:
                    return "12";
            }
            return null;
        }

        /// <summary>
        /// Builds an underscore-joined key from Prefijo, consecutivo, both dates, then TipoRegistro
        /// and Serie, with no separator between those last two. For Prefijo 'P', consecutivo '7',
        /// TipoRegistro '{DoctoTrasladoInsumo}X' and Serie 'A-1', the key ends in '_XA1'.
        /// </summary>
        private string FormatStampText(string Prefijo, string consecutivo, DateTime fecha_inicial, DateTime fecha_final, string Serie, string TipoRegistro)
        {
            try
            {
                // Hyphens are stripped from Serie, and a null or empty Serie becomes an empty
                // string, so the format never prints a null part.
                if (!string.IsNullOrEmpty(Serie))
                    Serie = Serie.ToString().Replace("-", string.Empty);
                else
                    Serie = string.Empty;

                // The 'y-M-d' custom format writes the year as 0 to 99 without a leading zero, and
                // the month and day without leading zeros, so the date parts vary in length.
                // TipoRegistro must be non-null, or Replace throws.
                string clave_grabar = string.Format("{0}_{1}_{2}_{3}_{4}{5}",
                                                        /*0*/Prefijo,
                                                        /*1*/consecutivo,
                                                        /*2*/fecha_inicial.ToString("y-M-d"),
                                                        /*3*/fecha_final.ToString("y-M-d"),
                                                        /*4*/TipoRegistro.Replace("{DoctoTrasladoInsumo}", string.Empty),
                                                        /*5*/Serie
                );
                return clave_grabar;
            }
            catch (Exception ex)
            {
                // The rethrown exception carries only the message; the original's type and stack
                // trace are not kept.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Parses Cfdi, finds the first non-blank 'uuid' element, and appends one row for it to
        /// 'smProcCfdiConceptoImpuestoDoctoRelacionado'. Both that table and
        /// 'SmProcCfdConceptoImpuesto' must exist in ds, and the latter must hold at least one row,
        /// from whose last row TipoRelacion is copied.
        /// </summary>
        private void AppendRecordFromXml(DataSet ds, string Cfdi)
        {
            XmlDocument doc = new XmlDocument();
            try
            {
                // A parse failure is swallowed. doc then has no DocumentElement, so the check
                // below makes the method return without adding a row.
                doc.LoadXml(Cfdi);
            }
            catch (Exception)
            {
            }
            if (doc != null && doc.DocumentElement != null)
            {
                string _uuid = string.Empty;
                // GetElementsByTagName matches the exact name 'uuid', case-sensitively, anywhere
                // in the document. The loop stops at the first element with non-blank text.
                foreach (var nodoUUID in doc.GetElementsByTagName("uuid"))
                {
                    _uuid = ((XmlNode)nodoUUID).InnerText;
                    if (!string.IsNullOrWhiteSpace(_uuid))
                        break;
                }
                if (!string.IsNullOrWhiteSpace(_uuid))
                {
                    // The counts are taken before the new row is added, so with 4 existing rows
                    // the new row gets 5 for both TB_Registro_Id and TB_Categoria_Id.
                    int rowCountDocRel = ds.Tables["smProcCfdiConceptoImpuestoDoctoRelacionado"].Rows.Count;
                    int rowCountImpto = ds.Tables["SmProcCfdConceptoImpuesto"].Rows.Count;
                    DataRow dr = ds.Tables["smProcCfdiConceptoImpuestoDoctoRelacionado"].NewRow();
                    dr["TB_Registro_Id"] = rowCountDocRel + 1;
                    dr["TB_Registro_Referencia"] = DBNull.Value;
                    dr["TB_Categoria_Id"] = rowCountDocRel + 1;
                    // Audit columns: the creation time comes from the local clock, and the user
                    // from GLOBAL.gUsuario.Login.
                    dr["TB_Fecha"] = DateTime.Now;
                    dr["TB_Modificado"] = DBNull.Value;
                    dr["TB_Usuario"] = GLOBAL.gUsuario.Login;
                    dr["TB_Deshabilitado"] = DBNull.Value;
                    dr["TB_Borrado"] = DBNull.Value;
                    dr["TB_Bloqueado"] = 0;
                    dr["TB_ElementoBase"] = 0;
                    dr["TB_SincroDel"] = 1;
                    dr["uuid"] = _uuid;
                    // TipoRelacion comes from the last row of 'SmProcCfdConceptoImpuesto', so this
                    // call must follow whatever added that row. With an empty table, rowCountImpto
                    // - 1 is -1 and the index throws.
                    dr["TipoRelacion"] = ds.Tables["SmProcCfdConceptoImpuesto"].Rows[rowCountImpto - 1]["TipoRelacion"].ToString();
                    // NewRow only creates a detached row with the table's schema; this Add is what
                    // places it in the table.
                    dr.Table.Rows.Add(dr);
                }
            }
        }
    }
}
