/*
 * Maps one payroll receipt onto a DataRow. FillPayrollDataRow takes the parsed voucher (cFD), its
 * payroll complement (nmn), a row whose columns are named by _SatRecursosResource_ keys, and the
 * XML file path, and writes into that row. Payroll dates, issuer and employee details come from
 * nmn, while folio, currency, payment terms, recipient and address come from cFD. Totals are
 * computed from nmn's perception, other-payment and deduction sums rather than read from the
 * voucher. Several columns get fixed values, and one is built by FormatStampText from values
 * already placed in the row, so the order of assignments matters.
 */
using System;
using System.Data;
using LORVAVEX.PROCNASA;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
using CFDLib.Entities.Complementos.Nomina12;
using CFDlibSerializer.Entities.Cfd32;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        #region Constructores

        /// <summary>
        /// Fills filaNomina in place and returns it. When Emisor, EntidadSNCF or Receptor is null,
        /// its columns are set to DBNull. When cFD.Receptor.Domicilio is missing, or TipoCambio
        /// can't be parsed, those columns are not written and keep whatever the row already held.
        /// cFD.Receptor and the first entry of cFD.Conceptos are read without checks, so both must
        /// exist.
        /// </summary>
        private DataRow FillPayrollDataRow(Comprobante cFD, NominaEntity nmn, DataRow filaNomina, string _RutaArchivoXML)
        {
            #region Id, DatosGenerales y DatosDomiciliarios
            //--------------------------------------------------------
            //DatosGenerales
            //--------------------------------------------------------
            filaNomina[_SatRecursosResource_.Version] = nmn.Version;                        //obj.Version
            filaNomina[_SatRecursosResource_.TipoNomina] = nmn.TipoNomina;                  //obj.TipoNomina
            // Dates earlier than 1 Jan 1753 are replaced by 1 Jan 1754. For example, a FechaPago
            // equal to DateTime.MinValue is stored as 1754-01-01, and any later date is stored
            // unchanged. The next two lines apply the same clamp.
            filaNomina[_SatRecursosResource_.Fecha_Nomina] = nmn.FechaPago < new DateTime(1753, 1, 1) ? new DateTime(1754, 1, 1) : nmn.FechaPago;                 //obj.FechaPago
            filaNomina[_SatRecursosResource_.FechaInicialPago] = nmn.FechaInicialPago < new DateTime(1753, 1, 1) ? new DateTime(1754, 1, 1) : nmn.FechaInicialPago;    //obj.FechaInicialPago
            filaNomina[_SatRecursosResource_.FechaFinalPago] = nmn.FechaFinalPago < new DateTime(1753, 1, 1) ? new DateTime(1754, 1, 1) : nmn.FechaFinalPago;      //obj.FechaFinalPago
            filaNomina[_SatRecursosResource_.NumDiasPagados] = nmn.NumDiasPagados;          //obj.NumDiasPagados

            //--------------------------------------------------------
            //Emisor
            //--------------------------------------------------------


            if (nmn.Emisor != null)
            {
                // A null string is replaced by Convert.ToString(DBNull.Value), which is an empty
                // string. So when the issuer exists but a field is absent, the column holds empty
                // text, not DBNull. Only the outer else branch stores real DBNull values.
                filaNomina[_SatRecursosResource_.CurpPatronal] = nmn.Emisor.Curp == null ? (Convert.ToString(DBNull.Value)) : nmn.Emisor.Curp;                                                 //obj.Emisor.Curp
                filaNomina[_SatRecursosResource_.RegPatronalEmisor] = nmn.Emisor.RegistroPatronal == null ? (Convert.ToString(DBNull.Value)) : nmn.Emisor.RegistroPatronal;               //obj.Emisor.RegistroPatronal
                filaNomina[_SatRecursosResource_.RfcPatronal] = nmn.Emisor.RfcPatronOrigen == null ? (Convert.ToString(DBNull.Value)) : nmn.Emisor.RfcPatronOrigen;                           //obj.Emisor.RfcPatronOrigen

                //Dependencia
                if (nmn.Emisor.EntidadSNCF != null)
                {
                    filaNomina[_SatRecursosResource_.Origen_Recurso] = nmn.Emisor.EntidadSNCF.OrigenRecurso == null ? (Convert.ToString(DBNull.Value)) : nmn.Emisor.EntidadSNCF.OrigenRecurso;                                      //obj.Emisor.EntidadSNCF.OrigenRecurso
                    // A MontoRecursoPropio of zero is stored as DBNull, and any non-zero amount is
                    // stored as the decimal itself. Unlike the salary columns further down, zero
                    // never reaches the row here.
                    filaNomina[_SatRecursosResource_.Monto_Recurso_Propio] = nmn.Emisor.EntidadSNCF.MontoRecursoPropio == 0.00M ? (object)DBNull.Value : nmn.Emisor.EntidadSNCF.MontoRecursoPropio;    //obj.Emisor.EntidadSNCF.MontoRecursoPropio
                }
                else
                {
                    // With no EntidadSNCF node, both resource columns are still set, to DBNull, so
                    // they are written on every path where Emisor exists.
                    filaNomina[_SatRecursosResource_.Origen_Recurso] = DBNull.Value;
                    filaNomina[_SatRecursosResource_.Monto_Recurso_Propio] = DBNull.Value;
                }
            }
            else
            {
                // With no Emisor node, every issuer and resource column gets DBNull, so the same
                // five columns are written as in the branch above.
                filaNomina[_SatRecursosResource_.CurpPatronal] = DBNull.Value;
                filaNomina[_SatRecursosResource_.RegPatronalEmisor] = DBNull.Value;
                filaNomina[_SatRecursosResource_.RfcPatronal] = DBNull.Value;
                filaNomina[_SatRecursosResource_.Origen_Recurso] = DBNull.Value;
                filaNomina[_SatRecursosResource_.Monto_Recurso_Propio] = DBNull.Value;

            }
            //--------------------------------------------------------
            //Receptor
            //--------------------------------------------------------

            if (nmn.Receptor != null)
            {
                filaNomina[_SatRecursosResource_.CurpEmpleado] = nmn.Receptor.Curp == null ? (Convert.ToString(DBNull.Value)) : nmn.Receptor.Curp;                                               //obj.Receptor.Curp
                filaNomina[_SatRecursosResource_.NoSeguroSocial] = nmn.Receptor.NumSeguridadSocial == null ? (Convert.ToString(DBNull.Value)) : nmn.Receptor.NumSeguridadSocial;           //obj.Receptor.NumSeguridadSocial
                // The employment start date gets the same pre-1753 clamp as the payroll dates.
                filaNomina[_SatRecursosResource_.FechaIniRelLab] = nmn.Receptor.FechaInicioRelLaboral < new DateTime(1753, 1, 1) ? new DateTime(1754, 1, 1) : nmn.Receptor.FechaInicioRelLaboral;      //obj.Receptor.FechaInicioRelLaboral
                filaNomina[_SatRecursosResource_.Antiguedad] = nmn.Receptor.Antigüedad == null ? (Convert.ToString(DBNull.Value)) : nmn.Receptor.Antigüedad;                                     //obj.Receptor.Antigüedad
                filaNomina[_SatRecursosResource_.TipoContrato] = nmn.Receptor.TipoContrato == null ? (Convert.ToString(DBNull.Value)) : nmn.Receptor.TipoContrato;                           //obj.Receptor.TipoContrato
                filaNomina[_SatRecursosResource_.Sindicalizado] = nmn.Receptor.Sindicalizado == null ? (Convert.ToString(DBNull.Value)) : nmn.Receptor.Sindicalizado;                        //obj.Receptor.Sindicalizado
                filaNomina[_SatRecursosResource_.TipoJornada] = nmn.Receptor.TipoJornada == null ? (Convert.ToString(DBNull.Value)) : nmn.Receptor.TipoJornada;                              //obj.Receptor.TipoJornada
                filaNomina[_SatRecursosResource_.TipoRegimen] = nmn.Receptor.TipoRegimen == null ? (Convert.ToString(DBNull.Value)) : nmn.Receptor.TipoRegimen;                              //obj.Receptor.TipoRegimen
                filaNomina[_SatRecursosResource_.NoEmpleado] = nmn.Receptor.NumEmpleado == null ? (Convert.ToString(DBNull.Value)) : nmn.Receptor.NumEmpleado;                              //obj.Receptor.NumEmpleado
                filaNomina[_SatRecursosResource_.Departamento] = nmn.Receptor.Departamento == null ? (Convert.ToString(DBNull.Value)) : nmn.Receptor.Departamento;                           //obj.Receptor.Departamento
                // Puesto is the only employee text passed through Funciones.sqlEscape before it is
                // stored. A null Puesto still becomes empty text, like its neighbours.
                filaNomina[_SatRecursosResource_.Puesto] = nmn.Receptor.Puesto == null ? (Convert.ToString(DBNull.Value)) : Funciones.sqlEscape(nmn.Receptor.Puesto);                          //obj.Receptor.Puesto
                filaNomina[_SatRecursosResource_.RiesgoPuesto] = nmn.Receptor.RiesgoPuesto == null ? (Convert.ToString(DBNull.Value)) : nmn.Receptor.RiesgoPuesto;                           //obj.Receptor.RiesgoPuesto
                filaNomina[_SatRecursosResource_.PeriodicidadPago] = nmn.Receptor.PeriodicidadPago == null ? (Convert.ToString(DBNull.Value)) : nmn.Receptor.PeriodicidadPago;               //obj.Receptor.PeriodicidadPago
                filaNomina[_SatRecursosResource_.Banco] = nmn.Receptor.Banco == null ? (Convert.ToString(DBNull.Value)) : nmn.Receptor.Banco;                                                 //obj.Receptor.Banco
                filaNomina[_SatRecursosResource_.CuentaBancaria] = nmn.Receptor.CuentaBancaria == null ? (Convert.ToString(DBNull.Value)) : nmn.Receptor.CuentaBancaria;                    //obj.Receptor.CuentaBancaria
                // A zero salary stays 0.00M, so while Receptor exists the salary columns never
                // hold DBNull. The next line follows the same rule.
                filaNomina[_SatRecursosResource_.SalarioApor] = nmn.Receptor.SalarioBaseCotApor == 0.00M ? 0.00M : nmn.Receptor.SalarioBaseCotApor;                                          //obj.Receptor.SalarioBaseCotApor
                filaNomina[_SatRecursosResource_.SalarioDiario] = nmn.Receptor.SalarioDiarioIntegrado == 0.00M ? 0.00M : nmn.Receptor.SalarioDiarioIntegrado;                           //obj.Receptor.SalarioDiarioIntegrado
                filaNomina[_SatRecursosResource_.EntidadFedSvcMed] = nmn.Receptor.ClaveEntFed == null ? (Convert.ToString(DBNull.Value)) : nmn.Receptor.ClaveEntFed;                        //obj.Receptor.ClaveEntFed
            }
            else
            {
                // Receptor absent: every employee column receives DBNull. NoEmpleado is read back
                // later for FormatStampText, and there its DBNull turns into an empty string
                // through ToString().
                filaNomina[_SatRecursosResource_.CurpEmpleado] = DBNull.Value;                                                    //obj.Receptor.Curp
                filaNomina[_SatRecursosResource_.NoSeguroSocial] = DBNull.Value;                                                 //obj.Receptor.NumSeguridadSocial
                filaNomina[_SatRecursosResource_.FechaIniRelLab] = DBNull.Value;                                                 //obj.Receptor.FechaInicioRelLaboral
                filaNomina[_SatRecursosResource_.Antiguedad] = DBNull.Value;                                                     //obj.Receptor.Antigüedad
                filaNomina[_SatRecursosResource_.TipoContrato] = DBNull.Value;                                                   //obj.Receptor.TipoContrato
                filaNomina[_SatRecursosResource_.Sindicalizado] = DBNull.Value;                                                  //obj.Receptor.Sindicalizado
                filaNomina[_SatRecursosResource_.TipoJornada] = DBNull.Value;                                                    //obj.Receptor.TipoJornada
                filaNomina[_SatRecursosResource_.TipoRegimen] = DBNull.Value;                                                    //obj.Receptor.TipoRegimen
                filaNomina[_SatRecursosResource_.NoEmpleado] = DBNull.Value;                                                     //obj.Receptor.NumEmpleado
                filaNomina[_SatRecursosResource_.Departamento] = DBNull.Value;                                                   //obj.Receptor.Departamento
                filaNomina[_SatRecursosResource_.Puesto] = DBNull.Value;                                                         //obj.Receptor.Puesto
                filaNomina[_SatRecursosResource_.RiesgoPuesto] = DBNull.Value;                                                   //obj.Receptor.RiesgoPuesto
                filaNomina[_SatRecursosResource_.PeriodicidadPago] = DBNull.Value;                                               //obj.Receptor.PeriodicidadPago
                filaNomina[_SatRecursosResource_.Banco] = DBNull.Value;                                                          //obj.Receptor.Banco
                filaNomina[_SatRecursosResource_.CuentaBancaria] = DBNull.Value;                                                 //obj.Receptor.CuentaBancaria
                filaNomina[_SatRecursosResource_.SalarioApor] = DBNull.Value;                                                    //obj.Receptor.SalarioBaseCotApor
                filaNomina[_SatRecursosResource_.SalarioDiario] = DBNull.Value;                                                  //obj.Receptor.SalarioDiarioIntegrado
                filaNomina[_SatRecursosResource_.EntidadFedSvcMed] = DBNull.Value;                                               //obj.Receptor.ClaveEntFed

                //--------------------------------------------------------
                //ReceptorCatalogosInformacionExtranjerosSubcontratacion
                //--------------------------------------------------------
                filaNomina[_SatRecursosResource_.BancoEmisorExtranjeroID] = DBNull.Value;
                // The two foreign/subcontracting columns are written only in this branch. When
                // Receptor exists, this method does not touch them.
                filaNomina[_SatRecursosResource_.ClaveInformacionExtranjeroSubcontratacion] = DBNull.Value;
            }

            #endregion

            #region Comprobante
            // Folio joins serie and folio, e.g. serie "A" and folio "123" give "A123". The two
            // parts are also stored separately in the next two columns.
            filaNomina[_SatRecursosResource_.Folio] = cFD.serie + cFD.folio;            //obj.Folio
            filaNomina[_SatRecursosResource_.FolioF] = cFD.folio;                       //obj.FoliF
            filaNomina[_SatRecursosResource_.SerieF] = cFD.serie;                       //obj.SerieF
            // RefFactId is always 1 for rows filled by this method.
            filaNomina[_SatRecursosResource_.RefFactId] = 1;                            //obj.RefFactID
            filaNomina[_SatRecursosResource_.Moneda] = cFD.Moneda;                      //obj.Receptor.TipoMoneda

            if (cFD.TipoCambio != null && !string.IsNullOrEmpty(cFD.TipoCambio.ToString()))
            {
                double _v = new double();
                if (double.TryParse(cFD.TipoCambio.ToString(), out _v))
                {
                    filaNomina[_SatRecursosResource_.TipoCambio] = Convert.ToDouble(cFD.TipoCambio);
                }
            }
            // TipoComprobante is always DBNull here.
            filaNomina[_SatRecursosResource_.TipoComprobante] = DBNull.Value;
            filaNomina[_SatRecursosResource_.MetodoPago] = cFD.metodoDePago;            //obj.MetodoPago
            filaNomina[_SatRecursosResource_.CondicionesPago] = cFD.condicionesDePago;  //obj.CondicionesPago
            filaNomina[_SatRecursosResource_.FormaPago] = cFD.formaDePago;              //obj.FormaDePago

            #endregion
            #region Receptor
            // cFD.Receptor is dereferenced without a null check, so a voucher without a recipient
            // throws NullReferenceException here. RfcRazonSocial is also read back from the row
            // for FormatStampText further down.
            filaNomina[_SatRecursosResource_.RfcRazonSocial] = cFD.Receptor.rfc;       //obj.Receptor.Rfc
            filaNomina[_SatRecursosResource_.RazonNombre] = cFD.Receptor.nombre;       //obj.Receptor.RazonNombre   

            // Without a Domicilio, none of the address columns are written and they keep their
            // previous contents.
            if (cFD.Receptor.Domicilio != null)
            {
                filaNomina[_SatRecursosResource_.DomFiscNombreCalle] = cFD.Receptor.Domicilio.calle;                //obj.Receptor.DomFiscNombreCalle
                filaNomina[_SatRecursosResource_.DomFiscNumExterior] = cFD.Receptor.Domicilio.noExterior;           //obj.Receptor.DomFiscNumExterior
                filaNomina[_SatRecursosResource_.DomFiscNumInterior] = cFD.Receptor.Domicilio.noInterior;           //obj.Receptor.DomFiscNumInterior
                filaNomina[_SatRecursosResource_.DomFiscCodPostal] = cFD.Receptor.Domicilio.referencia;             //obj.Receptor.DomFiscCodPostal

                filaNomina[_SatRecursosResource_.DomFiscColonia] = cFD.Receptor.Domicilio.colonia;                 //obj.Receptor.DomFiscColonia  
                filaNomina[_SatRecursosResource_.DomFiscLocalidadId] = cFD.Receptor.Domicilio.localidad;           //obj.Receptor.DomFiscLocalidadID
                filaNomina[_SatRecursosResource_.DomFiscMunicipioId] = cFD.Receptor.Domicilio.municipio;           //obj.Receptor.DomFiscMunicipioID

                filaNomina[_SatRecursosResource_.DomFiscEstadoId] = cFD.Receptor.Domicilio.estado;                 //obj.Receptor.DomFiscEstadoID
                filaNomina[_SatRecursosResource_.DomFiscPaisId] = cFD.Receptor.Domicilio.pais;                     //obj.Receptor.DomFiscPaisID

                filaNomina[_SatRecursosResource_.DomFiscCodPost] = cFD.Receptor.Domicilio.codigoPostal;            //obj.Receptor.DomFiscCodPost
            }

            // RefUsoCfdiId is always DBNull.
            filaNomina[_SatRecursosResource_.RefUsoCfdiId] = DBNull.Value;


            #endregion
            #region Totales

            // SubTotal is TotalPercepciones plus TotalOtrosPagos. For example, 10,000.00 in
            // perceptions and 500.00 in other payments give 10,500.00.
            filaNomina[_SatRecursosResource_.SubTotal] = nmn.TotalPercepciones + nmn.TotalOtrosPagos;               //obj.SubTotal 
            filaNomina[_SatRecursosResource_.DescuentoTasaXPais] = DBNull.Value;                                     //obj.DescuentoTasaXPais
            filaNomina[_SatRecursosResource_.Descuento] = "No existe";                                            //obj.Descuento
            // Total subtracts TotalDeducciones from the same sum. With 1,500.00 in deductions, the
            // example above gives 9,000.00. The voucher's own subtotal and total are not
            // consulted.
            filaNomina[_SatRecursosResource_.Total] = nmn.TotalPercepciones + nmn.TotalOtrosPagos - nmn.TotalDeducciones; //obj.Total
            // Stores the description of the first concept. Conceptos must have at least one
            // element, or the index throws. FormatStampText reads this value back from the row on
            // the next step, so this assignment must stay above it.
            filaNomina[_SatRecursosResource_.TotalIVA] = cFD.Conceptos[0].descripcion;
            #endregion

            #region Emisor
            // FormatStampText gets three values read back from the row: the recipient RFC, the
            // employee number and the concept description, each trimmed and with DBNull turned
            // into empty text by ToString(). It also gets nmn's FechaInicialPago and
            // FechaFinalPago, which are the raw values rather than the clamped ones written
            // earlier, and the XML path. Its result goes to emisorRefRegimenFiscalID. Moving any
            // of those three earlier assignments below this line would pass stale or empty values.
            filaNomina[_SatRecursosResource_.emisorRefRegimenFiscalID] = this.FormatStampText(filaNomina[_SatRecursosResource_.RfcRazonSocial].ToString().Trim(), filaNomina[_SatRecursosResource_.NoEmpleado].ToString().Trim(), nmn.FechaInicialPago, nmn.FechaFinalPago, filaNomina[_SatRecursosResource_.TotalIVA].ToString().Trim(), _RutaArchivoXML);
            // The remaining issuer columns get the fixed text "STP" rather than voucher data.
            filaNomina[_SatRecursosResource_.EmisorLugarExpedicion] = "STP";
            filaNomina[_SatRecursosResource_.emisorRegimenFiscalDescrip] = "STP";
            filaNomina[_SatRecursosResource_.emisorRegimenFiscaldclave] = "STP";


            #endregion

            #region cfdAdicional

            // The retention and stamp columns are also filled with the fixed text "STP".
            filaNomina[_SatRecursosResource_.IVARetenidoIva] = "STP";
            filaNomina[_SatRecursosResource_.ISRRetenidoisr] = "STP";
            filaNomina[_SatRecursosResource_.RfcCadenaOriginalTimbreSAT] = "STP";
            filaNomina[_SatRecursosResource_.TotalOtrosImpuestosRetenidosIva] = "STP";
            #endregion




            // Returns the same DataRow instance that was passed in, now filled.
            return filaNomina;


        }
        #endregion

    }
}
