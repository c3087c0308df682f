/*
 * Copies the contents of parsed CFDI 3.2, 3.3 and 4.0 comprobantes into rows of named temporary
 * tables in the shared aditionalsDataSet, and builds per-receipt DataTables for a payroll viewer.
 * Each Add method acts only when its Section argument matches one case label; any other value
 * leaves every table untouched. The payroll writers first build a Nomina12 entity through a helper
 * and write nothing when it comes back null. Every Add method except AddLogRow catches any failure
 * and rethrows a plain Exception that carries only the original message. GetNominaBookDataSet_List
 * instead answers any failure with null.
 */
using CFDlibSerializer.Entities.Cfd32;
using System;
using System.Collections.Generic;
using System.Data;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        #region SubProcesos

        #region Cfdi 3.2
        /// <summary>
        /// Writes one TMP_CatalogAssistant row per perception, overtime entry, deduction and
        /// disability in the Nomina12 complement of a 3.2 comprobante. Every row gets Model
        /// "(Sin-UMR)" and UnitPrice 0, and DocumentTpye tells the four kinds apart. The 3.3 and
        /// 4.0 overloads further down write the same rows.
        /// </summary>
        private void AddNominaDetailRows32(DataSet Source_DtsComple, Comprobante Comprobante, string Section)
        {
            DataRow Rw = null;
            try
            {
                // "Nomina12" is the only section handled. Any other value skips the payroll build
                // entirely and adds no rows.
                switch (Section)
                {
                    case "Nomina12":
                        // The payroll entity is rebuilt from the complement data set on every
                        // call. It is not cached between this method and the header writer.
                        var Nomina = BuildPayrollEntity(Source_DtsComple, Comprobante);

                        // A null entity means nothing is written and the method returns normally,
                        // with no exception.
                        if (Nomina != null)
                        {
                            #region Percepciones

                            // Each level is checked for null, and an empty list is treated the
                            // same as a missing one, so a partial complement adds no perception
                            // rows.
                            if (Nomina.Percepciones != null && Nomina.Percepciones.Percepciones != null && Nomina.Percepciones.Percepciones.Count > 0)
                            {
                                foreach (CFDLib.Entities.Complementos.Nomina12.PercepcionEntity itemPercepcion in Nomina.Percepciones.Percepciones)
                                {
                                    // Rw.Table.Rows.Add attaches the row to the same table NewRow
                                    // was called on, so the row object never has to be passed back
                                    // to the data set.
                                    Rw = aditionalsDataSet.Tables["TMP_CatalogAssistant"].NewRow();
                                    Rw["Key"] = itemPercepcion.Clave;
                                    Rw["Concept"] = itemPercepcion.Concepto; // Descripción
                                    // Payroll lines have no unit of measure or price. The fixed
                                    // model text and zero price fill those columns so the rows fit
                                    // the shared catalog layout used by the concept rows.
                                    Rw["Model"] = "(Sin-UMR)";
                                    Rw["DocumentTpye"] = "Perception";
                                    Rw["UnitPrice"] = 0;
                                    Rw.Table.Rows.Add(Rw);

                                    // Overtime rows are added right after the perception that owns
                                    // them. Rows therefore interleave: two perceptions where the
                                    // first has two overtime entries give the order Perception,
                                    // ExtraTime, ExtraTime, Perception.
                                    if (itemPercepcion.HorasExtra != null && itemPercepcion.HorasExtra.Count > 0)
                                    {
                                        foreach (CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity itemHorasExtra in itemPercepcion.HorasExtra)
                                        {
                                            Rw = aditionalsDataSet.Tables["TMP_CatalogAssistant"].NewRow();
                                            // Overtime entries carry no separate key or
                                            // description here, so the hour type code fills both
                                            // Key and Concept.
                                            Rw["Key"] = itemHorasExtra.TipoHoras;
                                            Rw["Concept"] = itemHorasExtra.TipoHoras;
                                            Rw["Model"] = "(Sin-UMR)";
                                            Rw["DocumentTpye"] = "ExtraTime";
                                            Rw["UnitPrice"] = 0;
                                            Rw.Table.Rows.Add(Rw);
                                        }
                                    }
                                }
                            }

                            #endregion

                            #region Deducciones

                            // Deduction rows are added only after every perception and overtime
                            // row has been written.
                            if (Nomina.Deducciones != null && Nomina.Deducciones.Deducciones != null && Nomina.Deducciones.Deducciones.Count > 0)
                            {
                                foreach (CFDLib.Entities.Complementos.Nomina12.DeduccionEntity itemDeduccion in Nomina.Deducciones.Deducciones)
                                {
                                    Rw = aditionalsDataSet.Tables["TMP_CatalogAssistant"].NewRow();
                                    Rw["Key"] = itemDeduccion.Clave;
                                    Rw["Concept"] = itemDeduccion.Concepto; // Descripción
                                    Rw["Model"] = "(Sin-UMR)";
                                    Rw["DocumentTpye"] = "Deduction";
                                    Rw["UnitPrice"] = 0;
                                    Rw.Table.Rows.Add(Rw);
                                }
                            }

                            #endregion

                            #region Incapacidades

                            // Disabilities come last. Unlike perceptions and deductions, they sit
                            // in a flat list directly on the entity, so one null check and one
                            // count check are enough.
                            if (Nomina.Incapacidades != null && Nomina.Incapacidades.Count > 0)
                            {
                                foreach (CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity itemIncapacidad in Nomina.Incapacidades)
                                {
                                    Rw = aditionalsDataSet.Tables["TMP_CatalogAssistant"].NewRow();
                                    // As with overtime, the disability type code is used for both
                                    // Key and Concept.
                                    Rw["Key"] = itemIncapacidad.TipoIncapacidad;
                                    Rw["Concept"] = itemIncapacidad.TipoIncapacidad;
                                    Rw["Model"] = "(Sin-UMR)";
                                    Rw["DocumentTpye"] = "Disability";
                                    Rw["UnitPrice"] = 0;
                                    Rw.Table.Rows.Add(Rw);
                                }
                            }

                            #endregion
                        }

                        break;
                }
            }
            catch (Exception ex)
            {
                // Callers receive a plain Exception with the original message. The original
                // exception type, its inner exception and its stack trace are not attached.
                throw new Exception(ex.Message);
            }
        }

        #endregion

        #region CFDI 3.3

        /// <summary>
        /// Adds one TMP_CFDINominaHeader row describing the employee on a 3.3 payroll comprobante.
        /// It combines the comprobante's receptor and emisor data with the receptor node of the
        /// Nomina12 complement.
        /// </summary>
        private void AddNominaReceptorRow33(DataSet Source_DtsComple, CFDlibSerializer.Entities.Cfd33.Comprobante Comprobante, string Section)
        {
            DataRow Rw = null;

            try
            {
                switch (Section)
                {
                    case "Nomina12":

                        // The 3.3 path builds its entity with CreateNomina12Object3_3, while the
                        // 3.2 and 4.0 paths call BuildPayrollEntity.
                        CFDLib.Entities.Complementos.Nomina12.NominaEntity Nomina = CreateNomina12Object3_3(Source_DtsComple, Comprobante);

                        // Only the entity itself is null-checked. A null Nomina.Receptor,
                        // Comprobante.Receptor or Comprobante.Emisor throws below and surfaces as
                        // the rethrown Exception.
                        if(Nomina != null)
                        {
                            Rw = aditionalsDataSet.Tables["TMP_CFDINominaHeader"].NewRow();
                            // Rfc and Name come from the comprobante's receptor, not from the
                            // payroll complement.
                            Rw["Rfc"] = Comprobante.Receptor.Rfc;
                            Rw["Name"] = Comprobante.Receptor.Nombre;
                            Rw["NumEmpleado"] = Nomina.Receptor.NumEmpleado;
                            Rw["Curp"] = Nomina.Receptor.Curp;
                            Rw["Departamento"] = Nomina.Receptor.Departamento;
                            Rw["Puesto"] = Nomina.Receptor.Puesto;
                            Rw["Antiguedad"] = Nomina.Receptor.Antigüedad;
                            Rw["NumSeguridadSocial"] = Nomina.Receptor.NumSeguridadSocial;
                            Rw["RiesgoPuesto"] = Nomina.Receptor.RiesgoPuesto;
                            Rw["TipoRegimen"] = Nomina.Receptor.TipoRegimen;
                            Rw["TipoJornada"] = Nomina.Receptor.TipoJornada;
                            Rw["TipoContrato"] = Nomina.Receptor.TipoContrato;
                            Rw["Sindicalizado"] = Nomina.Receptor.Sindicalizado;
                            // The start date goes through ValidDate before storage, and is not
                            // assigned raw as the other receptor fields are.
                            Rw["FechaInicioLaboral"] = ValidDate(Nomina.Receptor.FechaInicioRelLaboral);
                            Rw["PeriodoPago"] = Nomina.Receptor.PeriodicidadPago;
                            Rw["SalarioBaseCotApor"] = Nomina.Receptor.SalarioBaseCotApor;
                            Rw["SalarioDiarioIntegrado"] = Nomina.Receptor.SalarioDiarioIntegrado;
                            Rw["CtaBancaria"] = Nomina.Receptor.CuentaBancaria;
                            Rw["Banco"] = Nomina.Receptor.Banco;
                            Rw["ClaveEntFed"] = Nomina.Receptor.ClaveEntFed;
                            // Rfce takes the emitting employer's Rfc, so each header row holds
                            // both the employee Rfc and the employer Rfc.
                            Rw["Rfce"] = Comprobante.Emisor.Rfc;
                            // The Receiver column is filled with the emisor's name, not the
                            // receptor's.
                            Rw["Receiver"] = Comprobante.Emisor.Nombre;
                            Rw["MetodoPago"] = Comprobante.MetodoPago;
                            // Header rows always start with NeedForTwoPass set to 0.
                            Rw["NeedForTwoPass"] = 0;
                            Rw.Table.Rows.Add(Rw);
                        }

                        break;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// This is the 3.3 overload of the payroll detail writer, with the same name as the 3.2
        /// version. It writes the same Perception, ExtraTime, Deduction and Disability rows in the
        /// same order and with the same fixed Model and UnitPrice values.
        /// </summary>
        private void AddNominaDetailRows32(DataSet Source_DtsComple, CFDlibSerializer.Entities.Cfd33.Comprobante Comprobante, string Section)
        {
            DataRow Rw = null;

            try
            {
                switch (Section)
                {
                    case "Nomina12":
                        // As in the 3.3 header writer, the entity comes from
                        // CreateNomina12Object3_3, so header and detail rows for one comprobante
                        // are built from two separate calls.
                        CFDLib.Entities.Complementos.Nomina12.NominaEntity Nomina = CreateNomina12Object3_3(Source_DtsComple, Comprobante);

                        if (Nomina != null)
                        {
                            #region Percepciones

                            if (Nomina.Percepciones != null && Nomina.Percepciones.Percepciones != null && Nomina.Percepciones.Percepciones.Count > 0)
                            {
                                foreach (CFDLib.Entities.Complementos.Nomina12.PercepcionEntity itemPercepcion in Nomina.Percepciones.Percepciones)
                                {
                                    Rw = aditionalsDataSet.Tables["TMP_CatalogAssistant"].NewRow();
                                    Rw["Key"] = itemPercepcion.Clave;
                                    Rw["Concept"] = itemPercepcion.Concepto; // Descripción
                                    Rw["Model"] = "(Sin-UMR)";
                                    Rw["DocumentTpye"] = "Perception";
                                    Rw["UnitPrice"] = 0;
                                    Rw.Table.Rows.Add(Rw);

                                    // Overtime rows again follow directly after their owning
                                    // perception, before the next perception row.
                                    if (itemPercepcion.HorasExtra != null && itemPercepcion.HorasExtra.Count > 0)
                                    {
                                        foreach (CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity itemHorasExtra in itemPercepcion.HorasExtra)
                                        {
                                            Rw = aditionalsDataSet.Tables["TMP_CatalogAssistant"].NewRow();
                                            Rw["Key"] = itemHorasExtra.TipoHoras;
                                            Rw["Concept"] = itemHorasExtra.TipoHoras;
                                            Rw["Model"] = "(Sin-UMR)";
                                            Rw["DocumentTpye"] = "ExtraTime";
                                            Rw["UnitPrice"] = 0;
                                            Rw.Table.Rows.Add(Rw);
                                        }
                                    }
                                }
                            }

                            #endregion

                            #region Deducciones

                            if (Nomina.Deducciones != null && Nomina.Deducciones.Deducciones != null && Nomina.Deducciones.Deducciones.Count > 0)
                            {
                                foreach (CFDLib.Entities.Complementos.Nomina12.DeduccionEntity itemDeduccion in Nomina.Deducciones.Deducciones)
                                {
                                    Rw = aditionalsDataSet.Tables["TMP_CatalogAssistant"].NewRow();
                                    Rw["Key"] = itemDeduccion.Clave;
                                    Rw["Concept"] = itemDeduccion.Concepto; // Descripción
                                    Rw["Model"] = "(Sin-UMR)";
                                    Rw["DocumentTpye"] = "Deduction";
                                    Rw["UnitPrice"] = 0;
                                    Rw.Table.Rows.Add(Rw);
                                }
                            }

                            #endregion

                            #region Incapacidades

                            // Disabilities are read from the flat list on the entity and added
                            // after all deductions.
                            if (Nomina.Incapacidades != null && Nomina.Incapacidades.Count > 0)
                            {
                                foreach (CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity itemIncapacidad in Nomina.Incapacidades)
                                {
                                    Rw = aditionalsDataSet.Tables["TMP_CatalogAssistant"].NewRow();
                                    Rw["Key"] = itemIncapacidad.TipoIncapacidad;
                                    Rw["Concept"] = itemIncapacidad.TipoIncapacidad;
                                    Rw["Model"] = "(Sin-UMR)";
                                    Rw["DocumentTpye"] = "Disability";
                                    Rw["UnitPrice"] = 0;
                                    Rw.Table.Rows.Add(Rw);
                                }
                            }

                            #endregion
                        }

                        break;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Adds one TMP_CFDIFacturasHeader row for the receptor of a 3.3 comprobante, and only when
        /// Section is "Receptores".
        /// </summary>
        private void AddReceptorRow33(CFDlibSerializer.Entities.Cfd33.Comprobante Comprobante, string Section)
        {
            DataRow Rw;

            try
            {
                switch (Section)
                {
                    case "Receptores":
                        Rw = aditionalsDataSet.Tables["TMP_CFDIFacturasHeader"].NewRow();
                        Rw["Rfc"] = Comprobante.Receptor.Rfc;
                        Rw["Name"] = Comprobante.Receptor.Nombre;
                        // Name and Receiver both hold the receptor's name here, whereas payroll
                        // header rows put the emisor's name in Receiver.
                        Rw["Receiver"] = Comprobante.Receptor.Nombre;
                        Rw["UsoCFDI"] = Comprobante.Receptor.UsoCFDI;
                        // NumRegIdTrib and ResidenciaFiscal are copied as they are, even when the
                        // comprobante leaves them empty.
                        Rw["NumRegIdTrib"] = Comprobante.Receptor.NumRegIdTrib;
                        Rw["ResidenciaFiscal"] = Comprobante.Receptor.ResidenciaFiscal;
                        Rw.Table.Rows.Add(Rw);

                        break;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Adds one TMP_CFDISend row for the emisor of a 3.3 comprobante, and only when Section is
        /// "Emisor".
        /// </summary>
        private void AddEmisorRow33(CFDlibSerializer.Entities.Cfd33.Comprobante Comprobante, string Section)
        {
            DataRow Rw;

            try
            {
                switch (Section)
                {
                    case "Emisor":
                        Rw = aditionalsDataSet.Tables["TMP_CFDISend"].NewRow();
                        Rw["Rfc"] = Comprobante.Emisor.Rfc;
                        Rw["Name"] = Comprobante.Emisor.Nombre;
                        // Receiver repeats the emisor's name, so Name and Receiver are always
                        // equal in this table.
                        Rw["Receiver"] = Comprobante.Emisor.Nombre;
                        Rw["RegimenFiscal"] = Comprobante.Emisor.RegimenFiscal;
                        Rw.Table.Rows.Add(Rw);

                        break;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        #endregion 

        #region CFDI 4.0
        /// <summary>
        /// The 4.0 overload keeps the 3.3 method name and fills the same receptor columns. It also
        /// sets RegimenFiscal, which the 3.3 version leaves unset.
        /// </summary>
        private void AddReceptorRow33(CFDlibSerializer.Entities.Cfd40.Comprobante Comprobante, string Section)
        {
            DataRow Rw;

            try
            {
                switch (Section)
                {
                    case "Receptores":
                        Rw = aditionalsDataSet.Tables["TMP_CFDIFacturasHeader"].NewRow();
                        Rw["Rfc"] = Comprobante.Receptor.Rfc;
                        Rw["Name"] = Comprobante.Receptor.Nombre;
                        Rw["Receiver"] = Comprobante.Receptor.Nombre;
                        Rw["UsoCFDI"] = Comprobante.Receptor.UsoCFDI;
                        Rw["NumRegIdTrib"] = Comprobante.Receptor.NumRegIdTrib;
                        Rw["ResidenciaFiscal"] = Comprobante.Receptor.ResidenciaFiscal;
                        // In 4.0 the receptor's regime comes from RegimenFiscalReceptor and is
                        // stored under the same RegimenFiscal column name that emisor rows use.
                        Rw["RegimenFiscal"] = Comprobante.Receptor.RegimenFiscalReceptor;
                        Rw.Table.Rows.Add(Rw);

                        break;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// The 4.0 emisor writer matches the 3.3 one field for field: Rfc, Name, Receiver and
        /// RegimenFiscal go into TMP_CFDISend.
        /// </summary>
        private void AddEmisorRow33(CFDlibSerializer.Entities.Cfd40.Comprobante Comprobante, string Section)
        {
            DataRow Rw;

            try
            {
                switch (Section)
                {
                    case "Emisor":
                        Rw = aditionalsDataSet.Tables["TMP_CFDISend"].NewRow();
                        Rw["Rfc"] = Comprobante.Emisor.Rfc;
                        Rw["Name"] = Comprobante.Emisor.Nombre;
                        Rw["Receiver"] = Comprobante.Emisor.Nombre;
                        Rw["RegimenFiscal"] = Comprobante.Emisor.RegimenFiscal;
                        Rw.Table.Rows.Add(Rw);

                        break;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }


        }

        /// <summary>
        /// Writes the 4.0 payroll header row. The columns and sources match the 3.3 header, but the
        /// entity comes from BuildPayrollEntity.
        /// </summary>
        private void AddNominaReceptorRow33(DataSet Source_DtsComple, CFDlibSerializer.Entities.Cfd40.Comprobante Comprobante, string Section)
        {
            DataRow Rw = null;

            try
            {
                switch (Section)
                {
                    case "Nomina12":
                        // A null result means no header row is written, and the call still returns
                        // normally.
                        var Nomina = BuildPayrollEntity(Source_DtsComple, Comprobante);

                        if (Nomina != null)
                        {
                            Rw = aditionalsDataSet.Tables["TMP_CFDINominaHeader"].NewRow();
                            Rw["Rfc"] = Comprobante.Receptor.Rfc;
                            Rw["Name"] = Comprobante.Receptor.Nombre;
                            Rw["NumEmpleado"] = Nomina.Receptor.NumEmpleado;
                            Rw["Curp"] = Nomina.Receptor.Curp;
                            Rw["Departamento"] = Nomina.Receptor.Departamento;
                            Rw["Puesto"] = Nomina.Receptor.Puesto;
                            Rw["Antiguedad"] = Nomina.Receptor.Antigüedad;
                            Rw["NumSeguridadSocial"] = Nomina.Receptor.NumSeguridadSocial;
                            Rw["RiesgoPuesto"] = Nomina.Receptor.RiesgoPuesto;
                            Rw["TipoRegimen"] = Nomina.Receptor.TipoRegimen;
                            Rw["TipoJornada"] = Nomina.Receptor.TipoJornada;
                            Rw["TipoContrato"] = Nomina.Receptor.TipoContrato;
                            Rw["Sindicalizado"] = Nomina.Receptor.Sindicalizado;
                            Rw["FechaInicioLaboral"] = ValidDate(Nomina.Receptor.FechaInicioRelLaboral);
                            Rw["PeriodoPago"] = Nomina.Receptor.PeriodicidadPago;
                            Rw["SalarioBaseCotApor"] = Nomina.Receptor.SalarioBaseCotApor;
                            Rw["SalarioDiarioIntegrado"] = Nomina.Receptor.SalarioDiarioIntegrado;
                            Rw["CtaBancaria"] = Nomina.Receptor.CuentaBancaria;
                            Rw["Banco"] = Nomina.Receptor.Banco;
                            Rw["ClaveEntFed"] = Nomina.Receptor.ClaveEntFed;
                            // As in the 3.3 header, Rfce and Receiver take the emisor's Rfc and
                            // name.
                            Rw["Rfce"] = Comprobante.Emisor.Rfc;
                            Rw["Receiver"] = Comprobante.Emisor.Nombre;
                            Rw["MetodoPago"] = Comprobante.MetodoPago;
                            Rw["NeedForTwoPass"] = 0;
                            Rw.Table.Rows.Add(Rw);
                        }

                        break;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// The 4.0 overload of the payroll detail writer builds its entity with BuildPayrollEntity.
        /// It adds rows in the order perceptions (each followed by its overtime), then deductions,
        /// then disabilities.
        /// </summary>
        private void AddNominaDetailRows32(DataSet Source_DtsComple, CFDlibSerializer.Entities.Cfd40.Comprobante Comprobante, string Section)
        {
            DataRow Rw = null;

            try
            {
                switch (Section)
                {
                    case "Nomina12":
                        // Nothing is shared with the header writer, so calling both for one
                        // comprobante builds the payroll entity twice.
                        var Nomina = BuildPayrollEntity(Source_DtsComple, Comprobante);

                        if (Nomina != null)
                        {
                            #region Percepciones

                            if (Nomina.Percepciones != null && Nomina.Percepciones.Percepciones != null && Nomina.Percepciones.Percepciones.Count > 0)
                            {
                                foreach (CFDLib.Entities.Complementos.Nomina12.PercepcionEntity itemPercepcion in Nomina.Percepciones.Percepciones)
                                {
                                    Rw = aditionalsDataSet.Tables["TMP_CatalogAssistant"].NewRow();
                                    Rw["Key"] = itemPercepcion.Clave;
                                    Rw["Concept"] = itemPercepcion.Concepto; // Descripción
                                    Rw["Model"] = "(Sin-UMR)";
                                    Rw["DocumentTpye"] = "Perception";
                                    Rw["UnitPrice"] = 0;
                                    Rw.Table.Rows.Add(Rw);

                                    if (itemPercepcion.HorasExtra != null && itemPercepcion.HorasExtra.Count > 0)
                                    {
                                        foreach (CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity itemHorasExtra in itemPercepcion.HorasExtra)
                                        {
                                            Rw = aditionalsDataSet.Tables["TMP_CatalogAssistant"].NewRow();
                                            Rw["Key"] = itemHorasExtra.TipoHoras;
                                            Rw["Concept"] = itemHorasExtra.TipoHoras;
                                            Rw["Model"] = "(Sin-UMR)";
                                            Rw["DocumentTpye"] = "ExtraTime";
                                            Rw["UnitPrice"] = 0;
                                            Rw.Table.Rows.Add(Rw);
                                        }
                                    }
                                }
                            }

                            #endregion

                            #region Deducciones

                            if (Nomina.Deducciones != null && Nomina.Deducciones.Deducciones != null && Nomina.Deducciones.Deducciones.Count > 0)
                            {
                                foreach (CFDLib.Entities.Complementos.Nomina12.DeduccionEntity itemDeduccion in Nomina.Deducciones.Deducciones)
                                {
                                    Rw = aditionalsDataSet.Tables["TMP_CatalogAssistant"].NewRow();
                                    Rw["Key"] = itemDeduccion.Clave;
                                    Rw["Concept"] = itemDeduccion.Concepto; // Descripción
                                    Rw["Model"] = "(Sin-UMR)";
                                    Rw["DocumentTpye"] = "Deduction";
                                    Rw["UnitPrice"] = 0;
                                    Rw.Table.Rows.Add(Rw);
                                }
                            }

                            #endregion

                            #region Incapacidades

                            if (Nomina.Incapacidades != null && Nomina.Incapacidades.Count > 0)
                            {
                                foreach (CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity itemIncapacidad in Nomina.Incapacidades)
                                {
                                    Rw = aditionalsDataSet.Tables["TMP_CatalogAssistant"].NewRow();
                                    Rw["Key"] = itemIncapacidad.TipoIncapacidad;
                                    Rw["Concept"] = itemIncapacidad.TipoIncapacidad;
                                    Rw["Model"] = "(Sin-UMR)";
                                    Rw["DocumentTpye"] = "Disability";
                                    Rw["UnitPrice"] = 0;
                                    Rw.Table.Rows.Add(Rw);
                                }
                            }

                            #endregion
                        }

                        break;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        #endregion

        /// <summary>
        /// Copies every concept of a 4.0 comprobante into TMP_CatalogInvoices, one row per concept,
        /// but only for the "Receptores" section.
        /// </summary>
        private void AddConceptRows33(CFDlibSerializer.Entities.Cfd40.Comprobante Comprobante, string Section)
        {
            try
            {
                switch (Section)
                {
                    case "Receptores":
                        // A null Conceptos collection throws as soon as the loop starts
                        // enumerating it, and that error surfaces as the rethrown Exception. An
                        // empty collection adds no rows.
                        foreach (CFDlibSerializer.Entities.Cfd40.ComprobanteConcepto itemConcepts in Comprobante.Conceptos)
                        {
                            DataRow Rw = aditionalsDataSet.Tables["TMP_CatalogInvoices"].NewRow();
                            // A null, empty or whitespace-only identifier becomes "(Sin-ID)". Any
                            // other value is trimmed, so "  A1 " is stored as "A1".
                            Rw["Key"] = (!string.IsNullOrWhiteSpace(itemConcepts.NoIdentificacion) ? itemConcepts.NoIdentificacion.Trim() : "(Sin-ID)");
                            Rw["Concept"] = itemConcepts.Descripcion;
                            // For invoice concepts the Model column holds the concept's unit text,
                            // not the fixed "(Sin-UMR)" used for payroll rows.
                            Rw["Model"] = itemConcepts.Unidad;
                            Rw["UnitPrice"] = itemConcepts.ValorUnitario;
                            Rw.Table.Rows.Add(Rw);
                        }

                        break;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Copies every 4.0 concept into TMP_CatalogAssistant, but only for the "Emisor" section,
        /// and tags each row with the emisor's Rfc and name. DocumentTpye is left unset, unlike the
        /// payroll rows written to the same table.
        /// </summary>
        private void AddConceptEmisorRows33(CFDlibSerializer.Entities.Cfd40.Comprobante Comprobante, string Section)
        {
            try
            {
                switch (Section)
                {
                    case "Emisor":
                        foreach (CFDlibSerializer.Entities.Cfd40.ComprobanteConcepto itemConcepts in Comprobante.Conceptos)
                        {
                            DataRow Rw = aditionalsDataSet.Tables["TMP_CatalogAssistant"].NewRow();
                            // The key is chosen the same way as for invoice concepts: the trimmed
                            // identifier, or "(Sin-ID)" when it is null or blank.
                            Rw["Key"] = (!string.IsNullOrWhiteSpace(itemConcepts.NoIdentificacion) ? itemConcepts.NoIdentificacion.Trim() : "(Sin-ID)");
                            Rw["Concept"] = itemConcepts.Descripcion;
                            Rw["Model"] = itemConcepts.Unidad;
                            Rw["UnitPrice"] = itemConcepts.ValorUnitario;
                            // Rfc and Receiver repeat the same emisor values on every concept row,
                            // so each row still carries its source emisor after rows from many
                            // comprobantes are mixed in the table.
                            Rw["Rfc"] = Comprobante.Emisor.Rfc;
                            Rw["Receiver"] = Comprobante.Emisor.Nombre;
                            Rw.Table.Rows.Add(Rw);
                        }

                        break;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }


        }

        /// <summary>
        /// The 3.3 version of the invoice concept writer. Its section check, key fallback and
        /// columns match the 4.0 version exactly.
        /// </summary>
        private void AddConceptRows33(CFDlibSerializer.Entities.Cfd33.Comprobante Comprobante, string Section)
        {
            try
            {
                switch (Section)
                {
                    case "Receptores":
                        foreach (CFDlibSerializer.Entities.Cfd33.ComprobanteConcepto itemConcepts in Comprobante.Conceptos)
                        {
                            DataRow Rw = aditionalsDataSet.Tables["TMP_CatalogInvoices"].NewRow();
                            Rw["Key"] = (!string.IsNullOrWhiteSpace(itemConcepts.NoIdentificacion) ? itemConcepts.NoIdentificacion.Trim() : "(Sin-ID)");
                            Rw["Concept"] = itemConcepts.Descripcion;
                            Rw["Model"] = itemConcepts.Unidad;
                            Rw["UnitPrice"] = itemConcepts.ValorUnitario;
                            Rw.Table.Rows.Add(Rw);
                        }

                        break;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// The 3.3 version of the emisor concept writer. It fills the same TMP_CatalogAssistant
        /// columns as the 4.0 version, including the emisor Rfc and name.
        /// </summary>
        private void AddConceptEmisorRows33(CFDlibSerializer.Entities.Cfd33.Comprobante Comprobante, string Section)
        {
            try
            {
                switch (Section)
                {
                    case "Emisor":
                        foreach (CFDlibSerializer.Entities.Cfd33.ComprobanteConcepto itemConcepts in Comprobante.Conceptos)
                        {
                            DataRow Rw = aditionalsDataSet.Tables["TMP_CatalogAssistant"].NewRow();
                            Rw["Key"] = (!string.IsNullOrWhiteSpace(itemConcepts.NoIdentificacion) ? itemConcepts.NoIdentificacion.Trim() : "(Sin-ID)");
                            Rw["Concept"] = itemConcepts.Descripcion;
                            Rw["Model"] = itemConcepts.Unidad;
                            Rw["UnitPrice"] = itemConcepts.ValorUnitario;
                            Rw["Rfc"] = Comprobante.Emisor.Rfc;
                            Rw["Receiver"] = Comprobante.Emisor.Nombre;
                            Rw.Table.Rows.Add(Rw);
                        }

                        break;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// ADD Note
        /// </summary>
        /// <param name="Uuid"></param>
        /// <param name="Notas"></param>
        /// <param name="NeedForTwoPass"></param>
        private void AddLogRow(string Uuid, string[] Notas, bool NeedForTwoPass)
        {
            // The note id is "AU", then the Uuid, then the local year, month, day, hour, minute
            // and second, each written without zero padding, so a single-digit month adds only one
            // digit. Notes for the same Uuid added within the same second get the same IdNota.
            string IdNote = string.Format("AU{0}{1}{2}{3}{4}{5}{6}", Uuid, DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day, DateTime.Now.Hour, DateTime.Now.Minute, DateTime.Now.Second);
            // This method has no try/catch, so any failure here reaches the caller with its
            // original type.
            DataRow Rw = aditionalsDataSet.Tables["TMP_CFDINotas"].NewRow();
            Rw["Uuid"] = Uuid;
            Rw["IdNota"] = IdNote;
            // Notes are joined with a double HTML line break: {"a", "b"} becomes "a<br/><br/>b". A
            // null array makes string.Join throw ArgumentNullException.
            Rw["Nota"] = string.Join("<br/><br/>", Notas);
            // Unlike the payroll header, which stores 0, this column receives the caller's bool as
            // it is.
            Rw["NeedForTwoPass"] = NeedForTwoPass;
            aditionalsDataSet.Tables["TMP_CFDINotas"].Rows.Add(Rw);
        }

        #endregion

        #region Obtener información de tablas visor de nóminas 

        /// <summary>
        /// Builds one receipt table per payroll entity found in a 3.2 comprobante. Each row
        /// combines the receipt header with one deduction, perception, overtime or disability line.
        /// Tables without rows are left out, and the method returns null on any failure instead of
        /// throwing.
        /// </summary>
        public List<DataTable> GetNominaBookDataSet_List(Comprobante Comprobante, string UUID)
        {
            try
            {
                var tables = new List<DataTable>();
                // index counts every payroll entity, including ones whose table is later dropped.
                // The names therefore show each receipt's position in the source: with three
                // entities and an empty second one, the list holds "Recibo-1" and "Recibo-3".
                int index = 0;

                // The entities come from CreateNominaObject_List, which uses the older
                // CFDLib.Entities payroll model, not the Nomina12 entities used by the Add
                // methods.
                foreach (CFDLib.Entities.NominaEntity itemNomina in CreateNominaObject_List(Comprobante))
                {
                    index += 1;

                    #region Deducciones.

                    // Each receipt is written into the table returned by
                    // CLS_SchemaTables.gRecibos(), which supplies the columns assigned below.
                    var dtRecibos = CLS_SchemaTables.gRecibos();
                    // The name is set before any row is added and is how callers tell receipts
                    // apart in the returned list.
                    dtRecibos.TableName = string.Format("Recibo-{0}", index);

                    // Only the container is null-checked. A null inner DeduccionEntity list throws
                    // here and makes the whole method return null.
                    if (itemNomina.DeduccionesEntity != null && itemNomina.DeduccionesEntity.DeduccionEntity.Count > 0)
                    {
                        foreach (CFDLib.Entities.DeduccionEntity itemDeduccion in itemNomina.DeduccionesEntity.DeduccionEntity)
                        {
                            var row = dtRecibos.NewRow();
                            // FillPayrollDataRow fills the receipt header columns of a new row
                            // from the comprobante, the payroll entity and the UUID. The
                            // section-specific columns are then set on the row it returns.
                            row = FillPayrollDataRow(Comprobante, itemNomina, dtRecibos.NewRow(), UUID);
                            // Section marks which of the four kinds a row holds, because all four
                            // share one table. Deductions are written first, then perceptions,
                            // overtime and disabilities.
                            row["Section"] = "Deduccion";
                            // Deductions and perceptions share the TipoDeccucion column. The
                            // Section value is what separates a deduction type from a perception
                            // type.
                            row["TipoDeccucion"] = itemDeduccion.TipoDeduccion; //TIPO DE DEDUCCIÓN
                            row["Concepto"] = itemDeduccion.Concepto; //DESCRIPCIÓN DE LA DEDUCCIÓN
                            row["Clave"] = itemDeduccion.Clave; //CLAVE DE LA DEDUCCIÓN
                            row["ImporteExento"] = itemDeduccion.ImporteExento; //IMPORTE EXENTO
                            row["ImporteGravado"] = itemDeduccion.ImporteGravado; //IMPORTE GRAVADO
                            // Every row in every section gets Col set to 1.
                            row["Col"] = 1;
                            dtRecibos.Rows.Add(row);
                        }
                    }

                    #endregion

                    #region Percepciones

                    // As with deductions, only the container is checked. A null PersepcionEntity
                    // list throws and turns the whole result into null.
                    if (itemNomina.PercepcionesEntity != null && itemNomina.PercepcionesEntity.PersepcionEntity.Count > 0)
                    {
                        foreach (CFDLib.Entities.PercepcionEntity itemPercepcion in itemNomina.PercepcionesEntity.PersepcionEntity)
                        {
                            var row = dtRecibos.NewRow();
                            row = FillPayrollDataRow(Comprobante, itemNomina, dtRecibos.NewRow(), UUID); //HEADER
                            row["Section"] = "Percepcion";
                            // The perception type goes into the same TipoDeccucion column that
                            // deduction rows use.
                            row["TipoDeccucion"] = itemPercepcion.TipoPercepcion; //TIPO DE PERCEPCIÓN
                            row["Concepto"] = itemPercepcion.Concepto; //DESCRIPCIÓN DE LA PERCEPCIÓN
                            row["Clave"] = itemPercepcion.Clave; //CLAVE DE LA PERCEPCIÓN
                            row["ImporteExento"] = itemPercepcion.ImporteExento; //IMPORTE EXENTO
                            row["ImporteGravado"] = itemPercepcion.ImporteGravado; //IMPORTE GRAVADO
                            row["Col"] = 1;
                            dtRecibos.Rows.Add(row);
                        }
                    }

                    #endregion

                    #region HorasExtra

                    // Overtime rows fill their own columns (Dias, HorasExtra, ImportePagado and
                    // TipoHoras) and leave the deduction and perception amount columns unset.
                    if (itemNomina.HorasExtraEntity != null && itemNomina.HorasExtraEntity.Count > 0)
                    {
                        foreach (CFDLib.Entities.HoraExtraEntity itemHora in itemNomina.HorasExtraEntity)
                        {
                            var row = dtRecibos.NewRow();
                            row = FillPayrollDataRow(Comprobante, itemNomina, dtRecibos.NewRow(), UUID); //HEADER
                            row["Section"] = "HorasExtra";
                            // In this older model, overtime is held directly on the payroll
                            // entity, not nested under each perception as in Nomina12.
                            row["Dias"] = itemHora.Dias; //DIAS
                            row["HorasExtra"] = itemHora.HorasExtra; //HORAS EXTRA
                            row["ImportePagado"] = itemHora.ImportePagado; //IMPORTE PAGADO
                            row["TipoHoras"] = itemHora.TipoHoras; //TIPO DE HORAS
                            row["Col"] = 1;
                            dtRecibos.Rows.Add(row);
                        }
                    }

                    #endregion

                    #region Incapacidad

                    // Disability rows set Descuento, DiasIncapacidad and TipoIncapacidad on top of
                    // the header columns.
                    if(itemNomina.IncapacidadEntity != null && itemNomina.IncapacidadEntity.Count > 0)
                    {
                        foreach (CFDLib.Entities.IncapacidadEntity itemIncapacidad in itemNomina.IncapacidadEntity)
                        {
                            var row = dtRecibos.NewRow();
                            row = FillPayrollDataRow(Comprobante, itemNomina, dtRecibos.NewRow(), UUID); //HEADER
                            row["Section"] = "Incapacidad";
                            row["Descuento"] = itemIncapacidad.Descuento; //DESCUENTO
                            row["DiasIncapacidad"] = itemIncapacidad.DiasIncapacidad; //DIAS INCAPACIDAD
                            row["TipoIncapacidad"] = itemIncapacidad.TipoIncapacidad; //TIPOS DE INCAPACIDAD
                            row["Col"] = 1;
                            dtRecibos.Rows.Add(row);
                        }
                    }

                    #endregion 

                    // A receipt with no deductions, perceptions, overtime or disabilities gives no
                    // table, even though it still advanced index.
                    if (dtRecibos.Rows.Count > 0) tables.Add(dtRecibos);
                }

                // An empty list means the comprobante had no payroll entity with any lines. It is
                // different from the null returned on failure.
                return tables;
            }
            catch (Exception)
            {
                // Any exception, even one from a single receipt, drops all tables built so far.
                // Callers must check for null before using the result.
                return null;
            }
        }
        #endregion
    }
}
