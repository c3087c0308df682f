using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    public partial class CLS_LoaderDataSet
    {
        #region Campos

        /// <summary>DataSet de importación que se llena con los comprobantes.</summary>
        private DataSet dataSet;

        /// <summary>DataSet de los catálogos adicionales (clientes, proveedores, empleados, productos).</summary>
        private DataSet aditionalsDataSet;

        /// <summary>Configuración del proceso de importación.</summary>
        private CLS_LoaderSettings LoaderSettings;

        /// <summary>Contenido del XML que se está cargando.</summary>
        private string XmlContent;

        /// <summary>Compañías del grupo: sus RFC cuentan como propios al clasificar emisor y receptor.</summary>
        private List<CLS_CompConInfo> compConInfos;

        /// <summary>Agrupaciones predeterminadas; sin ellas se busca la agrupación "Sin clasificar".</summary>
        private List<CLS_AgrupacionesInfo> defaultGroupings;

        private CLS_AgrupacionesSAT_BAL groupingsBal = new CLS_AgrupacionesSAT_BAL();

        #endregion

        #region Columnas de las tablas de nómina

        private const string strCmADOriginalXML = "ADOriginalXML";
        private const string strCmAcdbCredit = "AcdbCredit";
        private const string strCmAchAcctCode = "AchAcctCode";
        private const string strCmAchAddCode = "AchAddCode";
        private const string strCmAchLogin = "AchLogin";
        private const string strCmAcmComment = "AcmComment";
        private const string strCmAdDebit = "AdDebit";
        private const string strCmAdDebitLC = "AdDebitLC";
        private const string strCmAdTotal = "AdTotal";
        private const string strCmAfdbCreditLC = "AfdbCreditLC";
        private const string strCmAgTotalTax = "AgTotalTax";
        private const string strCmAmNoItem = "AmNoItem";
        private const string strCmAnQuantity = "AnQuantity";
        private const string strCmAnmAmeDocNo = "AnmAmeDocNo";
        private const string strCmAxDate = "AxDate";
        private const string strCmAxdDateDoc = "AxdDateDoc";

        #endregion

        #region Tablas y columnas del DataSet

        private const string strCAddDateDoc = "AddDateDoc";
        private const string strLDTotalTax = "TotalTax";
        private const string strLPTipoDoc = "TipoDoc";
        private const string strSALineaDOC = "LineaDOC";
        private const string strSAelemNomina = "nomina12:Nomina";
        private const string strSAfactura = "Factura";
        private const string strSBelemNomina = "nomina:Nomina";
        private const string strSDTotalImpRetenido = "TotalImpRetenido";
        private const string strSDTotalOtrasDed = "TotalOtrasDed";
        private const string strSEDdate = "date";
        private const string strSEIimporte = "importe";
        private const string strSEIimporteb = "importeb";
        private const string strTANomDed = "NomDed";
        private const string strTAdetailDOC = "detailDOC";
        private const string strTAnomDeduc = "nomDeduc";
        private const string strTAnomPer = "nomPer";
        private const string strTDmaster = "master";
        private const string strTDnomina = "nomina";

        #endregion

        #region Constructores

        public CLS_LoaderDataSet(CLS_LoaderSettings Settings)
        {
            LoaderSettings = Settings;
            dataSet = CLS_SchemaTables.StructureGenericDataset();
            aditionalsDataSet = CLS_SchemaTables.StructureAditionalsDataset();
            defaultGroupings = groupingsBal.GetAgreupacionesDefault();
        }

        #endregion
    }
}
