/*
 * Gives the SAT side of the payment-complement business layer on top of the Zalrevik base class.
 * It swaps in SAT-specific table names and field-name maps, and it adds SAT operations such as XML
 * retrieval, bulk updates and schema checks. The constructor creates two separate
 * CLS_ComplementosPagosSATDAL instances. The base class's _ComplementoPagosDAL supplies BookName
 * through BookName6. The private _CLS_ComplementosPagosSATDAL serves every SAT method and holds
 * the CallBack. The payments report is the one exception: it goes through a PaymentsReportLoader
 * rather than either DAL.
 */
using System;
using System.Data;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Complementos.Pagos;

using ZALREVIK = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer;
using ENTITYZALREVIK = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer;
using LORVAVEX.PROCNASA.BackgroundTask;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    public class CLS_ComplementosPagosSATBAL : ZALREVIK.CLS_ComplementosPagosBAL
    {

        #region "Propiedades Básicas"
        public override string BookName { get { return _ComplementoPagosDAL.BookName; } }
        public override string BookName2 { get { return _ComplementoPagosDAL.BookName2; } }
        public override string BookName3 { get { return _ComplementoPagosDAL.BookName3; } }
        public override string BookName4 { get { return _ComplementoPagosDAL.BookName4; } }
        public override string BookName5 { get { return _ComplementoPagosDAL.BookName5; } }
        public override string BookName6 { get { return _ComplementoPagosDAL.BookName6; } }
        /// <summary>
        /// The seventh table has no counterpart in the DAL, so its name is a fixed literal here
        /// rather than being forwarded like BookName through BookName6.
        /// </summary>
        public override string BookName7 { get { return "AuditaNET_SAT_PagosTotales"; } }

        /// <summary>
        /// Each FieldName override returns a SAT-specific field-name object built once when the
        /// instance is created, so callers always get the same instance for this BAL.
        /// </summary>
        public override ENTITYZALREVIK.CLS_ComplementosPagosInfo.FieldNames FieldName
        {
            get { return _CLS_ComplementosPagosSATFieldsName; }
        }

        public override ENTITYZALREVIK.CLS_Pago.FieldNames FieldName2
        {
            get { return _CLS_PagoSATFieldsName; }
        }

        public override ENTITYZALREVIK.CLS_DoctoRelacionado.FieldNames FieldName3
        {
            get { return _CLS_DoctoRelacionadoSATFieldsName; }
        }

        public override ENTITYZALREVIK.CLS_Impuestos.FieldNames FieldName4
        {
            get { return _CLS_ImpuestosSATFieldsName; }
        }

        public override ENTITYZALREVIK.CLS_Retencion.FieldNames FieldName5
        {
            get { return _CLS_RetencionSATFieldsName; }
        }

        public override ENTITYZALREVIK.CLS_Traslado.FieldNames FieldName6
        {
            get { return _CLS_TrasladoSATFieldsName; }
        }

        public override ENTITYZALREVIK.CLS_PagosTotales.FieldNames FieldName7
        {
            get { return _CLS_PagosTotalesSATFieldsName; }
        }

        #endregion

        #region SAT

        public override string Modulo { get { return Properties.Resources.ProgramName; } }

        /// <summary>
        /// Set in the constructor and separate from the inherited _ComplementoPagosDAL; every
        /// SAT-only method and the CallBack property use this instance.
        /// </summary>
        private CLS_ComplementosPagosSATDAL _CLS_ComplementosPagosSATDAL;
        private PaymentsReportLoader _PaymentsReportLoader = new PaymentsReportLoader();
        private CLS_ComplementosPagosSATFieldsName _CLS_ComplementosPagosSATFieldsName = new CLS_ComplementosPagosSATFieldsName();
        private CLS_PagoSATFieldsName _CLS_PagoSATFieldsName = new CLS_PagoSATFieldsName();
        private CLS_DoctoRelacionadoSATFieldsName _CLS_DoctoRelacionadoSATFieldsName = new CLS_DoctoRelacionadoSATFieldsName();
        private CLS_ImpuestosSATFieldsName _CLS_ImpuestosSATFieldsName = new CLS_ImpuestosSATFieldsName();
        private CLS_RetencionSATFieldsName _CLS_RetencionSATFieldsName = new CLS_RetencionSATFieldsName();
        private CLS_TrasladoSATFieldsName _CLS_TrasladoSATFieldsName = new CLS_TrasladoSATFieldsName();
        private CLS_PagosTotalesSATFieldsName _CLS_PagosTotalesSATFieldsName = new CLS_PagosTotalesSATFieldsName();

        public CLS_ComplementosPagosSATBAL()
        {
            _ComplementoPagosDAL = new CLS_ComplementosPagosSATDAL();
            _CLS_ComplementosPagosSATDAL = new CLS_ComplementosPagosSATDAL();
        }

        /// <summary>
        /// Reads and writes the callback on _CLS_ComplementosPagosSATDAL only, so progress
        /// reporting is attached to the SAT-specific calls and not to the base-class DAL.
        /// </summary>
        public CLS_BackgroundCallBack CallBack
        {
            get { return _CLS_ComplementosPagosSATDAL.CallBack; }
            set { _CLS_ComplementosPagosSATDAL.CallBack = value; }
        }
        /// <summary>
        /// Does not touch either DAL; all five string filters are handed unchanged to
        /// PaymentsReportLoader.GetPaymentsReport.
        /// </summary>
        public System.Data.DataTable GetRepSubPagosAnt(string anio, string mes, string rfcemisor, string porfechapago, string vercancelados)
        {
            return _PaymentsReportLoader.GetPaymentsReport(anio, mes, rfcemisor, porfechapago, vercancelados);
        }

        public void actualizarComplementosPago(DataTable dt)
        {
            _CLS_ComplementosPagosSATDAL.actualizarComplementosPago(dt);
        }

        #endregion

        /// <summary>
        /// A non-blank UUIDSAT wins: the lookup is by that UUID alone, and Year, Month and Origin
        /// are ignored. For example, Year=2020 with UUIDSAT="   " falls to the period overload,
        /// because whitespace counts as blank.
        /// </summary>
        public DataTable GetXMLs(int Year, int Month, string Origin, string UUIDSAT)
        {
            try
            {
                if (!string.IsNullOrWhiteSpace(UUIDSAT))
                {
                    return _CLS_ComplementosPagosSATDAL.GetXMLSinPagos(UUIDSAT);

                }
                else
                {
                    return _CLS_ComplementosPagosSATDAL.GetXMLSinPagos(Year, Month, Origin);

                }
                
            }
            catch (Exception Ex)
            {
                // Any failure is rethrown as a plain Exception whose text is the prefix plus the
                // original message; the original exception is not attached as the inner exception.
                throw new Exception(string.Format("Error al Obtener XMLs Pagos: {0}", Ex.Message));
            }
        }

        /// <summary>
        /// The schema routines below take no arguments and act only through the SAT DAL instance;
        /// each one maps one to one onto the DAL method of the same name.
        /// </summary>
        public void AlterTipoFactorANDTasaOCuota()
        {
            _CLS_ComplementosPagosSATDAL.AlterTipoFactorANDTasaOCuota();
        }

        public void CheckFieldsPagosPagosSAT()
        {
            _CLS_ComplementosPagosSATDAL.CheckFieldsPagosPagosSAT();
        }

        public void CheckFieldsDoctoRelacionadoSAT()
        {
            _CLS_ComplementosPagosSATDAL.CheckFieldsDoctoRelacionadoSAT();
        }

        public void CheckFieldsPagosRetencionSAT()
        {
            _CLS_ComplementosPagosSATDAL.CheckFieldsPagosRetencionSAT();
        }

        public void CheckFieldsPagosTrasladoSAT()
        {
            _CLS_ComplementosPagosSATDAL.CheckFieldsPagosTrasladoSAT();
        }
    }
}
