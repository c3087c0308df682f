namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    /// <summary>
    /// Columnas del renglón de nómina que CLS_LoaderDataSet llena con el complemento de nómina 1.2.
    /// </summary>
    public static class _SatRecursosResource_
    {
        public const string Antiguedad = "Antiguedad";
        public const string Banco = "Banco";
        public const string BancoEmisorExtranjeroID = "BancoEmisorExtranjeroID";
        public const string ClaveInformacionExtranjeroSubcontratacion = "ClaveInformacionExtranjeroSubcontratacion";
        public const string CondicionesPago = "CondicionesPago";
        public const string CuentaBancaria = "CuentaBancaria";
        public const string CurpEmpleado = "CurpEmpleado";
        public const string CurpPatronal = "CurpPatronal";
        public const string Departamento = "Departamento";
        public const string Descuento = "Descuento";
        public const string DescuentoTasaXPais = "DescuentoTasaXPais";
        public const string DomFiscCodPost = "DomFiscCodPost";
        public const string DomFiscCodPostal = "DomFiscCodPostal";
        public const string DomFiscColonia = "DomFiscColonia";
        public const string DomFiscEstadoId = "DomFiscEstadoId";
        public const string DomFiscLocalidadId = "DomFiscLocalidadId";
        public const string DomFiscMunicipioId = "DomFiscMunicipioId";
        public const string DomFiscNombreCalle = "DomFiscNombreCalle";
        public const string DomFiscNumExterior = "DomFiscNumExterior";
        public const string DomFiscNumInterior = "DomFiscNumInterior";
        public const string DomFiscPaisId = "DomFiscPaisId";
        public const string EmisorLugarExpedicion = "EmisorLugarExpedicion";
        public const string EntidadFedSvcMed = "EntidadFedSvcMed";
        public const string FechaFinalPago = "FechaFinalPago";
        public const string FechaIniRelLab = "FechaIniRelLab";
        public const string FechaInicialPago = "FechaInicialPago";
        public const string Fecha_Nomina = "Fecha_Nomina";
        public const string Folio = "Folio";
        public const string FolioF = "FolioF";
        public const string FormaPago = "FormaPago";
        public const string ISRRetenidoisr = "ISRRetenidoisr";
        public const string IVARetenidoIva = "IVARetenidoIva";
        public const string MetodoPago = "MetodoPago";
        public const string Moneda = "Moneda";
        public const string Monto_Recurso_Propio = "Monto_Recurso_Propio";
        public const string NoEmpleado = "NoEmpleado";
        public const string NoSeguroSocial = "NoSeguroSocial";
        public const string NumDiasPagados = "NumDiasPagados";
        public const string Origen_Recurso = "Origen_Recurso";
        public const string PeriodicidadPago = "PeriodicidadPago";
        public const string Puesto = "Puesto";
        public const string RazonNombre = "RazonNombre";
        public const string RefFactId = "RefFactId";
        public const string RefUsoCfdiId = "RefUsoCfdiId";
        public const string RegPatronalEmisor = "RegPatronalEmisor";
        public const string RfcCadenaOriginalTimbreSAT = "RfcCadenaOriginalTimbreSAT";
        public const string RfcPatronal = "RfcPatronal";
        public const string RfcRazonSocial = "RfcRazonSocial";
        public const string RiesgoPuesto = "RiesgoPuesto";
        public const string SalarioApor = "SalarioApor";
        public const string SalarioDiario = "SalarioDiario";
        public const string SerieF = "SerieF";
        public const string Sindicalizado = "Sindicalizado";
        public const string SubTotal = "SubTotal";
        public const string TipoCambio = "TipoCambio";
        public const string TipoComprobante = "TipoComprobante";
        public const string TipoContrato = "TipoContrato";
        public const string TipoJornada = "TipoJornada";
        public const string TipoNomina = "TipoNomina";
        public const string TipoRegimen = "TipoRegimen";
        public const string Total = "Total";
        public const string TotalIVA = "TotalIVA";
        public const string TotalOtrosImpuestosRetenidosIva = "TotalOtrosImpuestosRetenidosIva";
        public const string Version = "Version";
        public const string emisorRefRegimenFiscalID = "emisorRefRegimenFiscalID";
        public const string emisorRegimenFiscalDescrip = "emisorRegimenFiscalDescrip";
        public const string emisorRegimenFiscaldclave = "emisorRegimenFiscaldclave";
    }
}
