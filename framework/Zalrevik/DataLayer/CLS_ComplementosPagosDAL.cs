using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.DataLayer
{
    /// <summary>
    /// Acceso a los libros del complemento de recepción de pagos: complemento, pagos, documentos
    /// relacionados, impuestos, retenciones y traslados. Cada satélite indica sus libros y campos.
    /// </summary>
    public class CLS_ComplementosPagosDAL
    {
        #region Constantes
        /// <summary>Campo del maestro con el número de parcialidad de un pago que ampara varios documentos.</summary>
        protected const string ParcialFisical = "ParcialFiscal";
        #endregion

        #region Propiedades
        public string ConnectionString { get; set; }

        public virtual string BookName { get { return "ComplementosPagos"; } }
        public virtual string BookName2 { get { return "ComplementosPagosPago"; } }
        public virtual string BookName3 { get { return "ComplementosPagosDoctoRelacionado"; } }
        public virtual string BookName4 { get { return "ComplementosPagosImpuestos"; } }
        public virtual string BookName5 { get { return "ComplementosPagosRetencion"; } }
        public virtual string BookName6 { get { return "ComplementosPagosTraslado"; } }

        public virtual CLS_ComplementosPagosInfo.FieldNames FieldName { get { return new CLS_ComplementosPagosInfo.FieldNames(); } }
        public virtual CLS_Pago.FieldNames FieldName2 { get { return new CLS_Pago.FieldNames(); } }
        public virtual CLS_DoctoRelacionado.FieldNames FieldName3 { get { return new CLS_DoctoRelacionado.FieldNames(); } }
        public virtual CLS_Impuestos.FieldNames FieldName4 { get { return new CLS_Impuestos.FieldNames(); } }
        public virtual CLS_Retencion.FieldNames FieldName5 { get { return new CLS_Retencion.FieldNames(); } }
        public virtual CLS_Traslado.FieldNames FieldName6 { get { return new CLS_Traslado.FieldNames(); } }
        #endregion
    }
}
