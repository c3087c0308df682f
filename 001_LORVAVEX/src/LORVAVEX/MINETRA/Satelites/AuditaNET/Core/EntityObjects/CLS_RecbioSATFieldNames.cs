/*
 * Supplies the SAT-side column names for a receipt record in two forms that carry the same
 * strings: compile-time constants in DataBaseFieldNames, and overrides of the inherited
 * CLS_ReciboInfo.FieldNames properties. Because the properties are overrides, code that reads
 * column names through a base FieldNames reference gets these strings when it is handed an
 * instance of this class. Most names are the member name with "SAT" appended. Id maps to
 * "NUM_DOC", and the Jubilacion and Separacion entries shorten their prefix to "Jub" and "Sep".
 * The override bodies repeat the literals instead of referring to the constants, so the two lists
 * must be kept in step by hand.
 */
using System;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    /// <summary>
    /// Deriving from CLS_ReciboInfo.FieldNames lets an instance be passed wherever that base type
    /// is expected. Each override below replaces one inherited column name with its SAT column and
    /// holds no state, so one instance can be shared freely.
    /// </summary>
    public class CLS_RecbioSATFieldNames:CLS_ReciboInfo.FieldNames
    {
        /// <summary>
        /// Constants here can be used where C# requires a compile-time value, such as switch case
        /// labels or attribute arguments, which the instance properties below cannot. Each constant
        /// holds the same string as the override of the same name.
        /// </summary>
        public class DataBaseFieldNames
        {
            /// <summary>
            /// Id is the only entry without the SAT suffix. It uses the same "NUM_DOC" key column
            /// name as the impuestos, registro and sucursal classes in this folder.
            /// </summary>
            public const string Id = "NUM_DOC";
            /// <summary>
            /// From here on, each value is the constant's own name followed by "SAT". For example,
            /// Series_Folios becomes "Series_FoliosSAT", keeping the underscore. Exceptions are
            /// noted where they occur.
            /// </summary>
            public const string Series_Folios = "Series_FoliosSAT";
            public const string IdOperation = "IdOperationSAT";
            /// <summary>
            /// Serie and Folio are separate columns from the combined Series_Folios above, each
            /// with its own SAT name.
            /// </summary>
            public const string Serie = "SerieSAT";
            public const string Folio = "FolioSAT";
            public const string Sucursal = "SucursalSAT";
            public const string Moneda = "MonedaSAT";
            /// <summary>
            /// The column string keeps the lower-case "de" in "TipodeCambioSAT", which matters to
            /// any case-sensitive column lookup.
            /// </summary>
            public const string TipodeCambio = "TipodeCambioSAT";
            public const string Version = "VersionSAT";
            public const string NoControl = "NoControlSAT";
            /// <summary>
            /// Acronym names keep their capitals and take the suffix directly: RFC gives "RFCSAT",
            /// and CURP below gives "CURPSAT".
            /// </summary>
            public const string RFC = "RFCSAT";
            public const string RazonSocial = "RazonSocialSAT";
            /// <summary>
            /// The address columns from Calle through CodigoPostal follow the plain pattern; for
            /// example, CodigoPostal is stored as "CodigoPostalSAT".
            /// </summary>
            public const string Calle = "CalleSAT";
            public const string NoExterior = "NoExteriorSAT";
            public const string NoInterior = "NoInteriorSAT";
            public const string Referencia = "ReferenciaSAT";
            public const string Colonia = "ColoniaSAT";
            public const string Localidad = "LocalidadSAT";
            public const string Municipio = "MunicipioSAT";
            public const string Estado = "EstadoSAT";
            public const string Pais = "PaisSAT";
            public const string CodigoPostal = "CodigoPostalSAT";
            public const string Email = "EmailSAT";
            public const string Subtotal = "SubtotalSAT";
            public const string IVAImporte = "IVAImporteSAT";
            public const string Total = "TotalSAT";
            /// <summary>
            /// The block from RegistroPatronal to ImportePagadoHorasExtra also follows the plain
            /// pattern. TipoPercepcion_Deduccion keeps its underscore, giving
            /// "TipoPercepcion_DeduccionSAT".
            /// </summary>
            public const string RegistroPatronal = "RegistroPatronalSAT";
            public const string NumEmpleado = "NumEmpleadoSAT";
            public const string CURP = "CURPSAT";
            public const string TipoRegimen = "TipoRegimenSAT";
            public const string NumSeguridadSocial = "NumSeguridadSocialSAT";
            public const string FechaPago = "FechaPagoSAT";
            public const string FechaInicialPago = "FechaInicialPagoSAT";
            public const string FechaFinalPago = "FechaFinalPagoSAT";
            public const string NumDiasPagados = "NumDiasPagadosSAT";
            public const string Departamento = "DepartamentoSAT";
            public const string CLABE = "CLABESAT";
            public const string Banco = "BancoSAT";
            public const string FechaInicioRelLaboral = "FechaInicioRelLaboralSAT";
            public const string Antiguedad = "AntiguedadSAT";
            public const string Puesto = "PuestoSAT";
            public const string TipoContrato = "TipoContratoSAT";
            public const string TipoJornada = "TipoJornadaSAT";
            public const string PeriodicidadPago = "PeriodicidadPagoSAT";
            public const string SalarioBaseCotApor = "SalarioBaseCotAporSAT";
            public const string RiesgoPuesto = "RiesgoPuestoSAT";
            public const string SalarioDiarioIntegrado = "SalarioDiarioIntegradoSAT";
            public const string TipoMovimiento = "TipoMovimientoSAT";
            public const string TipoPercepcion_Deduccion = "TipoPercepcion_DeduccionSAT";
            public const string Clave = "ClaveSAT";
            public const string Concepto = "ConceptoSAT";
            public const string ImporteGravado = "ImporteGravadoSAT";
            public const string ImporteExento = "ImporteExentoSAT";
            public const string DiasIncapacidad = "DiasIncapacidadSAT";
            public const string TipoIncapacidad = "TipoIncapacidadSAT";
            public const string DescuentoIncapacidad = "DescuentoIncapacidadSAT";
            public const string DiasHorasExtra = "DiasHorasExtraSAT";
            public const string TipoHorasExtra = "TipoHorasExtraSAT";
            public const string HorasExtra = "HorasExtraSAT";
            public const string ImportePagadoHorasExtra = "ImportePagadoHorasExtraSAT";
            /// <summary>
            /// Procesado, IdBitacora and ErrorMessage use the same suffix rule as the data columns,
            /// so they are addressed the same way.
            /// </summary>
            public const string Procesado = "ProcesadoSAT";
            public const string IdBitacora = "IdBitacoraSAT";
            public const string ErrorMessage = "ErrorMessageSAT";
            public const string MetodoPago = "MetodoPagoSAT";
            public const string CondicionesDePago = "CondicionesDePagoSAT";
            public const string FormaPago = "FormaPagoSAT";
            public const string ClaveNomina = "ClaveNominaSAT";
            public const string ConceptoPago = "ConceptoPagoSAT";
            /// <summary>
            /// ComprobanteId and ComprobanteBookId each add "SAT" to the whole name, giving
            /// "ComprobanteIdSAT" and "ComprobanteBookIdSAT".
            /// </summary>
            public const string ComprobanteId = "ComprobanteIdSAT";
            public const string ComprobanteBookId = "ComprobanteBookIdSAT";
            public const string IsCanceled = "IsCanceledSAT";
            public const string IsInZalrevik = "IsInZalrevikSAT";
            /// <summary>
            /// The constants from CuentaBancaria onward match the overrides written in expanded
            /// getter form near the end of the class.
            /// </summary>
            public const string CuentaBancaria = "CuentaBancariaSAT";
            public const string TipoNomina = "TipoNominaSAT";
            public const string EmisorCurp = "EmisorCurpSAT";
            public const string RfcPatronOrigen = "RfcPatronOrigenSAT";
            public const string OrigenRecurso = "OrigenRecursoSAT";
            public const string MontoRecursoPropio = "MontoRecursoPropioSAT";
            public const string Sindicalizado = "SindicalizadoSAT";
            public const string ClaveEntFed = "ClaveEntFedSAT";
            public const string SubRFCLabora = "SubRFCLaboraSAT";
            public const string SubPorcentajeTiempo = "SubPorcentajeTiempoSAT";
            public const string AccionValorMercado = "AccionValorMercadoSAT";
            public const string AccionPrecioAlOtorgarse = "AccionPrecioAlOtorgarseSAT";
            /// <summary>
            /// Jubilacion entries shorten the prefix in the column. JubilacionMontoDiario gives
            /// "JubMontoDiarioSAT", not "JubilacionMontoDiarioSAT", so these columns cannot be
            /// built by appending SAT to the constant name.
            /// </summary>
            public const string JubilacionTotalPagado = "JubTotalPagadoSAT";
            /// <summary>
            /// The identifier JubilacionTotalPacialidad and its value "JubTotalParcialidadSAT"
            /// differ by more than the shortened prefix, so search for the value string when
            /// tracing this column.
            /// </summary>
            public const string JubilacionTotalPacialidad = "JubTotalParcialidadSAT";
            public const string JubilacionMontoDiario = "JubMontoDiarioSAT";
            public const string JubilacionIngresoAcumulable = "JubIngresoAcumulableSAT";
            public const string JubilacionIngresoNoAcumulable = "JubIngresoNoAcumulableSAT";
            /// <summary>
            /// Separacion entries are shortened the same way; for example,
            /// SeparacionNumAniosServicio gives "SepNumAniosServicioSAT".
            /// </summary>
            public const string SeparacionTotalPagado = "SepTotalPagadoSAT";
            public const string SeparacionNumAniosServicio = "SepNumAniosServicioSAT";
            public const string SeparacionUltimoSueldoMensOrd = "SepUltimoSueldoMensOrdSAT";
            public const string SeparacionIngresoAcumulable = "SepIngresoAcumulableSAT";
            public const string SeparacionIngresoNoAcumulable = "SepIngresoNoAcumulableSAT";
            /// <summary>
            /// From TipoOtroPago on, the OtroPago and Compensacion entries go back to the full name
            /// plus "SAT".
            /// </summary>
            public const string TipoOtroPago = "TipoOtroPagoSAT";
            public const string OtroPagoClave = "OtroPagoClaveSAT";
            public const string OtroPagoConcepto = "OtroPagoConceptoSAT";
            public const string OtroPagoImporte = "OtroPagoImporteSAT";
            public const string OtroPagoSubsidioCausado = "OtroPagoSubsidioCausadoSAT";
            public const string CompensacionSaldoAFavor = "CompensacionSaldoAFavorSAT";
            public const string CompensacionAnio = "CompensacionAnioSAT";
            public const string CompensacionRemanenteSalFav = "CompensacionRemanenteSalFavSAT";
            public const string ImporteMonetario = "ImporteMonetarioSAT";
            public const string DeduccionImporte = "DeduccionImporteSAT";
        }

        /// <summary>
        /// These are one-line overrides, listed mostly alphabetically. Each returns the same
        /// literal as the DataBaseFieldNames constant of the same name. Since the literal is typed
        /// again rather than taken from the constant, renaming a column means editing both places.
        /// The order of the overrides has no effect on behavior.
        /// </summary>
        public override string Antiguedad { get { return "AntiguedadSAT"; } }
        public override string Banco { get { return "BancoSAT"; } }
        public override string Calle { get { return "CalleSAT"; } }
        public override string CLABE { get { return "CLABESAT"; } }
        public override string Clave { get { return "ClaveSAT"; } }
        public override string ClaveNomina { get { return "ClaveNominaSAT"; } }
        public override string CodigoPostal { get { return "CodigoPostalSAT"; } }
        public override string Colonia { get { return "ColoniaSAT"; } }
        public override string ComprobanteBookId { get { return "ComprobanteBookIdSAT"; } }
        public override string ComprobanteId { get { return "ComprobanteIdSAT"; } }
        public override string Concepto { get { return "ConceptoSAT"; } }
        public override string ConceptoPago { get { return "ConceptoPagoSAT"; } }
        public override string CondicionesDePago { get { return "CondicionesDePagoSAT"; } }
        public override string CURP { get { return "CURPSAT"; } }
        public override string Departamento { get { return "DepartamentoSAT"; } }
        public override string DescuentoIncapacidad { get { return "DescuentoIncapacidadSAT"; } }
        public override string DiasHorasExtra { get { return "DiasHorasExtraSAT"; } }
        public override string DiasIncapacidad { get { return "DiasIncapacidadSAT"; } }
        public override string Email { get { return "EmailSAT"; } }
        public override string ErrorMessage { get { return "ErrorMessageSAT"; } }
        public override string Estado { get { return "EstadoSAT"; } }
        public override string FechaFinalPago { get { return "FechaFinalPagoSAT"; } }
        public override string FechaInicialPago { get { return "FechaInicialPagoSAT"; } }
        public override string FechaInicioRelLaboral { get { return "FechaInicioRelLaboralSAT"; } }
        public override string FechaPago { get { return "FechaPagoSAT"; } }
        public override string Folio { get { return "FolioSAT"; } }
        public override string FormaPago { get { return "FormaPagoSAT"; } }
        public override string HorasExtra { get { return "HorasExtraSAT"; } }
        /// <summary>
        /// Id is the one override without the SAT suffix; it returns "NUM_DOC".
        /// </summary>
        public override string Id { get { return "NUM_DOC"; } }
        public override string IdBitacora { get { return "IdBitacoraSAT"; } }
        public override string IdOperation { get { return "IdOperationSAT"; } }
        public override string ImporteExento { get { return "ImporteExentoSAT"; } }
        public override string ImporteGravado { get { return "ImporteGravadoSAT"; } }
        public override string ImportePagadoHorasExtra { get { return "ImportePagadoHorasExtraSAT"; } }
        public override string IsCanceled { get { return "IsCanceledSAT"; } }
        /// <summary>
        /// IsInZalrevik keeps the full member name before the suffix: "IsInZalrevikSAT".
        /// </summary>
        public override string IsInZalrevik { get { return "IsInZalrevikSAT"; } }
        public override string IVAImporte { get { return "IVAImporteSAT"; } }
        public override string Localidad { get { return "LocalidadSAT"; } }
        public override string MetodoPago { get { return "MetodoPagoSAT"; } }
        public override string Moneda { get { return "MonedaSAT"; } }
        public override string Municipio { get { return "MunicipioSAT"; } }
        public override string NoControl { get { return "NoControlSAT"; } }
        public override string NoExterior { get { return "NoExteriorSAT"; } }
        public override string NoInterior { get { return "NoInteriorSAT"; } }
        public override string NumDiasPagados { get { return "NumDiasPagadosSAT"; } }
        public override string NumSeguridadSocial { get { return "NumSeguridadSocialSAT"; } }
        /// <summary>
        /// NumEmpleado comes after NumSeguridadSocial and breaks the alphabetical run; this is
        /// harmless, since each property is independent.
        /// </summary>
        public override string NumEmpleado { get { return "NumEmpleadoSAT"; } }
        public override string Pais { get { return "PaisSAT"; } }
        public override string PeriodicidadPago { get { return "PeriodicidadPagoSAT"; } }
        public override string Procesado { get { return "ProcesadoSAT"; } }
        public override string Puesto { get { return "PuestoSAT"; } }
        public override string RazonSocial { get { return "RazonSocialSAT"; } }
        public override string Referencia { get { return "ReferenciaSAT"; } }
        public override string RegistroPatronal { get { return "RegistroPatronalSAT"; } }
        /// <summary>
        /// The acronym stays upper case, as in the constant: "RFCSAT".
        /// </summary>
        public override string RFC { get { return "RFCSAT"; } }
        public override string RiesgoPuesto { get { return "RiesgoPuestoSAT"; } }
        public override string SalarioBaseCotApor { get { return "SalarioBaseCotAporSAT"; } }
        public override string SalarioDiarioIntegrado { get { return "SalarioDiarioIntegradoSAT"; } }
        public override string Serie { get { return "SerieSAT"; } }
        public override string Series_Folios { get { return "Series_FoliosSAT"; } }
        public override string Subtotal { get { return "SubtotalSAT"; } }
        public override string Sucursal { get { return "SucursalSAT"; } }
        public override string TipoContrato { get { return "TipoContratoSAT"; } }
        public override string TipodeCambio { get { return "TipodeCambioSAT"; } }
        public override string TipoHorasExtra { get { return "TipoHorasExtraSAT"; } }
        public override string TipoIncapacidad { get { return "TipoIncapacidadSAT"; } }
        public override string TipoJornada { get { return "TipoJornadaSAT"; } }
        public override string TipoMovimiento { get { return "TipoMovimientoSAT"; } }
        public override string TipoPercepcion_Deduccion { get { return "TipoPercepcion_DeduccionSAT"; } }
        public override string TipoRegimen { get { return "TipoRegimenSAT"; } }
        public override string Total { get { return "TotalSAT"; } }
        public override string Version { get { return "VersionSAT"; } }

        /// <summary>
        /// From here, each override uses expanded getter form. Behavior is the same as the one-line
        /// form above: a fixed literal is returned on every read.
        /// </summary>
        public override string CuentaBancaria
        {
            get
            {
                return "CuentaBancariaSAT";
            }
        }

        /// <summary>
        /// TipoNomina returns "TipoNominaSAT", matching DataBaseFieldNames.TipoNomina.
        /// </summary>
        public override string TipoNomina
        {
            get
            {
                return "TipoNominaSAT";
            }
        }

        /// <summary>
        /// EmisorCurp uses mixed case, "EmisorCurpSAT", unlike the upper-case "CURPSAT" column, so
        /// the two are distinct columns.
        /// </summary>
        public override string EmisorCurp
        {
            get
            {
                return "EmisorCurpSAT";
            }
        }

        public override string RfcPatronOrigen
        {
            get
            {
                return "RfcPatronOrigenSAT";
            }
        }

        public override string OrigenRecurso
        {
            get
            {
                return "OrigenRecursoSAT";
            }
        }

        public override string MontoRecursoPropio
        {
            get
            {
                return "MontoRecursoPropioSAT";
            }
        }

        public override string Sindicalizado
        {
            get
            {
                return "SindicalizadoSAT";
            }
        }

        public override string ClaveEntFed
        {
            get
            {
                return "ClaveEntFedSAT";
            }
        }

        public override string SubRFCLabora
        {
            get
            {
                return "SubRFCLaboraSAT";
            }
        }

        public override string SubPorcentajeTiempo
        {
            get
            {
                return "SubPorcentajeTiempoSAT";
            }
        }

        public override string AccionValorMercado
        {
            get
            {
                return "AccionValorMercadoSAT";
            }
        }

        public override string AccionPrecioAlOtorgarse
        {
            get
            {
                return "AccionPrecioAlOtorgarseSAT";
            }
        }

        /// <summary>
        /// The Jubilacion properties return the shortened "Jub" columns; for example, reading
        /// JubilacionTotalPagado gives "JubTotalPagadoSAT".
        /// </summary>
        public override string JubilacionTotalPagado
        {
            get
            {
                return "JubTotalPagadoSAT";
            }
        }

        /// <summary>
        /// The property name and its column "JubTotalParcialidadSAT" do not match letter for
        /// letter, so a text search by name will not find the column.
        /// </summary>
        public override string JubilacionTotalPacialidad
        {
            get
            {
                return "JubTotalParcialidadSAT";
            }
        }

        public override string JubilacionMontoDiario
        {
            get
            {
                return "JubMontoDiarioSAT";
            }
        }

        public override string JubilacionIngresoAcumulable
        {
            get
            {
                return "JubIngresoAcumulableSAT";
            }
        }

        public override string JubilacionIngresoNoAcumulable
        {
            get
            {
                return "JubIngresoNoAcumulableSAT";
            }
        }

        /// <summary>
        /// The Separacion properties likewise return "Sep"-prefixed columns; for example,
        /// SeparacionTotalPagado gives "SepTotalPagadoSAT".
        /// </summary>
        public override string SeparacionTotalPagado
        {
            get
            {
                return "SepTotalPagadoSAT";
            }
        }

        public override string SeparacionNumAniosServicio
        {
            get
            {
                return "SepNumAniosServicioSAT";
            }
        }

        public override string SeparacionUltimoSueldoMensOrd
        {
            get
            {
                return "SepUltimoSueldoMensOrdSAT";
            }
        }

        public override string SeparacionIngresoAcumulable
        {
            get
            {
                return "SepIngresoAcumulableSAT";
            }
        }

        public override string SeparacionIngresoNoAcumulable
        {
            get
            {
                return "SepIngresoNoAcumulableSAT";
            }
        }

        /// <summary>
        /// The OtroPago, Compensacion and remaining overrides return the full name plus "SAT".
        /// </summary>
        public override string TipoOtroPago
        {
            get
            {
                return "TipoOtroPagoSAT";
            }
        }

        public override string OtroPagoClave
        {
            get
            {
                return "OtroPagoClaveSAT";
            }
        }

        public override string OtroPagoConcepto
        {
            get
            {
                return "OtroPagoConceptoSAT";
            }
        }

        public override string OtroPagoImporte
        {
            get
            {
                return "OtroPagoImporteSAT";
            }
        }

        public override string OtroPagoSubsidioCausado
        {
            get
            {
                return "OtroPagoSubsidioCausadoSAT";
            }
        }

        public override string CompensacionSaldoAFavor
        {
            get
            {
                return "CompensacionSaldoAFavorSAT";
            }
        }

        public override string CompensacionAnio
        {
            get
            {
                return "CompensacionAnioSAT";
            }
        }

        public override string CompensacionRemanenteSalFav
        {
            get
            {
                return "CompensacionRemanenteSalFavSAT";
            }
        }

        public override string ImporteMonetario
        {
            get
            {
                return "ImporteMonetarioSAT";
            }
        }

        /// <summary>
        /// DeduccionImporte is the last override. A new column needs three things: a constant in
        /// DataBaseFieldNames, a matching override here, and a virtual or abstract member in the
        /// base FieldNames for it to override.
        /// </summary>
        public override string DeduccionImporte
        {
            get
            {
                return "DeduccionImporteSAT";
            }
        }
    }
}
