using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer
{
    /// <summary>
    /// Reglas del complemento de recepción de pagos. Cada satélite indica sus libros, campos, módulo y DAL.
    /// </summary>
    public class CLS_ComplementosPagosBAL
    {
        #region Variables
        /// <summary>Acceso a los libros del complemento de pagos.</summary>
        protected CLS_ComplementosPagosDAL _ComplementoPagosDAL = new CLS_ComplementosPagosDAL();
        #endregion

        #region Propiedades
        public virtual string BookName { get { return _ComplementoPagosDAL.BookName; } }
        public virtual string BookName2 { get { return _ComplementoPagosDAL.BookName2; } }
        public virtual string BookName3 { get { return _ComplementoPagosDAL.BookName3; } }
        public virtual string BookName4 { get { return _ComplementoPagosDAL.BookName4; } }
        public virtual string BookName5 { get { return _ComplementoPagosDAL.BookName5; } }
        public virtual string BookName6 { get { return _ComplementoPagosDAL.BookName6; } }
        public virtual string BookName7 { get { return "ComplementosPagosTotales"; } }

        public virtual CLS_ComplementosPagosInfo.FieldNames FieldName { get { return _ComplementoPagosDAL.FieldName; } }
        public virtual CLS_Pago.FieldNames FieldName2 { get { return _ComplementoPagosDAL.FieldName2; } }
        public virtual CLS_DoctoRelacionado.FieldNames FieldName3 { get { return _ComplementoPagosDAL.FieldName3; } }
        public virtual CLS_Impuestos.FieldNames FieldName4 { get { return _ComplementoPagosDAL.FieldName4; } }
        public virtual CLS_Retencion.FieldNames FieldName5 { get { return _ComplementoPagosDAL.FieldName5; } }
        public virtual CLS_Traslado.FieldNames FieldName6 { get { return _ComplementoPagosDAL.FieldName6; } }
        public virtual CLS_PagosTotales.FieldNames FieldName7 { get { return new CLS_PagosTotales.FieldNames(); } }

        /// <summary>Módulo (programa) al que pertenecen los libros.</summary>
        public virtual string Modulo { get { return "Zalrevik"; } }
        #endregion
    }
}
