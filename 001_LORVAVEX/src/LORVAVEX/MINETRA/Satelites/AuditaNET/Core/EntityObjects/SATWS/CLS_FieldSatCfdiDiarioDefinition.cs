using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWS
{
    /// <summary>
    /// Definición del book del diario de CFDI del SAT: nombre del book y columnas de su tabla.
    /// </summary>
    public static class CLS_FieldSatCfdiDiarioDefinition
    {
        public static class Tipo
        {
            public const string BookName = "SAT_CFDI_Diario";
        }

        public static class Column
        {
            public const string Id = CLS_SatCfdiDiarioInfo.FieldNames.Id;
            public const string Fecha = CLS_SatCfdiDiarioInfo.FieldNames.Fecha;
            public const string TipoComprobante = CLS_SatCfdiDiarioInfo.FieldNames.TipoComprobante;
            public const string Cantidad = CLS_SatCfdiDiarioInfo.FieldNames.Cantidad;
            public const string MasQuinientos = CLS_SatCfdiDiarioInfo.FieldNames.MasQuinientos;
            public const string Estatus = CLS_SatCfdiDiarioInfo.FieldNames.Estatus;
            public const string IdSolicitud = CLS_SatCfdiDiarioInfo.FieldNames.IdSolicitud;
            public const string Actualizado = "Actualizado";
        }
    }
}
