/*
 * Turns the Nomina 1.2 payroll complement of an already-deserialized Comprobante into NominaEntity
 * objects by walking the raw XmlElement nodes held in Complemento.Any. For each element whose
 * qualified name is nomina12:Nomina, it reads that node's attributes into a NominaEntity. It then
 * searches the node's descendants by tag name for Emisor, Receptor, Percepciones, Deducciones,
 * OtrosPagos and Incapacidades, building each section's entity and its nested children in the same
 * way. Attribute names are matched case-insensitively and unknown ones are ignored, while numeric
 * and date attributes go through Convert and can throw. Any failure is rethrown as a plain
 * Exception whose message carries the original stack trace.
 */
using System;
using System.Collections.Generic;
using System.Xml;

using CFDlibSerializer.Entities.Cfd32;
using CFDLib.Entities.Complementos.Nomina12;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    #region CLS_LoaderDataSet
    public partial class CLS_LoaderDataSet
    {
        #region private List<NominaEntity> ParseNominaEntities(string xmlComprobante, Comprobante comprobante)
        // Nomina 1.2
        private List<NominaEntity> ParseNominaEntities(string xmlComprobante, Comprobante comprobante)
        {
            // The method has three outcomes: null when there are no complement nodes at all, an
            // empty list when nodes exist but none is nomina12:Nomina, and otherwise one entity
            // per Nomina node in document order. Callers have to handle both the null and the
            // empty result.
            try
            {
                // The list is built before the checks below but is dropped when they return null,
                // so the empty-list result is reachable only when Any has items.
                List<NominaEntity> listaNomina = new List<NominaEntity>();
                // A complement with zero nodes takes the same null path as a missing list, so
                // Any.Count == 0 returns null rather than an empty list.
                if (comprobante.Complemento.Any == null)
                    return null;
                else if (comprobante.Complemento.Any.Count == 0)
                    return null;
                // Each item in Any goes through the foreach cast to XmlElement, and any element
                // not named nomina12:Nomina is skipped by the name test below.
                foreach (System.Xml.XmlElement nomina in comprobante.Complemento.Any)
                {
                    // This compares the qualified name with the prefix included, so a Nomina node
                    // written with another namespace prefix is not recognized even if its
                    // namespace URI matches. Every descendant search below uses the same nomina12
                    // prefix.
                    if (nomina.Name == "nomina12:Nomina")
                    {
                        #region Nodo Nomina
                        // Properties with no matching attribute keep whatever defaults
                        // NominaEntity gives them, and nothing here checks that required
                        // attributes were present.
                        NominaEntity nominaEntity = new NominaEntity();
                        // Every node in this method is read the same way: loop over its
                        // attributes, lowercase the name, switch to the matching property and
                        // ignore the rest. For example, TotalPercepciones="1500.00" lowercases to
                        // "totalpercepciones" and is stored as 1500.00m where the decimal
                        // separator is a period.
                        foreach (System.Xml.XmlAttribute attributeNomina in nomina.Attributes)
                        {
                            // Lowercasing makes TIPONOMINA and TipoNomina land on the same case.
                            // Namespace declarations such as xmlns:nomina12 also appear in
                            // Attributes; they match no label and fall to default.
                            switch (attributeNomina.Name.ToLower())
                            {
                                case "version":
                                    nominaEntity.Version = attributeNomina.Value;
                                    break;
                                case "tiponomina":
                                    nominaEntity.TipoNomina = attributeNomina.Value;
                                    break;
                                case "totalpercepciones":
                                    // Convert.ToDecimal parses with the current thread culture and
                                    // throws FormatException on text it cannot read, such as an
                                    // empty value. That exception ends the whole parse through the
                                    // catch at the bottom.
                                    nominaEntity.TotalPercepciones = Convert.ToDecimal(attributeNomina.Value);
                                    break;
                                case "totaldeducciones":
                                    nominaEntity.TotalDeducciones = Convert.ToDecimal(attributeNomina.Value);
                                    break;
                                case "totalotrospagos":
                                    nominaEntity.TotalOtrosPagos = Convert.ToDecimal(attributeNomina.Value);
                                    break;
                                case "numdiaspagados":
                                    nominaEntity.NumDiasPagados = Convert.ToDecimal(attributeNomina.Value);
                                    break;
                                case "fechainicialpago":
                                    // Convert.ToDateTime also follows the current culture. A
                                    // date-only value such as 2000-01-31 parses to midnight of
                                    // that day with DateTimeKind.Unspecified.
                                    nominaEntity.FechaInicialPago = Convert.ToDateTime(attributeNomina.Value);
                                    break;
                                case "fechafinalpago":
                                    nominaEntity.FechaFinalPago = Convert.ToDateTime(attributeNomina.Value);
                                    break;
                                case "fechapago":
                                    nominaEntity.FechaPago = Convert.ToDateTime(attributeNomina.Value);
                                    break;
                                default:
                                    break;
                            }
                        }

                        #region Emisor
                        // GetElementsByTagName searches every descendant of the Nomina node, not
                        // only its direct children, and matches the qualified name exactly. When
                        // more than one Emisor is found, each one replaces the previous
                        // assignment, so the last one in document order is kept.
                        foreach (XmlElement xmlEmisor in nomina.GetElementsByTagName("nomina12:Emisor"))
                        {
                            // GetElementsByTagName has already filtered on this exact qualified
                            // name, so this test holds for every element the loop receives.
                            if (xmlEmisor.Name == "nomina12:Emisor")
                            {
                                // A fresh EmisorEntity is built for each element. Only Curp,
                                // RfcPatronOrigen and RegistroPatronal are read from its
                                // attributes.
                                EmisorEntity emisor = new EmisorEntity();
                                foreach (XmlAttribute attribute in xmlEmisor.Attributes)
                                {
                                    switch (attribute.Name.ToLower())
                                    {
                                        case "curp":
                                            emisor.Curp = attribute.Value;
                                            break;
                                        case "rfcpatronorigen":
                                            emisor.RfcPatronOrigen = attribute.Value;
                                            break;
                                        case "registropatronal":
                                            emisor.RegistroPatronal = attribute.Value;
                                            break;
                                        default:
                                            break;
                                    }
                                }

                                #region EntidadSNCF
                                // The search starts at this Emisor element, so only EntidadSNCF
                                // nodes nested inside it are considered.
                                foreach (XmlElement xmlEntidadSNCF in xmlEmisor.GetElementsByTagName("nomina12:EntidadSNCF"))
                                {
                                    // The continue has the same effect as the enclosing if used in
                                    // the other sections.
                                    if (xmlEntidadSNCF.Name != "nomina12:EntidadSNCF")
                                        continue;
                                    // The values are parsed into a temporary entity first and then
                                    // copied onto the emisor.
                                    EntidadSNCFEntity entidadSNCF = new EntidadSNCFEntity();
                                    foreach (XmlAttribute attributeEntidadSNCF in xmlEntidadSNCF.Attributes)
                                    {
                                        switch (attributeEntidadSNCF.Name.ToLower())
                                        {
                                            case "origenrecurso":
                                                entidadSNCF.OrigenRecurso = attributeEntidadSNCF.Value;
                                                break;
                                            case "montorecursopropio":
                                                entidadSNCF.MontoRecursoPropio = Convert.ToDecimal(attributeEntidadSNCF.Value);
                                                break;
                                            default:
                                                break;
                                        }
                                    }
                                    // The values are copied into the EntidadSNCF instance already
                                    // held by emisor instead of assigning entidadSNCF itself. That
                                    // object is not created here, so it must already exist on a
                                    // new EmisorEntity. With several EntidadSNCF nodes, each copy
                                    // overwrites the one before, including with the temporary
                                    // entity's defaults for any attribute the later node lacks.
                                    emisor.EntidadSNCF.OrigenRecurso = entidadSNCF.OrigenRecurso;
                                    emisor.EntidadSNCF.MontoRecursoPropio = entidadSNCF.MontoRecursoPropio;

                                }
                                #endregion

                                // The assignment is inside the loop, so the last Emisor found
                                // wins. With no Emisor node the property is left untouched.
                                nominaEntity.Emisor = emisor;
                            }
                        }
                        #endregion

                        #region Receptor
                        // The Receptor uses the same descendant search, and the last one found is
                        // kept.
                        foreach (XmlElement xmlReceptor in nomina.GetElementsByTagName("nomina12:Receptor"))
                        {
                            if (xmlReceptor.Name == "nomina12:Receptor")
                            {
                                ReceptorEntity receptorEntity = new ReceptorEntity();
                                // The Receptor carries the most attributes. All of them except the
                                // start date and the two salary fields are stored as raw strings,
                                // catalog keys included, with no validation.
                                foreach (XmlAttribute attribute in xmlReceptor.Attributes)
                                {
                                    switch (attribute.Name.ToLower())
                                    {
                                        case "curp":
                                            receptorEntity.Curp = attribute.Value;
                                            break;
                                        case "numseguridadsocial":
                                            receptorEntity.NumSeguridadSocial = attribute.Value;
                                            break;
                                        // The start date is parsed with Convert.ToDateTime, and an
                                        // unparseable value aborts the whole parse.
                                        case "fechainiciorellaboral":
                                            receptorEntity.FechaInicioRelLaboral = Convert.ToDateTime(attribute.Value);
                                            break;
                                        // The case label keeps the ü, so it matches the attribute
                                        // Antigüedad after lowercasing. A name spelled without the
                                        // diaeresis falls to default and is dropped, and the value
                                        // is stored as an unparsed string.
                                        case "antigüedad":
                                            receptorEntity.Antigüedad = attribute.Value;
                                            break;
                                        case "tipocontrato":
                                            receptorEntity.TipoContrato = attribute.Value;
                                            break;
                                        case "sindicalizado":
                                            receptorEntity.Sindicalizado = attribute.Value;
                                            break;
                                        case "tipojornada":
                                            receptorEntity.TipoJornada = attribute.Value;
                                            break;
                                        case "tiporegimen":
                                            receptorEntity.TipoRegimen = attribute.Value;
                                            break;
                                        case "numempleado":
                                            receptorEntity.NumEmpleado = attribute.Value;
                                            break;
                                        case "departamento":
                                            receptorEntity.Departamento = attribute.Value;
                                            break;
                                        case "puesto":
                                            receptorEntity.Puesto = attribute.Value;
                                            break;
                                        case "riesgopuesto":
                                            receptorEntity.RiesgoPuesto = attribute.Value;
                                            break;
                                        case "periodicidadpago":
                                            receptorEntity.PeriodicidadPago = attribute.Value;
                                            break;
                                        case "banco":
                                            receptorEntity.Banco = attribute.Value;
                                            break;
                                        case "cuentabancaria":
                                            receptorEntity.CuentaBancaria = attribute.Value;
                                            break;
                                        // Both salary attributes become decimals under the current
                                        // culture. For example, SalarioDiarioIntegrado="350.75"
                                        // gives 350.75m where the decimal separator is a period.
                                        case "salariobasecotapor":
                                            receptorEntity.SalarioBaseCotApor = Convert.ToDecimal(attribute.Value);
                                            break;
                                        case "salariodiariointegrado":
                                            receptorEntity.SalarioDiarioIntegrado = Convert.ToDecimal(attribute.Value);
                                            break;
                                        case "claveentfed":
                                            receptorEntity.ClaveEntFed = attribute.Value;
                                            break;
                                        default:
                                            break;
                                    }
                                }

                                // A new list is created for each Receptor and assigned even when
                                // empty, so a parsed Receptor's SubContrataciones is not left
                                // null.
                                List<SubContratacionEntity> listaSubcontratacion = new List<SubContratacionEntity>();
                                // The search stays within this Receptor, and every match is
                                // appended, so the list keeps document order and any duplicates.
                                foreach (XmlElement xmlSubcontratacion in xmlReceptor.GetElementsByTagName("nomina12:SubContratacion"))
                                {
                                    if (xmlSubcontratacion.Name != "nomina12:SubContratacion")
                                        continue;
                                    SubContratacionEntity subcontratacion = new SubContratacionEntity();
                                    foreach (XmlAttribute attributeSubcontratacion in xmlSubcontratacion.Attributes)
                                    {
                                        switch (attributeSubcontratacion.Name.ToLower())
                                        {
                                            case "rfclabora":
                                                subcontratacion.RfcLabora = attributeSubcontratacion.Value;
                                                break;
                                            case "porcentajetiempo":
                                                // PorcentajeTiempo is stored exactly as given, with
                                                // no range check; "50.000" becomes 50.000m.
                                                subcontratacion.PorcentajeTiempo = Convert.ToDecimal(attributeSubcontratacion.Value);
                                                break;
                                            default:
                                                break;
                                        }
                                    }
                                    listaSubcontratacion.Add(subcontratacion);
                                }
                                receptorEntity.SubContrataciones = listaSubcontratacion;
                                // The last Receptor found wins, as with the Emisor.
                                nominaEntity.Receptor = receptorEntity;
                            }
                        }
                        #endregion

                        #region Percepciones
                        // Percepciones is handled as a single section: the last match is assigned
                        // to nominaEntity.Percepciones at the end of this body.
                        foreach (XmlElement xmlPercepciones in nomina.GetElementsByTagName("nomina12:Percepciones"))
                        {
                            if (xmlPercepciones.Name == "nomina12:Percepciones")
                            {
                                PercepcionesEntity percepcionesEntity = new PercepcionesEntity();
                                // The list is created up front, so a Percepciones node with no
                                // Percepcion children yields an empty list rather than null.
                                percepcionesEntity.Percepciones = new List<PercepcionEntity>();
                                foreach (XmlAttribute attribute in xmlPercepciones.Attributes)
                                {
                                    switch (attribute.Name.ToLower())
                                    {
                                        case "totalsueldos":
                                            // Section totals are stored as read. They are not
                                            // recomputed from, or compared with, the individual
                                            // Percepcion amounts.
                                            percepcionesEntity.TotalSueldos = Convert.ToDecimal(attribute.Value);
                                            break;
                                        case "totalseparacionindemnizacion":
                                            percepcionesEntity.TotalSeparacionIndemnizacion = Convert.ToDecimal(attribute.Value);
                                            break;
                                        case "totaljubilacionpensionretiro":
                                            percepcionesEntity.TotalJubilacionPensionRetiro = Convert.ToDecimal(attribute.Value);
                                            break;
                                        case "totalgravado":
                                            percepcionesEntity.TotalGravado = Convert.ToDecimal(attribute.Value);
                                            break;
                                        case "totalexento":
                                            percepcionesEntity.TotalExento = Convert.ToDecimal(attribute.Value);
                                            break;
                                        default:
                                            break;
                                    }
                                }

                                #region Percepcion
                                // Percepcion is looked up under the section node. Because the name
                                // test is exact, the section tag nomina12:Percepciones itself
                                // never matches nomina12:Percepcion.
                                foreach (XmlElement xmlPercepcion in xmlPercepciones.GetElementsByTagName("nomina12:Percepcion"))
                                {
                                    if (xmlPercepcion.Name == "nomina12:Percepcion")
                                    {
                                        PercepcionEntity percepcionEntity = new PercepcionEntity();
                                        // The HorasExtra list is initialized for each item so that
                                        // items without HorasExtra children get an empty list. The
                                        // Add further down relies on this list not being null.
                                        percepcionEntity.HorasExtra = new List<HorasExtraEntity>();
                                        foreach (XmlAttribute attribute in xmlPercepcion.Attributes)
                                        {
                                            switch (attribute.Name.ToLower())
                                            {
                                                case "tipopercepcion":
                                                    percepcionEntity.TipoPercepcion = attribute.Value;
                                                    break;
                                                case "clave":
                                                    percepcionEntity.Clave = attribute.Value;
                                                    break;
                                                case "concepto":
                                                    percepcionEntity.Concepto = attribute.Value;
                                                    break;
                                                case "importegravado":
                                                    percepcionEntity.ImporteGravado = Convert.ToDecimal(attribute.Value);
                                                    break;
                                                case "importeexento":
                                                    percepcionEntity.ImporteExento = Convert.ToDecimal(attribute.Value);
                                                    break;
                                                default:
                                                    break;
                                            }
                                        }

                                        #region AccionesOTitulos
                                        // Only AccionesOTitulos nested under this Percepcion are
                                        // read. The last one found replaces earlier ones, and the
                                        // property is left unset when none exists.
                                        foreach (XmlElement xmlAccionesOTitulos in xmlPercepcion.GetElementsByTagName("nomina12:AccionesOTitulos"))
                                        {
                                            if (xmlAccionesOTitulos.Name == "nomina12:AccionesOTitulos")
                                            {
                                                AccionesOTitulosEntity accionesOTitulosEntity = new AccionesOTitulosEntity();
                                                foreach (XmlAttribute attribute in xmlAccionesOTitulos.Attributes)
                                                {
                                                    switch (attribute.Name.ToLower())
                                                    {
                                                        case "valormercado":
                                                            accionesOTitulosEntity.ValorMercado = Convert.ToDecimal(attribute.Value);
                                                            break;
                                                        case "precioalotorgarse":
                                                            accionesOTitulosEntity.PrecioAlOtorgarse = Convert.ToDecimal(attribute.Value);
                                                            break;
                                                        default:
                                                            break;
                                                    }
                                                }
                                                percepcionEntity.AccionesOTitulos = accionesOTitulosEntity;
                                            }
                                        }
                                        #endregion

                                        #region HorasExtra
                                        // Each HorasExtra node adds one entry, so a single
                                        // Percepcion can hold several.
                                        foreach (XmlElement xmlHorasExtra in xmlPercepcion.GetElementsByTagName("nomina12:HorasExtra"))
                                        {
                                            if (xmlHorasExtra.Name == "nomina12:HorasExtra")
                                            {
                                                HorasExtraEntity horasExtraEntity = new HorasExtraEntity();
                                                foreach (XmlAttribute attribute in xmlHorasExtra.Attributes)
                                                {
                                                    switch (attribute.Name.ToLower())
                                                    {
                                                        case "dias":
                                                            // Convert.ToInt32 accepts only whole numbers, so "2"
                                                            // gives 2 but "2.0" throws FormatException and ends
                                                            // the parse.
                                                            horasExtraEntity.Dias = Convert.ToInt32(attribute.Value);
                                                            break;
                                                        case "tipohoras":
                                                            horasExtraEntity.TipoHoras = attribute.Value;
                                                            break;
                                                        case "horasextra":
                                                            horasExtraEntity.HorasExtra = Convert.ToInt32(attribute.Value);
                                                            break;
                                                        case "importepagado":
                                                            horasExtraEntity.ImportePagado = Convert.ToDecimal(attribute.Value);
                                                            break;
                                                        default:
                                                            break;
                                                    }
                                                }
                                                percepcionEntity.HorasExtra.Add(horasExtraEntity);
                                            }
                                        }
                                        #endregion
                                        // The item is added only after its nested children are
                                        // parsed, so the list keeps the order of the Percepcion
                                        // nodes.
                                        percepcionesEntity.Percepciones.Add(percepcionEntity);
                                    }
                                }
                                #endregion

                                #region JubilacionPensionRetiro
                                // The search starts at the Percepciones node, so
                                // JubilacionPensionRetiro is picked up at any depth beneath it,
                                // and the last match wins.
                                foreach (XmlElement xmlJubilacionPensionRetiro in xmlPercepciones.GetElementsByTagName("nomina12:JubilacionPensionRetiro"))
                                {
                                    if (xmlJubilacionPensionRetiro.Name == "nomina12:JubilacionPensionRetiro")
                                    {
                                        JubilacionPensionRetiroEntity jubilacionPensionRetiroEntity = new JubilacionPensionRetiroEntity();
                                        foreach (XmlAttribute attribute in xmlJubilacionPensionRetiro.Attributes)
                                        {
                                            switch (attribute.Name.ToLower())
                                            {
                                                case "totalunaexhibicion":
                                                    jubilacionPensionRetiroEntity.TotalUnaExhibicion = Convert.ToDecimal(attribute.Value);
                                                    break;
                                                case "totalparcialidad":
                                                    jubilacionPensionRetiroEntity.TotalParcialidad = Convert.ToDecimal(attribute.Value);
                                                    break;
                                                case "montodiario":
                                                    jubilacionPensionRetiroEntity.MontoDiario = Convert.ToDecimal(attribute.Value);
                                                    break;
                                                case "ingresoacumulable":
                                                    jubilacionPensionRetiroEntity.IngresoAcumulable = Convert.ToDecimal(attribute.Value);
                                                    break;
                                                case "ingresonoacumulable":
                                                    jubilacionPensionRetiroEntity.IngresoNoAcumulable = Convert.ToDecimal(attribute.Value);
                                                    break;
                                                default:
                                                    break;
                                            }
                                        }
                                        percepcionesEntity.JubilacionPensionRetiro = jubilacionPensionRetiroEntity;
                                    }
                                }
                                #endregion

                                #region SeparacionIndemnizacion
                                // This follows the same single-value pattern as
                                // JubilacionPensionRetiro. Both can be set at once if the XML
                                // holds both.
                                foreach (XmlElement xmlSeparacionIndemnizacion in xmlPercepciones.GetElementsByTagName("nomina12:SeparacionIndemnizacion"))
                                {
                                    if (xmlSeparacionIndemnizacion.Name == "nomina12:SeparacionIndemnizacion")
                                    {
                                        SeparacionIndemnizacionEntity separacionIndemnizacion = new SeparacionIndemnizacionEntity();
                                        foreach (XmlAttribute attribute in xmlSeparacionIndemnizacion.Attributes)
                                        {
                                            switch (attribute.Name.ToLower())
                                            {
                                                case "totalpagado":
                                                    separacionIndemnizacion.TotalPagado = Convert.ToDecimal(attribute.Value);
                                                    break;
                                                // The label keeps the ñ so it matches
                                                // NumAñosServicio after lowercasing, and the value
                                                // must be a whole number.
                                                case "numañosservicio":
                                                    separacionIndemnizacion.NumAñosServicio = Convert.ToInt32(attribute.Value);
                                                    break;
                                                case "ultimosueldomensord":
                                                    separacionIndemnizacion.UltimoSueldoMensOrd = Convert.ToDecimal(attribute.Value);
                                                    break;
                                                case "ingresoacumulable":
                                                    separacionIndemnizacion.IngresoAcumulable = Convert.ToDecimal(attribute.Value);
                                                    break;
                                                case "ingresonoacumulable":
                                                    separacionIndemnizacion.IngresoNoAcumulable = Convert.ToDecimal(attribute.Value);
                                                    break;
                                                default:
                                                    break;
                                            }
                                        }
                                        percepcionesEntity.SeparacionIndemnizacion = separacionIndemnizacion;
                                    }
                                }
                                #endregion
                                // Percepciones is assigned only when a Percepciones node exists,
                                // so the property keeps its default for a Nomina without one.
                                nominaEntity.Percepciones = percepcionesEntity;
                            }
                        }
                        #endregion

                        #region Deducciones
                        // Deducciones follows the same single-section pattern, and the last match
                        // wins.
                        foreach (XmlElement xmlDeducciones in nomina.GetElementsByTagName("nomina12:Deducciones"))
                        {
                            if (xmlDeducciones.Name == "nomina12:Deducciones")
                            {
                                DeduccionesEntity deduccionesEntity = new DeduccionesEntity();
                                // The list is initialized here so a section with no Deduccion
                                // nodes still yields an empty list.
                                deduccionesEntity.Deducciones = new List<DeduccionEntity>();
                                foreach (XmlAttribute attribute in xmlDeducciones.Attributes)
                                {
                                    switch (attribute.Name.ToLower())
                                    {
                                        case "totalotrasdeducciones":
                                            deduccionesEntity.TotalOtrasDeducciones = Convert.ToDecimal(attribute.Value);
                                            break;
                                        case "totalimpuestosretenidos":
                                            deduccionesEntity.TotalImpuestosRetenidos = Convert.ToDecimal(attribute.Value);
                                            break;
                                        default:
                                            break;
                                    }
                                }

                                #region Deduccion
                                // Each Deduccion adds one entry in document order, and entries
                                // sharing the same Clave are all kept.
                                foreach (XmlElement xmlDeduccion in xmlDeducciones.GetElementsByTagName("nomina12:Deduccion"))
                                {
                                    if (xmlDeduccion.Name == "nomina12:Deduccion")
                                    {
                                        DeduccionEntity deduccionEntity = new DeduccionEntity();
                                        foreach (XmlAttribute attribute in xmlDeduccion.Attributes)
                                        {
                                            switch (attribute.Name.ToLower())
                                            {
                                                case "tipodeduccion":
                                                    deduccionEntity.TipoDeduccion = attribute.Value;
                                                    break;
                                                case "clave":
                                                    deduccionEntity.Clave = attribute.Value;
                                                    break;
                                                case "concepto":
                                                    deduccionEntity.Concepto = attribute.Value;
                                                    break;
                                                case "importe":
                                                    // The Importe is parsed under the current culture;
                                                    // for example, "120.50" becomes 120.50m.
                                                    deduccionEntity.Importe = Convert.ToDecimal(attribute.Value);
                                                    break;
                                                default:
                                                    break;
                                            }
                                        }
                                        deduccionesEntity.Deducciones.Add(deduccionEntity);
                                    }
                                }
                                #endregion
                                // Deducciones is left at its default when the Nomina has no
                                // Deducciones node.
                                nominaEntity.Deducciones = deduccionesEntity;
                            }
                        }
                        #endregion

                        #region OtrosPagos
                        // Unlike Percepciones and Deducciones, OtrosPagos has no section entity;
                        // only its list of OtroPago items is kept on the Nomina.
                        foreach (XmlElement xmlOtrosPagos in nomina.GetElementsByTagName("nomina12:OtrosPagos"))
                        {
                            if (xmlOtrosPagos.Name == "nomina12:OtrosPagos")
                            {
                                // The list is created inside the section loop, so a second
                                // OtrosPagos node replaces the earlier list instead of adding to
                                // it.
                                List<OtroPagoEntity> listaOtrosPagos = new List<OtroPagoEntity>();
                                foreach (XmlElement xmlOtroPago in xmlOtrosPagos.GetElementsByTagName("nomina12:OtroPago"))
                                {
                                    if (xmlOtroPago.Name == "nomina12:OtroPago")
                                    {
                                        OtroPagoEntity otroPagoEntity = new OtroPagoEntity();
                                        foreach (XmlAttribute attribute in xmlOtroPago.Attributes)
                                        {
                                            switch (attribute.Name.ToLower())
                                            {
                                                case "tipootropago":
                                                    otroPagoEntity.TipoOtroPago = attribute.Value;
                                                    break;
                                                case "clave":
                                                    otroPagoEntity.Clave = attribute.Value;
                                                    break;
                                                case "concepto":
                                                    otroPagoEntity.Concepto = attribute.Value;
                                                    break;
                                                case "importe":
                                                    otroPagoEntity.Importe = Convert.ToDecimal(attribute.Value);
                                                    break;
                                                default:
                                                    break;
                                            }
                                        }

                                        #region SubsidioAlEmpleo
                                        // SubsidioAlEmpleo and CompensacionSaldosAFavor are
                                        // optional single children of one OtroPago. Each is
                                        // assigned only when present, and the last match wins.
                                        foreach (XmlElement xmlSubsidioAlEmpleo in xmlOtroPago.GetElementsByTagName("nomina12:SubsidioAlEmpleo"))
                                        {
                                            if (xmlSubsidioAlEmpleo.Name == "nomina12:SubsidioAlEmpleo")
                                            {
                                                SubsidioAlEmpleoEntity subsidioAlEmpleoEntity = new SubsidioAlEmpleoEntity();
                                                foreach (XmlAttribute attribute in xmlSubsidioAlEmpleo.Attributes)
                                                {
                                                    switch (attribute.Name.ToLower())
                                                    {
                                                        case "subsidiocausado":
                                                            // Only SubsidioCausado is read; any other attribute
                                                            // on this node is ignored.
                                                            subsidioAlEmpleoEntity.SubsidioCausado = Convert.ToDecimal(attribute.Value);
                                                            break;
                                                        default:
                                                            break;
                                                    }
                                                }
                                                otroPagoEntity.SubsidioAlEmpleo = subsidioAlEmpleoEntity;
                                            }
                                        }
                                        #endregion

                                        #region CompensacionSaldosAFavor
                                        foreach (XmlElement xmlCompensacionSaldosAFavor in xmlOtroPago.GetElementsByTagName("nomina12:CompensacionSaldosAFavor"))
                                        {
                                            if (xmlCompensacionSaldosAFavor.Name == "nomina12:CompensacionSaldosAFavor")
                                            {
                                                CompensacionSaldosAFavorEntity compensacionSaldosAFavor = new CompensacionSaldosAFavorEntity();
                                                foreach (XmlAttribute attribute in xmlCompensacionSaldosAFavor.Attributes)
                                                {
                                                    switch (attribute.Name.ToLower())
                                                    {
                                                        case "saldoafavor":
                                                            compensacionSaldosAFavor.SaldoAFavor = Convert.ToDecimal(attribute.Value);
                                                            break;
                                                        // The label keeps the ñ to match Año after
                                                        // lowercasing, and the value must parse as a whole
                                                        // number.
                                                        case "año":
                                                            compensacionSaldosAFavor.Año = Convert.ToInt32(attribute.Value);
                                                            break;
                                                        case "remanentesalfav":
                                                            compensacionSaldosAFavor.RemanenteSalFav = Convert.ToDecimal(attribute.Value);
                                                            break;
                                                        default:
                                                            break;
                                                    }
                                                }
                                                otroPagoEntity.CompensacionSaldosAFavor = compensacionSaldosAFavor;
                                            }
                                        }
                                        #endregion
                                        // The entry is added after both optional children are
                                        // read, so it is complete when stored.
                                        listaOtrosPagos.Add(otroPagoEntity);
                                    }
                                }
                                // This replaces any list set by an earlier OtrosPagos node.
                                // Without such a node, OtrosPagos keeps its default.
                                nominaEntity.OtrosPagos = listaOtrosPagos;
                            }
                        }
                        #endregion

                        #region Incapacidades
                        // Incapacidades uses the same list pattern as OtrosPagos: there is no
                        // section entity, only its items.
                        foreach (XmlElement xmlIncapacidades in nomina.GetElementsByTagName("nomina12:Incapacidades"))
                        {
                            if (xmlIncapacidades.Name == "nomina12:Incapacidades")
                            {
                                List<IncapacidadEntity> listaIncapacidades = new List<IncapacidadEntity>();
                                #region Incapacidad
                                foreach (XmlElement xmlIncapacidad in xmlIncapacidades.GetElementsByTagName("nomina12:Incapacidad"))
                                {
                                    if (xmlIncapacidad.Name == "nomina12:Incapacidad")
                                    {
                                        IncapacidadEntity incapacidadEntity = new IncapacidadEntity();
                                        foreach (XmlAttribute attribute in xmlIncapacidad.Attributes)
                                        {
                                            switch (attribute.Name.ToLower())
                                            {
                                                case "diasincapacidad":
                                                    // DiasIncapacidad must be a whole number; for
                                                    // example, "3" gives 3.
                                                    incapacidadEntity.DiasIncapacidad = Convert.ToInt32(attribute.Value);
                                                    break;
                                                case "tipoincapacidad":
                                                    incapacidadEntity.TipoIncapacidad = attribute.Value;
                                                    break;
                                                case "importemonetario":
                                                    incapacidadEntity.ImporteMonetario = Convert.ToDecimal(attribute.Value);
                                                    break;
                                                default:
                                                    break;
                                            }
                                        }
                                        listaIncapacidades.Add(incapacidadEntity);
                                    }
                                }
                                #endregion
                                // The list from the last Incapacidades node wins.
                                nominaEntity.Incapacidades = listaIncapacidades;
                            }
                        }
                        #endregion
                        // The entity is added only after all sections are read, giving one entry
                        // per nomina12:Nomina node in document order.
                        listaNomina.Add(nominaEntity);
                        #endregion
                    }
                }
                // The list is empty when Any had nodes but none of them was nomina12:Nomina.
                return listaNomina;
            }
            catch (Exception ex)
            {
                // Every failure, whether a format error, null reference or cast error, is wrapped
                // in a plain Exception whose message is the original message followed by the stack
                // trace text. The original exception is not attached as InnerException, so callers
                // catching specific types such as FormatException will not receive them.
                throw new Exception(ex.Message + "  +++++++++++++ StackTrace +++++" + ex.StackTrace);
            }
        }
        #endregion
    }
    #endregion
}
