/*
 * Registers the annual company-versus-SAT dashboard in the dashboard catalogue. It looks the
 * dashboard up by its fixed name and builds or overwrites its definition from embedded resources.
 * It saves the definition together with three required filter questions, then returns the
 * dashboard Id.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    public class CLS_DashboardDefaultBAL
    {
        #region Constantes
        /// <summary>
        /// Unique name under which the dashboard is looked up and saved; changing it makes the next
        /// call look for a different record.
        /// </summary>
        public const string EmpresaVsSATAnual = "eDash_EmpresaVsSATAnual";

        #endregion
        public CLS_DashboardDefaultBAL()
        { }

        public int GetOrCreateEmpresaVsSATAnual()
        {
            int Id = 0;

            CLS_MAESTRA baseDB = new CLS_MAESTRA();
            var oBAL = new CLS_DashboardBAL();
            string sName = EmpresaVsSATAnual;
            CLS_DashboardInfo oInfo = oBAL.GetEntityObject(oBAL.GetId(sName));

            // A missing record, or one with Id 0 or below, is replaced by a fresh object so that
            // every property below is set on a new definition.
            if (oInfo == null || oInfo.Id <= 0) { oInfo = new CLS_DashboardInfo(); }
            oInfo.Name = sName;
            oInfo.Description = "Dashboard dedicado al análisis de las P&erdidas y Ganancias de la Empresa Vs el SAT.";
            oInfo.XMLName = "Dash_EmpresaVsSATAnual.xml";
            oInfo.XMLContent = Resources.Dash_EmpresaVsSATAnual;
            oInfo.DashboardType = CLS_DashboardInfo.eDashboardType.Contabilidad;

            // Three required questions with the "=" operator: Ejercicio as an int, Periodos as a
            // tabla and ExportTR as a string.
            List<CLS_DashboardQuestionInfo> lstQuestions = new List<CLS_DashboardQuestionInfo>();
            CLS_DashboardQuestionInfo oQuestionInfo = new CLS_DashboardQuestionInfo();
            oQuestionInfo.FilterName = "Ejercicio";
            oQuestionInfo.FilterPrompt = "Ejercicio de análisis";
            oQuestionInfo.FieldType = "int";
            oQuestionInfo.CompareOperator = "=";
            oQuestionInfo.Obligatorio = true;

            lstQuestions.Add(oQuestionInfo);


            CLS_DashboardQuestionInfo oQuestionInfo2 = new CLS_DashboardQuestionInfo();
            oQuestionInfo2.FilterName = "Periodos";
            oQuestionInfo2.FilterPrompt = "Periodos a desplegar";
            oQuestionInfo2.FieldType = "tabla";
            oQuestionInfo2.CompareOperator = "=";
            oQuestionInfo2.Obligatorio = true;

            lstQuestions.Add(oQuestionInfo2);

            CLS_DashboardQuestionInfo oQuestionInfo3 = new CLS_DashboardQuestionInfo();
            oQuestionInfo3.FilterName = "ExportTR";
            oQuestionInfo3.FilterPrompt = "EmpresaVsSAT";
            oQuestionInfo3.FieldType = "string";
            oQuestionInfo3.CompareOperator = "=";
            oQuestionInfo3.Obligatorio = true;

            lstQuestions.Add(oQuestionInfo3);

            // Save runs only when the record's UpdateByChk flag is set; otherwise nothing is
            // written and the definition built above is discarded.
            if (oInfo.UpdateByChk) //Actualiza
            {
                Id = oBAL.Save(oInfo, lstQuestions);
            }
            // An existing positive Id overrides the value Save returned. A record that is new and
            // not saved leaves Id at 0, so the method returns 0.
            if (oInfo.Id > 0)
                Id = oInfo.Id;

            return Id;
        }
    }
}
