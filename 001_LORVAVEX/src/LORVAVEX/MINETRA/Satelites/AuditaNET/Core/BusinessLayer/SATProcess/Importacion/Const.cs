namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    /// <summary>
    /// Nombres de las tablas y columnas del DataSet que arma CLS_LoaderDataSet con los CFDI, y los valores con los que compara
    /// los del CFDI (los enumerados del serializador se escriben "Item" + clave, p. ej. Item002 para el IVA).
    /// </summary>
    public static class Const
    {
        #region Tablas

        public const string NombreTablaACuentaTerceros = "ACuentaTerceros";
        public const string NombreTablaCFDIRelacion = "CFDIRelacion";
        public const string NombreTablaCFDIRelacionados = "CFDIRelacionados";
        public const string NombreTablaCatalogoConcepto = "CatalogoConcepto";
        public const string NombreTablaComprobante = "Comprobante";
        public const string NombreTablaConceptos = "Conceptos";
        public const string NombreTablaImpuestoRetenido = "ImpuestoRetenido";
        public const string NombreTablaImpuestoTrasladado = "ImpuestoTrasladado";
        public const string NombreTablaLugarExpedicion = "LugarExpedicion";
        public const string NombreTablaNominaTemp = "NominaTemp";
        public const string NombreTablaOrigenImporte = "OrigenImporte";
        public const string NombreTablaQR = "QR";
        public const string NombreTablaReceptorTemp = "ReceptorTemp";
        public const string NombreTablaRelacionConceptoImpuesto = "RelacionConceptoImpuesto";
        public const string TablaEmisorLugExp = "EmisorLugExp";
        public const string TablaNominaTemp = "NominaTemp";
        public const string TablaReceptorTemp = "ReceptorTemp";

        #endregion

        #region Columnas

        public const string CampoAnioGlobal = "AnioGlobal";
        public const string CampoAntiguedad = "Antiguedad";
        public const string CampoBanco = "Banco";
        public const string CampoBase = "Base";
        public const string CampoBaseImpuestoRetenido = "BaseImpuestoRetenido";
        public const string CampoCURP = "CURP";
        public const string CampoCalle = "Calle";
        public const string CampoCantidad = "Cantidad";
        public const string CampoCarpeta = "Carpeta";
        public const string CampoCfdiSFuenteDolar = "CfdiSFuenteDolar";
        public const string CampoCfdisRelacionados = "CfdisRelacionados";
        public const string CampoCfdisRelacionadosUUID = "CfdisRelacionadosUUID";
        public const string CampoClaveEntFed = "ClaveEntFed";
        public const string CampoClaveProdServ = "ClaveProdServ";
        public const string CampoClaveUnidad = "ClaveUnidad";
        public const string CampoCodigoPostal = "CodigoPostal";
        public const string CampoColonia = "Colonia";
        public const string CampoCondiciones = "Condiciones";
        public const string CampoConfirmacion = "Confirmacion";
        public const string CampoConsecutivo = "Consecutivo";
        public const string CampoCuentaBancaria = "CuentaBancaria";
        public const string CampoDepartemento = "Departemento";
        public const string CampoDescripcion = "Descripcion";
        public const string CampoDescuento = "Descuento";
        public const string CampoDomicilioEmisor = "DomicilioEmisor";
        public const string CampoDomicilioFiscalReceptor = "DomicilioFiscalReceptor";
        public const string CampoDomicilioReceptor = "DomicilioReceptor";
        public const string CampoEstado = "Estado";
        public const string CampoEstatus = "Estatus";
        public const string CampoExportacion = "Exportacion";
        public const string CampoFactorAdquisitivo = "FactorAdquisitivo";
        public const string CampoFechaAlta = "FechaAlta";
        public const string CampoFechaCertificacion = "FechaCertificacion";
        public const string CampoFechaCertificacionSAT = "FechaCertificacionSAT";
        public const string CampoFechaInicioRelLaboral = "FechaInicioRelLaboral";
        public const string CampoFiscalTerceros = "FiscalTerceros";
        public const string CampoFolio = "Folio";
        public const string CampoFolioFiscalFactor = "FolioFiscalFactor";
        public const string CampoFormaPago = "FormaPago";
        public const string CampoIdentificador = "Identificador";
        public const string CampoImporte = "Importe";
        public const string CampoImporteIEPS = "ImporteIEPS";
        public const string CampoImporteIVA = "ImporteIVA";
        public const string CampoImporteImpuesto = "ImporteImpuesto";
        public const string CampoImporteImpuestoRetenido = "ImporteImpuestoRetenido";
        public const string CampoImpuesto = "Impuesto";
        public const string CampoImpuestoRetenido = "ImpuestoRetenido";
        public const string CampoLocalidad = "Localidad";
        public const string CampoLugarExpedicion = "LugarExpedicion";
        public const string CampoMesesGlobal = "MesesGlobal";
        public const string CampoMetodoPago = "MetodoPago";
        public const string CampoMoneda = "Moneda";
        public const string CampoMunicipio = "Municipio";
        public const string CampoNoCertificado = "NoCertificado";
        public const string CampoNoCertificadoSAT = "NoCertificadoSAT";
        public const string CampoNoConcepto = "NoConcepto";
        public const string CampoNoExterior = "NoExterior";
        public const string CampoNoIdentificacion = "NoIdentificacion";
        public const string CampoNoInterior = "NoInterior";
        public const string CampoNoReg = "NoReg";
        public const string CampoNoRegConceptos = "NoRegConceptos";
        public const string CampoNoRegImpuestos = "NoRegImpuestos";
        public const string CampoNoRegistro = "NoRegistro";
        public const string CampoNoRegistroComprobante = "NoRegistroComprobante";
        public const string CampoNoRegistroConceptos = "NoRegistroConceptos";
        public const string CampoNoSolicitud = "NoSolicitud";
        public const string CampoNombre = "Nombre";
        public const string CampoNombreEmisor = "NombreEmisor";
        public const string CampoNombreReceptor = "NombreReceptor";
        public const string CampoNombreTerceros = "NombreTerceros";
        public const string CampoNumEmpleado = "NumEmpleado";
        public const string CampoNumReferencia = "NumReferencia";
        public const string CampoNumRegIdTrib = "NumRegIdTrib";
        public const string CampoNumSeguridadSocial = "NumSeguridadSocial";
        public const string CampoNumeroOperacionAduanal = "NumeroOperacionAduanal";
        public const string CampoObjetoImpuesto = "ObjetoImpuesto";
        public const string CampoOrigen = "Origen";
        public const string CampoPais = "Pais";
        public const string CampoPeriodicidadGlobal = "PeriodicidadGlobal";
        public const string CampoPeriodicidadPago = "PeriodicidadPago";
        public const string CampoPuesto = "Puesto";
        public const string CampoRFC = "RFC";
        public const string CampoRFCEmisor = "RFCEmisor";
        public const string CampoRFCReceptor = "RFCReceptor";
        public const string CampoRazon = "Razon";
        public const string CampoReferencia = "Referencia";
        public const string CampoRegimenFiscalReceptor = "RegimenFiscalReceptor";
        public const string CampoRegimenFiscalTerceros = "RegimenFiscalTerceros";
        public const string CampoRelacionConceptos = "RelacionConceptos";
        public const string CampoRfcEmisor = "RfcEmisor";
        public const string CampoRfcPac = "RfcPac";
        public const string CampoRfcTerceros = "RfcTerceros";
        public const string CampoRiesgoPuesto = "RiesgoPuesto";
        public const string CampoSalarioBaseCotApor = "SalarioBaseCotApor";
        public const string CampoSalarioDiarioIntegrado = "SalarioDiarioIntegrado";
        public const string CampoSelloSAT = "SelloSAT";
        public const string CampoSerie = "Serie";
        public const string CampoSindicalizado = "Sindicalizado";
        public const string CampoSubTotal = "SubTotal";
        public const string CampoTasaOCuota = "TasaOCuota";
        public const string CampoTasaOCuotaImpuestoRetenido = "TasaOCuotaImpuestoRetenido";
        public const string CampoTipoContrato = "TipoContrato";
        public const string CampoTipoFactor = "TipoFactor";
        public const string CampoTipoFactorImpuestoRetenido = "TipoFactorImpuestoRetenido";
        public const string CampoTipoJornada = "TipoJornada";
        public const string CampoTipoNomina = "TipoNomina";
        public const string CampoTipoRegimen = "TipoRegimen";
        public const string CampoTipoRelacion = "TipoRelacion";
        public const string CampoTipoTabla = "TipoTabla";
        public const string CampoTodoOk = "TodoOk";
        public const string CampoTotal = "Total";
        public const string CampoUUID = "UUID";
        public const string CampoUnidad = "Unidad";
        public const string CampoUsoCFDI = "UsoCFDI";
        public const string CampoUsuario = "Usuario";
        public const string CampoValido = "Valido";
        public const string CampoValorUnitario = "ValorUnitario";

        #endregion

        #region Valores

        public const string Separator = ",";
        public const string StringIEPS = "Item003";
        public const string StringIVA = "Item002";
        public const string StringImpuestoRetenido = "Retenido";
        public const string StringImpuestoTrasladado = "Trasladado";
        public const string StringSiguiente = "S/N";
        public const string StringTipoNegativo = "Item";

        #endregion
    }
}
