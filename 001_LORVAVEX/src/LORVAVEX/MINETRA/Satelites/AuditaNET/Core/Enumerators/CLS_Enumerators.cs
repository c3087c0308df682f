namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Enumerators
{
    /// <summary>
    /// Nombres de libros, tablas, columnas, impuestos y meses que los DAL de la satelital leen con ToString():
    /// el nombre de cada miembro es el texto que se usa.
    /// </summary>
    public class CLS_Enumerators
    {
        /// <summary>
        /// Columnas de los comprobantes CFDI 3.3 y el atributo Impuesto que se compara con ellas: la clave
        /// del catálogo c_Impuesto (ISR 001, IVA 002, IEPS 003) o el nombre de un impuesto local.
        /// </summary>
        public static class CLS_CFD33
        {
            public const string UUID = "UUID";
            public const string BitXml = "BitXml";
            public const string IdBitComprobante = "IdBitComprobante";
            public const string IdBitComprobanteDet = "IdBitComprobanteDet";
            public const string Tipo = "Tipo";
            public const string CFD_Importe_Base = "CFD_Importe_Base";
            public const string CFD_Importe_Total = "CFD_Importe_Total";
            public const string ISR = "001";
            public const string IVA = "002";
            public const string IEPS = "003";
            public const string ISH = "ISH";
            public const string IPS = "IPS";
        }

        /// <summary>Columnas comunes de los libros (gMaestra).</summary>
        public enum CLS_gMaestra { IdMovimiento, IdBook, FechaMod, Usuario, NB, UEN, Estado }

        /// <summary>Columnas de los conceptos y sus impuestos en los libros del SAT.</summary>
        public enum CLS_gMaestraSAT { NoIdentificacio, Descripcion, Cantidad, Importe, Impuesto, TipoFactor, TasaOCuota }

        /// <summary>Tipos y columnas de las percepciones y deducciones de la nómina 1.2.</summary>
        public enum CLS_Nomina12 { E, D, ImporteGravado }

        public enum CLS_Meses { Enero, Febrero, Marzo, Abril, Mayo, Junio, Julio, Agosto, Septiembre, Octubre, Noviembre, Diciembre }

        public class CLS_Names_Enums
        {
            public enum BookNamesEnum { Comprobante_EMITIDO, Comprobante_ImpuestosPorProducto }

            public enum TablesEnum { BitCfdi }

            public enum SchemaDocsEnums { Procnasa }

            /// <summary>Nodos y columnas de la nómina e impuestos que se leen de los comprobantes.</summary>
            public enum Fields1 { IVA, IEPS, ISR, Importe, Nomina12, Percepciones, OtrosPagos, TipoPercepcion, TipoOtroPago }
        }
    }
}
