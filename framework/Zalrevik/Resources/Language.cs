namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.Resources
{
    /// <summary>
    /// Textos y nombres de nodos que comparten los satélites que leen CFDI.
    /// </summary>
    public static class Language
    {
        /// <summary>Tabla del nodo Comprobante cuando el DataSet conserva el prefijo del CFDI.</summary>
        public const string LAYOUT_CFDI33_COMPROBANTE = "cfdi:Comprobante";
        public const string MSG_CFD_XSD_NOTSUPPORTED = "El archivo no es un CFDI de un esquema soportado (cfdv32 o cfdv33).";
    }
}
