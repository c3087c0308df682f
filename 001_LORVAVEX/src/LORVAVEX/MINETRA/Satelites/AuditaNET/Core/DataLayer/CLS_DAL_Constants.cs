using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    /// <summary>
    /// Columnas de la maestra (gMaestraSAT) y de la bitácora (gBitacoraSAT) del SAT y los títulos con que se muestran
    /// en el resultado de una solicitud (CLS_Solicitud_DAL.GetResultBySolicitud).
    /// </summary>
    public static class CLS_DAL_Constants
    {
        #region Columnas

        public const string NUM_DOC = "NUM_DOC";
        public const string Num_doc = CLS_gMaestraSATFieldNames.DataBaseFieldName.ID;
        public const string UUIDSATStr = CLS_gMaestraSATFieldNames.DataBaseFieldName.uuid;
        public const string RFCEmisorSATStr = CLS_gMaestraSATFieldNames.DataBaseFieldName.RFCEmisor;
        public const string RazonSocialEmisorSATStr = CLS_gMaestraSATFieldNames.DataBaseFieldName.RazonSocialEmisor;
        public const string RFCReceptorSATStr = CLS_gMaestraSATFieldNames.DataBaseFieldName.RFCReceptor;
        public const string RazonSocialReceptorSATStr = CLS_gMaestraSATFieldNames.DataBaseFieldName.RazonSocialReceptor;
        public const string FechaFacturacionSATStr = CLS_gMaestraSATFieldNames.DataBaseFieldName.FechaFacturacion;
        public const string FechaTimbradoSATStr = CLS_gMaestraSATFieldNames.DataBaseFieldName.FechaTimbrado;
        public const string TotalSATStr = CLS_gMaestraSATFieldNames.DataBaseFieldName.Total;
        public const string OrigenSATStr = CLS_gMaestraSATFieldNames.DataBaseFieldName.Origen;
        public const string TipoComprobanteSATStr = CLS_gMaestraSATFieldNames.DataBaseFieldName.TipoComprobante;
        public const string CanceladoSATStr = CLS_gMaestraSATFieldNames.DataBaseFieldName.Cancelado;
        public const string MessageSATStr = CLS_BitacoraSATFieldNames.DataBaseFieldName.Message;
        public const string FileNameSATStr = CLS_BitacoraSATFieldNames.DataBaseFieldName.FileName;
        public const string SolicitudIdSATStr = CLS_BitacoraSATFieldNames.DataBaseFieldName.SolicitudId;
        public const string IdgMaestraSATStr = CLS_BitacoraSATFieldNames.DataBaseFieldName.IdgMaestra;

        #endregion

        #region Títulos

        public const string UUIDStr = "UUID";
        public const string RFCEmisorStr = "RFC Emisor";
        public const string RazonSocialEmisorStr = "Razón Social Emisor";
        public const string RFCReceptorStr = "RFC Receptor";
        public const string RazonSocialReceptorStr = "Razón Social Receptor";
        public const string FechaEmisionStr = "Fecha Emisión";
        public const string FechaTimbradoStr = "Fecha Timbrado";
        public const string TotalStr = "Total";
        public const string OrigenStr = "Origen";
        public const string TipoComprobanteStr = "Tipo Comprobante";
        public const string EstadoStr = "Cancelado";
        public const string DescargadoStr = "Descargado";
        public const string ImportadoStr = "Importado";
        public const string ResultadoStr = "Resultado";

        #endregion
    }
}
