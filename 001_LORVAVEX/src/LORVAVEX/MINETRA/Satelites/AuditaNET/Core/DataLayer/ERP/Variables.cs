using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.ERP
{
    /// <summary>
    /// Nombres de columnas, formatos y textos de la conciliación de pagos del ERP contra los complementos de pago del SAT
    /// (CLS_PagosERP_DAL): columnas del book PagosERP, del reporte comparativo (usp_RPT_PAGOS_ERP) y del registro de eBook.
    /// </summary>
    public static class Variables
    {
        #region Book PagosERP

        public const string Id = CLS_PagosERPInfo.FieldNames.Id;
        public const string CLS_PagosERP_Version = CLS_PagosERPInfo.FieldNames.Version;
        public const string CLS_PagosERP_RFCEmisor = CLS_PagosERPInfo.FieldNames.RFCEmisor;
        public const string CLS_PagosERP_OrigenComprobante = CLS_PagosERPInfo.FieldNames.OrigenComprobante;
        public const string CLS_PagosERP_TipoComprobante = CLS_PagosERPInfo.FieldNames.TipoComprobante;
        public const string CLS_PagosERP_NoDocto = CLS_PagosERPInfo.FieldNames.NoDocumentoPago;
        public const string CLS_PagosERP_SeriePago = CLS_PagosERPInfo.FieldNames.SeriePago;
        public const string CLS_PagosERP_FolioPago = CLS_PagosERPInfo.FieldNames.FolioPago;
        public const string CLS_PagosERP_UUIDPago = CLS_PagosERPInfo.FieldNames.UUIDPago;
        public const string CLS_PagosERP_ClaveProveedor = CLS_PagosERPInfo.FieldNames.ClaveProveedor;
        public const string CLS_PagosERP_RFCProveedor = CLS_PagosERPInfo.FieldNames.RFCProveedor;
        public const string CLS_PagosERP_RazonSocialProveedor = CLS_PagosERPInfo.FieldNames.RazonSocialProveedor;
        public const string CLS_PagosERP_FechaPago = CLS_PagosERPInfo.FieldNames.FechaPago;
        public const string CLS_PagosERP_FormaPago = CLS_PagosERPInfo.FieldNames.FormaPago;
        public const string CLS_PagosERP_Moneda = CLS_PagosERPInfo.FieldNames.Moneda;
        public const string CLS_PagosERP_TipoCambio = CLS_PagosERPInfo.FieldNames.TipoCambio;
        public const string CLS_PagosERP_MontoPago = CLS_PagosERPInfo.FieldNames.MontoPago;
        public const string CLS_PagosERP_FechaRegistro = CLS_PagosERPInfo.FieldNames.FechaRegistro;
        public const string CLS_PagosERP_SerieFactura = CLS_PagosERPInfo.FieldNames.SerieFactura;
        public const string CLS_PagosERP_FolioFactura = CLS_PagosERPInfo.FieldNames.FolioFactura;
        public const string CLS_PagosERP_UUIDFactura = CLS_PagosERPInfo.FieldNames.UUIDFactura;
        public const string CLS_PagosERP_FechaFacturacion = CLS_PagosERPInfo.FieldNames.FechaFacturacion;
        public const string CLS_PagosERP_MonedaDR = CLS_PagosERPInfo.FieldNames.MonedaDR;
        public const string CLS_PagosERP_TipoCambioDR = CLS_PagosERPInfo.FieldNames.TipoCambioDR;
        public const string CLS_PagosERP_Parcialidad = CLS_PagosERPInfo.FieldNames.Parcialidad;
        public const string CLS_PagosERP_ImporteFactura = CLS_PagosERPInfo.FieldNames.ImporteFactura;
        public const string CLS_PagosERP_ImportePagado = CLS_PagosERPInfo.FieldNames.ImportePagado;
        public const string CLS_PagosERP_SaldoFactura = CLS_PagosERPInfo.FieldNames.SaldoFactura;
        public const string CLS_PagosERP_Departamento = CLS_PagosERPInfo.FieldNames.Departamento;
        public const string CLS_PagosERP_ReferenciaERP = CLS_PagosERPInfo.FieldNames.ReferenciaERP;
        public const string CLS_PagosERP_Error = "has_error";
        public const string CLS_PagosERP_MetodoPago = CLS_PagosERPInfo.FieldNames.MetodoPago;
        public const string CLS_PagosERP_Comentarios = CLS_PagosERPInfo.FieldNames.Comentarios;

        #endregion

        #region Registro de eBook

        public const string IDBOOKPerfil8 = "IDBOOK";
        public const string LastEditedDate = "LastEditedDate";
        public const string LastEditedBy = "LastEditedBy";
        public const string Deleted = "Deleted";
        public const string Captured = "Captured";
        public const string Activo = "Activo";
        public const string yyyyMMddhhmmss = "yyyyMMdd HH:mm:ss";

        #endregion

        #region Reporte comparativo ERP contra SAT

        public const string ReporteComparativa_NoDocPago = CLS_PagosERPInfo.FieldNames.NoDocumentoPago;
        public const string ComparativaERPSAT_NoDocPago = CLS_PagosERPInfo.FieldNames.NoDocumentoPago;
        public const string ComparativaERPSAT_Comentarios = "Comentarios";
        public const string ComparativaERPSAT_FormaPago = "FormaPago";
        public const string ComparativaERPSAT_SerieFactura = "SerieFactura";
        public const string ComparativaERPSAT_FolioFactura = "FolioFactura";
        public const string ComparativaERPSAT_UUIDFactura = "UUIDFactura";
        public const string ComparativaERPSAT_MonedaDR = "MonedaDR";
        public const string ComparativaERPSAT_MonedaDR_ERP = "MonedaDR_ERP";
        public const string ComparativaERPSAT_TipoCambioDR = "TipoCambioDR";
        public const string ComparativaERPSAT_Parcialidad = "Parcialidad";
        public const string ComparativaERPSAT_Departamento = "Departamento";
        public const string ComparativaERPSAT_ReferenciaERP = "ReferenciaERP";
        public const string ComparativaERPSAT_FechaRegistro = "FechaRegistro";
        public const string ComparativaERPSAT_FechaFacturacion = "FechaFacturacion";
        public const string ComparativaERPSAT_ImporteFactura = "ImporteFactura";
        public const string ComparativaERPSAT_SaldoFactura = "SaldoFactura";
        public const string ComparativaERPSAT_Importes = "Importe_Pr";
        public const string ComparativaERPSAT_ImportePagado = "ImportePagado";
        public const string ComparativaERPSAT_Pagado = "Pagado_ERP";
        public const string Filt_ImporteProveedorERP = "Importe_Proveedor_ERP";
        public const string Filt_PagadoProveedorERP = "Importe_Pagado_ERP";
        public const string Compracaratenlistado_ERP = "Comparacion_ERP";
        public const string Compracaratenlistado_ERP_Metodo_Pago = "MetodoPago_ERP";
        /// <summary>Diferencias que se anotan al comparar un pago.</summary>
        public const string FiltIMPORTE = "Importe, ";
        public const string FiltFORMAPAGO = "Método de pago, ";

        #endregion

        #region Procesos

        /// <summary>Esquema de la tabla del book (CLS_gMaestraSAT_BAL.GetTableSchema, tipo encabezado).</summary>
        public const string Filt_TableSchema = "H";
        public const string CREATE_PROCEDURE = "CREATE PROCEDURE";
        public const string ALTER_TABLE = "ALTER PROCEDURE";
        /// <summary>Separador de la lista de documentos de pago entre comillas.</summary>
        public const string ComillaSimpleConComa = "','";
        public const string CFDI_ERROR_LOG = "PagosERP_Errores.log";
        public const string CLS_PagosERP_InsertBulkPagos = "Guardando el pago {0} de {1}.";
        public const string CLS_PagosERP_MessageDetail_Second = "Borrando los pagos anteriores de los documentos a importar.";
        public const string InsertBulk_CException = "Error al guardar los pagos del ERP: {0}";

        #endregion
    }
}
