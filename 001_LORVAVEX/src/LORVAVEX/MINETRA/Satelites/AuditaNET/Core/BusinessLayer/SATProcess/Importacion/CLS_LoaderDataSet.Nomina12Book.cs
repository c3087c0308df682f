/*
 * Turns a CFDI payroll voucher into tables of payroll rows, in two ways. One way reads payroll
 * complement XML elements into entity objects with perceptions, deductions, incapacities and
 * overtime. The other takes version 1.2 payroll entities from ParseNominaEntities and writes one
 * DataTable per entity. Each table gets one row per subcontracting, deduction, perception,
 * overtime, retirement, severance, other payment and incapacity entry. FillPayrollDataRow gives
 * every row the same header, receiver and employee columns, and the caller then adds the columns
 * for that entry.
 */
using System;
using System.Collections.Generic;
using System.Data;
using CFDlibSerializer.Entities.Cfd32;
using CFDLib.Entities;
using Nomina12 = CFDLib.Entities.Complementos.Nomina12;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        #region Create objecs methods
        /// <summary>
        /// Fills the given row with the columns every book row shares: voucher header, receiver
        /// address, perception and deduction totals, employee data and a composed employee key. It
        /// returns the same row object it was given and does not add it to any table. Callers set
        /// the entry-specific columns and then call dt.Rows.Add. It assumes Comprobante.Receptor is
        /// not null and that Conceptos has at least one element.
        /// </summary>
        private DataRow FillPayrollDataRow(Comprobante Comprobante, NominaEntity row, DataRow rowComplemento, string UUID)
        {
            // Totals stay 0 when the payroll has no perceptions block, so AMOUNT and NETO are
            // still written as numbers.
            double totalPercepcionesExentas = 0;
            double totalPercepcionesGravadas = 0;
            if (row.PercepcionesEntity != null)
            {
                totalPercepcionesExentas = Convert.ToDouble(row.PercepcionesEntity.TotalExento);
                totalPercepcionesGravadas = Convert.ToDouble(row.PercepcionesEntity.TotalGravado);
            }
            // Folio is the series joined directly to the folio, e.g. series "A" and folio "123"
            // give "A123"; the two parts are also stored on their own below.
            rowComplemento[nameof(DataBase.CLN.FOLIOFACTURA)] = Comprobante.serie + Comprobante.folio;
            rowComplemento[nameof(DataBase.CLN.CONSECUTIVOFACTURA)] = Comprobante.folio;
            rowComplemento[nameof(DataBase.CLN.SERIEFACTURA)] = Comprobante.serie;
            // Written as the constant 1 for every row, whatever the voucher holds.
            rowComplemento[nameof(DataBase.CLN.ANOAPROBACIONFACTURA)] = 1;
            rowComplemento[nameof(DataBase.CLN.TIPOMONEDA)] = Comprobante.Moneda;
            // The exchange rate is written only when its text parses as a double; for example
            // "17.25" is stored as 17.25, while an empty or non-numeric value leaves the column at
            // the new row's default.
            if (Comprobante.TipoCambio != null && !string.IsNullOrEmpty(Comprobante.TipoCambio.ToString()) && double.TryParse(Comprobante.TipoCambio.ToString(), out _))
            {
                rowComplemento[nameof(DataBase.CLN.TIPOCAMBIO)] = Convert.ToDouble(Comprobante.TipoCambio);
            }
            // Document type, OUTGOING and PERCENTAGENR are set to DBNull explicitly, not read from
            // the voucher.
            rowComplemento[nameof(DataBase.CLN.TIPODOCUMENTO)] = DBNull.Value;
            rowComplemento[nameof(DataBase.CLN.METODOPAGO)] = Comprobante.metodoDePago;
            rowComplemento[nameof(DataBase.CLN.CONDICIONESPAGO)] = Comprobante.condicionesDePago;
            rowComplemento[nameof(DataBase.CLN.FORMAPAGO)] = Comprobante.formaDePago;
            rowComplemento[nameof(DataBase.CLN.TAXID)] = Comprobante.Receptor.rfc;
            rowComplemento[nameof(DataBase.CLN.BUSINESSNAME)] = Comprobante.Receptor.nombre;
            // The null-conditional reads give null for every address column when the receiver has
            // no Domicilio, instead of throwing.
            rowComplemento[nameof(DataBase.CLN.STREET)] = Comprobante.Receptor.Domicilio?.calle;
            rowComplemento[nameof(DataBase.CLN.EXTERIORNUMBER)] = Comprobante.Receptor.Domicilio?.noExterior;
            rowComplemento[nameof(DataBase.CLN.INTERIORNUMBER)] = Comprobante.Receptor.Domicilio?.noInterior;
            rowComplemento[nameof(DataBase.CLN.REFERENCNUMBER)] = Comprobante.Receptor.Domicilio?.referencia;
            rowComplemento[nameof(DataBase.CLN.COLONY)] = Comprobante.Receptor.Domicilio?.colonia;
            rowComplemento[nameof(DataBase.CLN.LOCALITY)] = Comprobante.Receptor.Domicilio?.localidad;
            rowComplemento[nameof(DataBase.CLN.CITY)] = Comprobante.Receptor.Domicilio?.municipio;
            rowComplemento[nameof(DataBase.CLN.STATE)] = Comprobante.Receptor.Domicilio?.estado;
            rowComplemento[nameof(DataBase.CLN.COUNTRY)] = Comprobante.Receptor.Domicilio?.pais;
            rowComplemento[nameof(DataBase.CLN.POSTALCODE)] = Comprobante.Receptor.Domicilio?.codigoPostal;
            rowComplemento[nameof(DataBase.CLN.OUTGOING)] = DBNull.Value;
            // AMOUNT is exempt plus taxed perceptions; with TotalExento 1000 and TotalGravado 4000
            // it is 5000.
            rowComplemento[nameof(DataBase.CLN.AMOUNT)] = totalPercepcionesExentas + totalPercepcionesGravadas;
            rowComplemento[nameof(DataBase.CLN.PERCENTAGENR)] = DBNull.Value;
            // The place-of-issue column holds the literal text "CP", not a postal code taken from
            // the voucher.
            rowComplemento[nameof(DataBase.CLN.CODIGOLUGAREXPEDICION)] = "CP";
            // Deduction totals likewise default to 0 when there is no deductions block.
            double totalDeduccionesExentas = 0;
            double totalDeduccionesGravadas = 0;
            if (row.DeduccionesEntity != null)
            {
                totalDeduccionesExentas = Convert.ToDouble(row.DeduccionesEntity.TotalExento);
                totalDeduccionesGravadas = Convert.ToDouble(row.DeduccionesEntity.TotalGravado);
            }
            // Net is total perceptions minus total deductions; perceptions 1000 + 4000 and
            // deductions 0 + 800 give 4200. With no deductions block the net equals AMOUNT.
            rowComplemento[nameof(DataBase.CLN.NETO)] = totalPercepcionesExentas + totalPercepcionesGravadas - (totalDeduccionesExentas + totalDeduccionesGravadas);
            // Only the first concept's description is used, and a voucher with no concepts makes
            // this index throw.
            rowComplemento[nameof(DataBase.CLN.DESCRIPCION)] = Comprobante.Conceptos[0].descripcion;
            rowComplemento[nameof(DataBase.CLN.REGISTROPATRONAL)] = row.RegistroPatronal;
            rowComplemento[nameof(DataBase.CLN.NUMEMPLEADO)] = row.NumEmpleado;
            rowComplemento[nameof(DataBase.CLN.CURP)] = row.Curp;
            rowComplemento[nameof(DataBase.CLN.TIPOREGIMEN)] = row.TipoRegimen;
            rowComplemento[nameof(DataBase.CLN.NUMSEGURIDADSOCIAL)] = row.NumSeguridadSocial;
            // A date with a year before 1753 is replaced by 1 January 1754. An attribute that was
            // never set leaves default(DateTime), whose year is 1, so it is stored as 1754-01-01.
            // The same rule applies to the other payroll dates below.
            rowComplemento[nameof(DataBase.CLN.FECHAPAGO)] = row.FechaPago.Year < 1753 ? new DateTime(1754, 1, 1) : row.FechaPago;
            rowComplemento[nameof(DataBase.CLN.FECHAINICIALPAGO)] = row.FechaInicialPago.Year < 1753 ? new DateTime(1754, 1, 1) : row.FechaInicialPago;
            rowComplemento[nameof(DataBase.CLN.FECHAFINALPAGO)] = row.FechaFinalPago.Year < 1753 ? new DateTime(1754, 1, 1) : row.FechaFinalPago;
            rowComplemento[nameof(DataBase.CLN.NUMDIASPAGADOS)] = row.NumDiasPagados;
            rowComplemento[nameof(DataBase.CLN.DEPARTAMENTO)] = row.Departamento;
            rowComplemento[nameof(DataBase.CLN.CLABE)] = row.Clabe;
            rowComplemento[nameof(DataBase.CLN.BANCO)] = row.Banco;
            rowComplemento[nameof(DataBase.CLN.FECHAINICIORELLABORAL)] = row.FechaInicioRelLaboral.Year < 1753 ? new DateTime(1754, 1, 1) : row.FechaInicioRelLaboral;
            rowComplemento[nameof(DataBase.CLN.ANTIGUEDAD)] = row.Antiguedad;
            rowComplemento[nameof(DataBase.CLN.PUESTO)] = row.Puesto;
            rowComplemento[nameof(DataBase.CLN.TIPOCONTRATO)] = row.TipoContrato;
            rowComplemento[nameof(DataBase.CLN.TIPOJORNADA)] = row.TipoJornada;
            rowComplemento[nameof(DataBase.CLN.PERIODICIDADPAGO)] = row.PeriodicidadPago;
            // The employee key is built by FormatStampText from the TAXID, NUMEMPLEADO and
            // DESCRIPCION values already in this row, so it must stay after those assignments. It
            // gets the raw initial and final payment dates, not the 1754-clamped ones, plus the
            // UUID.
            rowComplemento[nameof(DataBase.CLN.CLAVEEMPLEADO)] =
                this.FormatStampText(
                    rowComplemento[nameof(DataBase.CLN.TAXID)].ToString(),
                    rowComplemento[nameof(DataBase.CLN.NUMEMPLEADO)].ToString(),
                    row.FechaInicialPago,
                    row.FechaFinalPago,
                    rowComplemento[nameof(DataBase.CLN.DESCRIPCION)].ToString(),
                    UUID);
            rowComplemento[nameof(DataBase.CLN.SALARIOBASECOTAPOOR)] = row.SalarioBaseCotApoor;
            rowComplemento[nameof(DataBase.CLN.RIESGOPUESTO)] = row.RiesgoPuesto;
            rowComplemento[nameof(DataBase.CLN.SDI)] = row.SalarioDiarioIntegrado;
            // These overtime and incapacity columns start as empty strings on every row. Only the
            // overtime and incapacity rows built in GetNomina12BookDataSet_List overwrite them
            // with real values.
            rowComplemento[nameof(DataBase.CLN.DIAS)] = "";
            rowComplemento[nameof(DataBase.CLN.HORASEXTRA)] = "";
            rowComplemento[nameof(DataBase.CLN.IMPORTEPAGADO)] = "";
            rowComplemento[nameof(DataBase.CLN.HORASEXTRA)] = "";
            rowComplemento[nameof(DataBase.CLN.TIPOHORAS)] = "";
            rowComplemento[nameof(DataBase.CLN.DESCUENTO)] = "";
            rowComplemento[nameof(DataBase.CLN.DIASINCAPACIDAD)] = "";
            rowComplemento[nameof(DataBase.CLN.TIPOINCAPACIDAD)] = "";
            return rowComplemento;
        }
        #endregion
        #region Share object Methods
        /// <summary>
        /// Builds one payroll entity for each complement element named CResources.Nomina1_1,
        /// reading its attributes and the nested deductions, perceptions, incapacities and
        /// overtime. It returns null when the complement has no elements at all. It returns an
        /// empty list when there are elements but none of them is a payroll node.
        /// </summary>
        public List<NominaEntity> CreateNominaObject_List(Comprobante Comprobante)
        {
            try
            {
                List<NominaEntity> objList = new List<NominaEntity>();
                // A missing Any collection and an empty one both give null rather than an empty
                // list, so callers have to check for null.
                if (Comprobante.Complemento.Any == null)
                {
                    return null;
                }
                if (Comprobante.Complemento.Any.Count == 0)
                {
                    return null;
                }
                // The cast in foreach means every item in Any must be an XmlElement, or the loop
                // throws, which the catch below rewraps.
                foreach (System.Xml.XmlElement node in Comprobante.Complemento.Any)
                {
                    // Other complement elements, e.g. tax stamp nodes, fail this name test and are
                    // skipped.
                    if (node.Name == CResources.Nomina1_1)
                    {
                        string attributeName = "";
                        NominaEntity nominaEntity = new NominaEntity();
                        // Attribute names are lowercased before the switch, so each CResources key
                        // must be lowercase to ever match. Unknown attributes fall through and are
                        // ignored.
                        foreach (System.Xml.XmlAttribute attr in node.Attributes)
                        {
                            attributeName = attr.Name.ToLower();
                            switch (attributeName)
                            {
                                case CResources.Antiguedad:
                                    // Numeric and date attributes go through Convert, which parses
                                    // with the current culture. An unparsable value throws and
                                    // ends the whole method through the catch below.
                                    nominaEntity.Antiguedad = Convert.ToInt32(attr.Value);
                                    break;
                                case CResources.Banco:
                                    nominaEntity.Banco = attr.Value;
                                    break;
                                case CResources.Clabe:
                                    nominaEntity.Clabe = attr.Value;
                                    break;
                                case CResources.Curp:
                                    nominaEntity.Curp = attr.Value;
                                    break;
                                case CResources.Departamento:
                                    nominaEntity.Departamento = attr.Value;
                                    break;
                                case CResources.FechaFinalPago:
                                    nominaEntity.FechaFinalPago = Convert.ToDateTime(attr.Value);
                                    break;
                                case CResources.FechaInicialPago:
                                    nominaEntity.FechaInicialPago = Convert.ToDateTime(attr.Value);
                                    break;
                                case CResources.FechaInicioRelabora:
                                    nominaEntity.FechaInicioRelLaboral = Convert.ToDateTime(attr.Value);
                                    break;
                                case CResources.FechaPago:
                                    nominaEntity.FechaPago = Convert.ToDateTime(attr.Value);
                                    break;
                                case CResources.NumDiasPagados:
                                    nominaEntity.NumDiasPagados = Convert.ToDecimal(attr.Value);
                                    break;
                                case CResources.NumEmpleado:
                                    nominaEntity.NumEmpleado = attr.Value;
                                    break;
                                case CResources.NumSeguridadSocial:
                                    nominaEntity.NumSeguridadSocial = attr.Value;
                                    break;
                                case CResources.PeriodicidadPago:
                                    nominaEntity.PeriodicidadPago = attr.Value;
                                    break;
                                case CResources.Puesto:
                                    nominaEntity.Puesto = attr.Value;
                                    break;
                                case CResources.RegistroPatronal:
                                    nominaEntity.RegistroPatronal = attr.Value;
                                    break;
                                case CResources.RiesgoPuesto:
                                    nominaEntity.RiesgoPuesto = attr.Value;
                                    break;
                                case CResources.SalarioBaseCotApoor:
                                    nominaEntity.SalarioBaseCotApoor = Convert.ToDecimal(attr.Value);
                                    break;
                                case CResources.SalarioDiarioIntegrado:
                                    nominaEntity.SalarioDiarioIntegrado = Convert.ToDecimal(attr.Value);
                                    break;
                                case CResources.TipoContrato:
                                    nominaEntity.TipoContrato = attr.Value;
                                    break;
                                case CResources.TipoJornada:
                                    nominaEntity.TipoJornada = attr.Value;
                                    break;
                                case CResources.TipoRegimen:
                                    nominaEntity.TipoRegimen = Convert.ToInt32(attr.Value);
                                    break;
                                case CResources.Version:
                                    nominaEntity.Version = attr.Value;
                                    break;
                            }
                        }
                        // GetElementsByTagName matches descendants at any depth, not only direct
                        // children. If several Deducciones elements exist, each one overwrites
                        // nominaEntity.DeduccionesEntity, so the last one found wins.
                        foreach (System.Xml.XmlElement auxEl in node.GetElementsByTagName(CResources.Deducciones))
                        {
                            if (auxEl.Name == CResources.Deducciones)
                            {
                                // The list is created before the children are read, so a
                                // Deducciones element with no Deduccion children still yields an
                                // empty list, not null.
                                DeduccionesEntity deduccionesEntity = new DeduccionesEntity();
                                deduccionesEntity.DeduccionEntity = new List<DeduccionEntity>();
                                foreach (System.Xml.XmlAttribute attr in auxEl.Attributes)
                                {
                                    attributeName = attr.Name.ToLower();
                                    if (attributeName == CResources.TotalExento)
                                    {
                                        deduccionesEntity.TotalExento = Convert.ToDecimal(attr.Value);
                                    }
                                    else if (attributeName == CResources.TotalGravado)
                                    {
                                        deduccionesEntity.TotalGravado = Convert.ToDecimal(attr.Value);
                                    }
                                }
                                // Each Deduccion child becomes one DeduccionEntity, built from the
                                // lowercased Clave, Concepto, ImporteExento, ImporteGravado and
                                // TipoDeduccion attributes.
                                foreach (System.Xml.XmlElement deElem in auxEl.GetElementsByTagName(CResources.Deduccion))
                                {
                                    if (deElem.Name == CResources.Deduccion)
                                    {
                                        DeduccionEntity deduccionEntity = new DeduccionEntity();
                                        foreach (System.Xml.XmlAttribute attrDe in deElem.Attributes)
                                        {
                                            attributeName = attrDe.Name.ToLower();
                                            if (attributeName == CResources.Clave)
                                            {
                                                deduccionEntity.Clave = attrDe.Value;
                                            }
                                            else if (attributeName == CResources.Concepto)
                                            {
                                                deduccionEntity.Concepto = attrDe.Value;
                                            }
                                            else if (attributeName == CResources.ImporteExento)
                                            {
                                                deduccionEntity.ImporteExento = Convert.ToDecimal(attrDe.Value);
                                            }
                                            else if (attributeName == CResources.ImporteGravado)
                                            {
                                                deduccionEntity.ImporteGravado = Convert.ToDecimal(attrDe.Value);
                                            }
                                            else if (attributeName == CResources.TipoDeduccion)
                                            {
                                                deduccionEntity.TipoDeduccion = attrDe.Value;
                                            }
                                        }
                                        deduccionesEntity.DeduccionEntity.Add(deduccionEntity);
                                    }
                                }
                                // Assigned only inside the loop, so a payroll node with no
                                // deductions leaves DeduccionesEntity at its initial value.
                                // FillPayrollDataRow then treats the deduction totals as 0.
                                nominaEntity.DeduccionesEntity = deduccionesEntity;
                            }
                        }
                        // Perceptions are read the same way as deductions: descendant search,
                        // totals from the lowercased attributes, one child entity per Percepcion,
                        // last block wins.
                        foreach (System.Xml.XmlElement auxEl in node.GetElementsByTagName(CResources.Percepciones))
                        {
                            if (auxEl.Name == CResources.Percepciones)
                            {
                                PercepcionesEntity percepcionesEntity = new PercepcionesEntity();
                                percepcionesEntity.PersepcionEntity = new List<PercepcionEntity>();
                                foreach (System.Xml.XmlAttribute attrPer in auxEl.Attributes)
                                {
                                    attributeName = attrPer.Name.ToLower();
                                    if (attributeName == CResources.TotalExento)
                                    {
                                        percepcionesEntity.TotalExento = Convert.ToDecimal(attrPer.Value);
                                    }
                                    else if (attributeName == CResources.TotalGravado)
                                    {
                                        percepcionesEntity.TotalGravado = Convert.ToDecimal(attrPer.Value);
                                    }
                                }
                                foreach (System.Xml.XmlElement perElem in auxEl.GetElementsByTagName(CResources.Percepcion))
                                {
                                    if (perElem.Name == CResources.Percepcion)
                                    {
                                        PercepcionEntity percepcionEntity = new PercepcionEntity();
                                        foreach (System.Xml.XmlAttribute attrDe in perElem.Attributes)
                                        {
                                            attributeName = attrDe.Name.ToLower();
                                            if (attributeName == CResources.Clave)
                                            {
                                                percepcionEntity.Clave = attrDe.Value;
                                            }
                                            else if (attributeName == CResources.Concepto)
                                            {
                                                percepcionEntity.Concepto = attrDe.Value;
                                            }
                                            else if (attributeName == CResources.ImporteExento)
                                            {
                                                percepcionEntity.ImporteExento = Convert.ToDecimal(attrDe.Value);
                                            }
                                            else if (attributeName == CResources.ImporteGravado)
                                            {
                                                percepcionEntity.ImporteGravado = Convert.ToDecimal(attrDe.Value);
                                            }
                                            else if (attributeName == CResources.TipoPercepcion)
                                            {
                                                percepcionEntity.TipoPercepcion = attrDe.Value;
                                            }
                                        }
                                        percepcionesEntity.PersepcionEntity.Add(percepcionEntity);
                                    }
                                }
                                nominaEntity.PercepcionesEntity = percepcionesEntity;
                            }
                        }
                        // An Incapacidades block yields a list of incapacities, one per
                        // Incapacidad descendant, with discount, days and type. Without the block,
                        // IncapacidadEntity is never assigned.
                        foreach (System.Xml.XmlElement auxEl in node.GetElementsByTagName(CResources.Incapacidades))
                        {
                            if (auxEl.Name == CResources.Incapacidades)
                            {
                                List<IncapacidadEntity> incapacidadEntityList = new List<IncapacidadEntity>();
                                foreach (System.Xml.XmlElement deElem in auxEl.GetElementsByTagName(CResources.Incapacidad))
                                {
                                    if (deElem.Name == CResources.Incapacidad)
                                    {
                                        IncapacidadEntity incapacidadEntity = new IncapacidadEntity();
                                        foreach (System.Xml.XmlAttribute attrDe in deElem.Attributes)
                                        {
                                            attributeName = attrDe.Name.ToLower();
                                            if (attributeName == CResources.Descuento)
                                            {
                                                incapacidadEntity.Descuento = Convert.ToDecimal(attrDe.Value);
                                            }
                                            else if (attributeName == CResources.DiasIncapacidad)
                                            {
                                                incapacidadEntity.DiasIncapacidad = Convert.ToDecimal(attrDe.Value);
                                            }
                                            else if (attributeName == CResources.TipoIncapacidad)
                                            {
                                                incapacidadEntity.TipoIncapacidad = Convert.ToInt32(attrDe.Value);
                                            }
                                        }
                                        incapacidadEntityList.Add(incapacidadEntity);
                                    }
                                }
                                nominaEntity.IncapacidadEntity = incapacidadEntityList;
                            }
                        }
                        // Overtime entries are gathered from every HorasExtra element under the
                        // payroll node, wherever it is nested. Each one matched by name becomes
                        // one HoraExtraEntity.
                        List<HoraExtraEntity> horaExtraEntityList = new List<HoraExtraEntity>();
                        foreach (System.Xml.XmlElement auxEl in node.GetElementsByTagName(CResources.HorasExtra))
                        {
                            if (auxEl.Name == CResources.HorasExtra)
                            {
                                HoraExtraEntity horaExtraEntity = new HoraExtraEntity();
                                foreach (System.Xml.XmlAttribute attr in auxEl.Attributes)
                                {
                                    attributeName = attr.Name.ToLower();
                                    if (attributeName == CResources.Dias)
                                    {
                                        // Days and hours are parsed as Int32, so a decimal text
                                        // such as "1.5" throws here.
                                        horaExtraEntity.Dias = Convert.ToInt32(attr.Value);
                                    }
                                    else if (attributeName == CResources.HorasExtra1)
                                    {
                                        horaExtraEntity.HorasExtra = Convert.ToInt32(attr.Value);
                                    }
                                    else if (attributeName == CResources.ImportePagado)
                                    {
                                        horaExtraEntity.ImportePagado = Convert.ToDecimal(attr.Value);
                                    }
                                    else if (attributeName == CResources.TipoHoras)
                                    {
                                        horaExtraEntity.TipoHoras = attr.Value;
                                    }
                                }
                                horaExtraEntityList.Add(horaExtraEntity);
                            }
                        }
                        // HorasExtraEntity is assigned only when at least one entry was found, so
                        // a payroll with no overtime leaves it at its initial value instead of an
                        // empty list.
                        if (horaExtraEntityList.Count > 0)
                        {
                            nominaEntity.HorasExtraEntity = horaExtraEntityList;
                        }
                        // The entity is added after all its sections are read, so any parse
                        // failure keeps it out of the list and ends the whole call.
                        objList.Add(nominaEntity);
                    }
                }
                return objList;
            }
            catch (Exception e)
            {
                // Any failure is rethrown as a plain Exception whose message holds the original
                // message, a CResources.StackTrace separator and the original stack trace. The
                // original exception type is not kept.
                throw new Exception(e.Message + CResources.StackTrace + e.StackTrace);
            }
        }
        /// <summary>
        /// For each version 1.2 payroll entity from ParseNominaEntities, builds a table with the
        /// gRecibos schema and one row per payroll entry. Every row starts from FillPayrollDataRow
        /// and gets a BOOK marker naming its kind. It returns null if anything throws, discarding
        /// any tables already built.
        /// </summary>
        public List<DataTable> GetNomina12BookDataSet_List(string FileName, Comprobante Comprobante, string UUID)
        {
            List<DataTable> dataTableList = new List<DataTable>();
            try
            {
                // Counter used only to name tables; it increases for every entity, even those
                // whose table is later dropped for having no rows.
                int sheetNumber = 0;
                foreach (Nomina12.NominaEntity row in this.ParseNominaEntities(FileName, Comprobante))
                {
                    sheetNumber++;
                    DataTable dt = CLS_SchemaTables.gRecibos();
                    // Table names run "Recibos-1", "Recibos-2" and so on. If the first entity
                    // yields no rows and the second does, the list holds only "Recibos-2", so
                    // names can have gaps.
                    dt.TableName = string.Format("Recibos-{0}", sheetNumber);
                    // Each subcontracting entry gives a row carrying the working RFC and time
                    // percentage. No BOOK value is set for these rows.
                    if (row.Receptor.SubContrataciones != null)
                    {
                        foreach (Nomina12.SubContratacionEntity subcontratacionEntity in row.Receptor.SubContrataciones)
                        {
                            DataRow _dtRow = dt.NewRow();
                            _dtRow = this.FillPayrollDataRow(Comprobante, row, dt.NewRow(), UUID);
                            _dtRow[nameof(DataBase.CLN.RFCLABORA)] = subcontratacionEntity.RfcLabora;
                            _dtRow[nameof(DataBase.CLN.PORCENTAJETIEMPO)] = subcontratacionEntity.PorcentajeTiempo;
                            dt.Rows.Add(_dtRow);
                        }
                    }
                    // One row per deduction, marked with CResources.Deduccion, carrying type, key,
                    // concept and amount, with quantity fixed at 1.
                    if (row.Deducciones != null && row.Deducciones.Deducciones.Count > 0)
                    {
                        foreach (Nomina12.DeduccionEntity ded in row.Deducciones.Deducciones)
                        {
                            DataRow _dtRow = dt.NewRow();
                            _dtRow = this.FillPayrollDataRow(Comprobante, row, dt.NewRow(), UUID);
                            _dtRow[nameof(DataBase.CLN.BOOK)] = CResources.Deduccion;
                            _dtRow[nameof(DataBase.CLN.TIPODEDUCCION)] = ded.TipoDeduccion;
                            _dtRow[nameof(DataBase.CLN.CLAVE)] = ded.Clave;
                            _dtRow[nameof(DataBase.CLN.CONCEPTO)] = ded.Concepto;
                            _dtRow[nameof(DataBase.CLN.IMPORTE)] = ded.Importe;
                            _dtRow[nameof(DataBase.CLN.CANTIDAD)] = 1;
                            dt.Rows.Add(_dtRow);
                        }
                    }
                    // The retirement and severance rows further down sit inside this block, so
                    // they are written only when the payroll has at least one perception.
                    if (row.Percepciones != null && row.Percepciones.Percepciones.Count > 0)
                    {
                        foreach (Nomina12.PercepcionEntity per in row.Percepciones.Percepciones)
                        {
                            DataRow _dtRow = dt.NewRow();
                            _dtRow = this.FillPayrollDataRow(Comprobante, row, dt.NewRow(), UUID);
                            _dtRow[nameof(DataBase.CLN.BOOK)] = CResources.Percepcion;
                            // The perception type goes into the TIPODEDUCCION column, so that
                            // column holds the type for both deduction and perception rows, and
                            // BOOK tells them apart.
                            _dtRow[nameof(DataBase.CLN.TIPODEDUCCION)] = per.TipoPercepcion;
                            _dtRow[nameof(DataBase.CLN.CLAVE)] = per.Clave;
                            _dtRow[nameof(DataBase.CLN.CONCEPTO)] = per.Concepto;
                            _dtRow[nameof(DataBase.CLN.IMPORTEEXENTO)] = per.ImporteExento;
                            _dtRow[nameof(DataBase.CLN.IMPORTEGRAVADO)] = per.ImporteGravado;
                            _dtRow[nameof(DataBase.CLN.CANTIDAD)] = 1;
                            // Market value and grant price are set only for perceptions that carry
                            // shares or securities; otherwise they stay at the row default.
                            if (per.AccionesOTitulos != null)
                            {
                                _dtRow[nameof(DataBase.CLN.VALORMERCADO)] = per.AccionesOTitulos.ValorMercado;
                                _dtRow[nameof(DataBase.CLN.PRECIOALOTORGARSE)] = per.AccionesOTitulos.PrecioAlOtorgarse;
                            }
                            dt.Rows.Add(_dtRow);
                            // Each overtime entry of a perception adds another row after the
                            // perception's own row. That row repeats the perception's columns and
                            // is marked CResources.HorasExtra.
                            if (per.HorasExtra != null)
                            {
                                foreach (Nomina12.HorasExtraEntity hrsEx in per.HorasExtra)
                                {
                                    _dtRow = dt.NewRow();
                                    _dtRow = this.FillPayrollDataRow(Comprobante, row, dt.NewRow(), UUID);
                                    _dtRow[nameof(DataBase.CLN.TIPODEDUCCION)] = per.TipoPercepcion;
                                    _dtRow[nameof(DataBase.CLN.CLAVE)] = per.Clave;
                                    _dtRow[nameof(DataBase.CLN.CONCEPTO)] = per.Concepto;
                                    _dtRow[nameof(DataBase.CLN.IMPORTEEXENTO)] = per.ImporteExento;
                                    _dtRow[nameof(DataBase.CLN.IMPORTEGRAVADO)] = per.ImporteGravado;
                                    _dtRow[nameof(DataBase.CLN.CANTIDAD)] = 1;
                                    _dtRow[nameof(DataBase.CLN.BOOK)] = CResources.HorasExtra;
                                    // These assignments replace the empty-string placeholders that
                                    // FillPayrollDataRow put in the overtime columns.
                                    _dtRow[nameof(DataBase.CLN.DIAS)] = hrsEx.Dias;
                                    _dtRow[nameof(DataBase.CLN.TIPOHORAS)] = hrsEx.TipoHoras;
                                    _dtRow[nameof(DataBase.CLN.HORASEXTRA)] = hrsEx.HorasExtra;
                                    _dtRow[nameof(DataBase.CLN.IMPORTEPAGADO)] = hrsEx.ImportePagado;
                                    dt.Rows.Add(_dtRow);
                                }
                            }
                        }
                            // At most one retirement or pension row per payroll, marked
                            // CResources.JubilacionPensionRetiro, holding the lump-sum, partial,
                            // daily and accumulable amounts.
                            if (row.Percepciones.JubilacionPensionRetiro != null)
                            {
                                DataRow _dtRow = dt.NewRow();
                                _dtRow = this.FillPayrollDataRow(Comprobante, row, dt.NewRow(), UUID);
                                _dtRow[nameof(DataBase.CLN.BOOK)] = CResources.JubilacionPensionRetiro;
                                _dtRow[nameof(DataBase.CLN.TOTALUNAEXHIBICION)] = row.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion == decimal.Zero ? decimal.Zero : row.Percepciones.JubilacionPensionRetiro.TotalUnaExhibicion;
                                _dtRow[nameof(DataBase.CLN.TOTALPARCIALIDAD)] = row.Percepciones.JubilacionPensionRetiro.TotalParcialidad == decimal.Zero ? decimal.Zero : row.Percepciones.JubilacionPensionRetiro.TotalParcialidad;
                                _dtRow[nameof(DataBase.CLN.MONTODIARIO)] = row.Percepciones.JubilacionPensionRetiro.MontoDiario == decimal.Zero ? decimal.Zero : row.Percepciones.JubilacionPensionRetiro.MontoDiario;
                                _dtRow[nameof(DataBase.CLN.INGRESOACUMULABLE)] = row.Percepciones.JubilacionPensionRetiro.IngresoAcumulable == decimal.Zero ? decimal.Zero : row.Percepciones.JubilacionPensionRetiro.IngresoAcumulable;
                                _dtRow[nameof(DataBase.CLN.INGRESONOACUMULABLE)] = row.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable == decimal.Zero ? decimal.Zero : row.Percepciones.JubilacionPensionRetiro.IngresoNoAcumulable;
                                dt.Rows.Add(_dtRow);
                            }
                            // At most one severance row per payroll, marked
                            // CResources.SeparacionIndemnizacion, holding total paid, years of
                            // service, last monthly salary and accumulable amounts.
                            if (row.Percepciones.SeparacionIndemnizacion != null)
                            {
                                DataRow _dtRow = dt.NewRow();
                                _dtRow = this.FillPayrollDataRow(Comprobante, row, dt.NewRow(), UUID);
                                _dtRow[nameof(DataBase.CLN.BOOK)] = CResources.SeparacionIndemnizacion;
                                _dtRow[nameof(DataBase.CLN.TOTALPAGADO)] = row.Percepciones.SeparacionIndemnizacion.TotalPagado == decimal.Zero ? decimal.Zero : row.Percepciones.SeparacionIndemnizacion.TotalPagado;
                                _dtRow[nameof(DataBase.CLN.NUMAÑOSSERVICIO)] = row.Percepciones.SeparacionIndemnizacion.NumAñosServicio == 0 ? 0 : row.Percepciones.SeparacionIndemnizacion.NumAñosServicio;
                                _dtRow[nameof(DataBase.CLN.ULTIMOSUELDOMENSORD)] = row.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd == decimal.Zero ? decimal.Zero : row.Percepciones.SeparacionIndemnizacion.UltimoSueldoMensOrd;
                                _dtRow[nameof(DataBase.CLN.INGRESOACUMULABLE)] = row.Percepciones.SeparacionIndemnizacion.IngresoAcumulable == decimal.Zero ? decimal.Zero : row.Percepciones.SeparacionIndemnizacion.IngresoAcumulable;
                                _dtRow[nameof(DataBase.CLN.INGRESONOACUMULABLE)] = row.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable == decimal.Zero ? decimal.Zero : row.Percepciones.SeparacionIndemnizacion.IngresoNoAcumulable;
                                dt.Rows.Add(_dtRow);
                            }
                    }
                    // One row per other payment, marked CResources.OtroPago, carrying its type,
                    // key, concept and amount.
                    if (row.OtrosPagos != null && row.OtrosPagos.Count > 0)
                    {
                        foreach (Nomina12.OtroPagoEntity otr in row.OtrosPagos)
                        {
                            DataRow _dtRow = dt.NewRow();
                            _dtRow = this.FillPayrollDataRow(Comprobante, row, dt.NewRow(), UUID);
                            _dtRow[nameof(DataBase.CLN.BOOK)] = CResources.OtroPago;
                            _dtRow[nameof(DataBase.CLN.TIPOOTROPAGO)] = otr.TipoOtroPago;
                            _dtRow[nameof(DataBase.CLN.CLAVE)] = otr.Clave;
                            _dtRow[nameof(DataBase.CLN.CONCEPTO)] = otr.Concepto;
                            _dtRow[nameof(DataBase.CLN.IMPORTE)] = otr.Importe;
                            _dtRow[nameof(DataBase.CLN.CANTIDAD)] = 1;
                            // The employment subsidy and balance-compensation columns are filled
                            // only when the payment has those sub-elements.
                            if (otr.SubsidioAlEmpleo != null)
                            {
                                _dtRow[nameof(DataBase.CLN.SUBSIDIOCAUSADO)] = otr.SubsidioAlEmpleo.SubsidioCausado;
                            }
                            if (otr.CompensacionSaldosAFavor != null)
                            {
                                _dtRow[nameof(DataBase.CLN.AÑOCOMPENSACION)] = otr.CompensacionSaldosAFavor.Año;
                                _dtRow[nameof(DataBase.CLN.REMANENTESALFAV)] = otr.CompensacionSaldosAFavor.RemanenteSalFav;
                                _dtRow[nameof(DataBase.CLN.SALDOFAVOR)] = otr.CompensacionSaldosAFavor.SaldoAFavor;
                            }
                            dt.Rows.Add(_dtRow);
                        }
                    }
                    // One row per incapacity, marked CResources.Incapacidad, carrying days, type
                    // and amount, which replace the placeholders from FillPayrollDataRow.
                    if (row.Incapacidades != null && row.Incapacidades.Count > 0)
                    {
                        foreach (Nomina12.IncapacidadEntity inc in row.Incapacidades)
                        {
                            DataRow _dtRow = dt.NewRow();
                            _dtRow = this.FillPayrollDataRow(Comprobante, row, dt.NewRow(), UUID);
                            _dtRow[nameof(DataBase.CLN.BOOK)] = CResources.Incapacidad;
                            _dtRow[nameof(DataBase.CLN.DIASINCAPACIDAD)] = inc.DiasIncapacidad;
                            _dtRow[nameof(DataBase.CLN.TIPOINCAPACIDAD)] = inc.TipoIncapacidad;
                            _dtRow[nameof(DataBase.CLN.IMPORTEMONETARIO)] = inc.ImporteMonetario;
                            _dtRow[nameof(DataBase.CLN.CANTIDAD)] = 1;
                            dt.Rows.Add(_dtRow);
                        }
                    }
                    // A payroll that produced no rows adds no table, so the result can hold fewer
                    // tables than there are entities.
                    if (dt.Rows.Count > 0)
                    {
                        dataTableList.Add(dt);
                    }
                }
                // The list keeps the order of the entities, and it is empty when no entity
                // produced any row.
                return dataTableList;
            }
            catch (Exception)
            {
                // Every exception, including one from ParseNominaEntities or a missing column,
                // gives null, so callers must tell null (failure) apart from an empty list
                // (nothing to write).
                return null;
            }
        }
        #endregion
    }
}
