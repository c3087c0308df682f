namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATVA
{
    /// <summary>
    /// Columnas del resumen diario de comprobantes de la base (CLS_INFO.BY_CONSULTA_RESUMEN_*): la fecha y cuántos hay.
    /// </summary>
    public static class CLS_FieldCFDIFacturaDefinition
    {
        public static class Column
        {
            public const string Fecha = "Fecha";
            public const string Numero = "Numero";
        }
    }
}
