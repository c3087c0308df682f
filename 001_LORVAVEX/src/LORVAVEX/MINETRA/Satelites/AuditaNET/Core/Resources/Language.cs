namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Resources
{
    /// <summary>
    /// Textos y nombres con los que CLS_IoXML_BAL lee los CFDI: tablas y columnas del DataSet del XML (nodos y
    /// atributos del CFDI), formatos y mensajes.
    /// </summary>
    public static class Language
    {
        #region Nodos y atributos del CFDI

        public const string CFDI_COMPROBANTE = "Comprobante";
        public const string COMPROBANTE_FECHA = "Fecha";
        public const string CFDI_CONCEPTOS = "Conceptos";
        public const string CFDI_CONCEPTO_CONCEPTOS = "Concepto";
        public const string CFDI_CONCEPTO_IMPUESTOS = "Impuestos";
        public const string CFDI_CONCEPTO_TRASLADOS = "Traslado";
        public const string CFDI_CONCEPTO_RETENCIONES = "Retencion";
        public const string COMPROBANTE_BASE_CONCEPTO = "Base";
        public const string COMPROBANTE_TASA = "TasaOCuota";
        public const string COM_IMPORTECONCEPTO = "Importe";
        public const string TFD = "TimbreFiscalDigital";
        public const string TFD_UUID = "UUID";
        public const string TFD_FTIMBRADO = "FechaTimbrado";
        public const string TFD_NO_CERTIFICADO_SAT = "NoCertificadoSAT";
        public const string TFD_SELLO_CFD = "SelloCFD";
        public const string TFD_SELLO_SAT = "SelloSAT";

        #endregion

        #region Valores

        /// <summary>Nombre del IVA en los CFDI 3.2 (en 3.3 y 4.0 es la clave 002).</summary>
        public const string CFDi_IMPUESTOS_IVA = "IVA";
        /// <summary>Nombre del IEPS en los CFDI 3.2 (en 3.3 y 4.0 es la clave 003).</summary>
        public const string CFDi_IMPUESTOS_IEPS = "IEPS";
        /// <summary>Tipo de factor de los impuestos exentos, que no tienen tasa o cuota.</summary>
        public const string IMPUESTOS_RETENIDOS = "EXENTO";
        public const string RETENCIONES_NAME = "Retencion";
        /// <summary>Tipo de cambio vacío (pesos) y el que se le asigna.</summary>
        public const string PESOS = "";
        public const string TIPO_CAMBIO = "1";
        /// <summary>Tipo de fecha de la configuración que toma la fecha de timbrado.</summary>
        public const string TIMBRE = "Fecha de Timbrado";
        public const string AGRUPACION_CLASIFICADO_DEPARTAMENTO = "CLASIFICADO POR DEPARTAMENTO";
        public const string ORIGEN_INTERNO = "Interno";
        public const string CFDI_RELACIONADO_SEPARATOR = ",";
        public const string FORMATO_FECHA_HORA = "yyyy-MM-ddTHH:mm:ss";

        #endregion

        #region Archivos

        public const string CFDXMLFILENAME = "{0}.xml";
        public const string FILE_EXTENSIONXML = ".xml";
        public const string USTR_MODULO_OBJETO = "OBJETO";
        /// <summary>La ruta puede venir como URI de archivo: se quita el esquema y se decodifican los espacios.</summary>
        public const string PATH_SITUACION_1 = "file:///";
        public const string PATH_SITUACION_2 = "";
        public const string PATH_SITUACION_3 = "%20";
        public const string PATH_SITUACION_4 = " ";

        #endregion

        #region Mensajes

        public const string MSG_IS_NOT_COMPROBANTE_TYPE = "El archivo no es un comprobante fiscal digital.";
        public const string MESSAGE_NO_INFORMATION = "Sin información";

        #endregion
    }
}
