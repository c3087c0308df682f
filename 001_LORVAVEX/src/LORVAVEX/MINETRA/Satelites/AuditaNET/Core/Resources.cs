namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core
{
    /// <summary>
    /// Recursos del satélite que no están en Properties.Resources: los textos del monitor de solicitudes, los de la
    /// conciliación de pagos del ERP (consultas y mensajes) y Language, los nombres con que se leen los CFDI.
    /// Hereda los de Properties.Resources, así que dentro de LORVAVEX.MINETRA.Satelites.AuditaNET.Core "Resources.X"
    /// alcanza a todos.
    /// </summary>
    public class Resources : LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties.Resources
    {
        internal Resources()
        {
        }

        #region Monitor de solicitudes

        /// <summary>Programa que ejecuta la descarga o la importación de una solicitud (CLS_Execute.ExecuteOption).</summary>
        public static string DownloadFileName { get { return "AuditaNET.Host.exe"; } }

        /// <summary>Argumentos del programa: {0} carpeta, {1} ruta relativa, {2} usuario, {3} contraseña, {4} opción, {5} solicitud, {6} proyecto.</summary>
        public static string FormatCallDownloadFile4 { get { return "{2} {3} {4} {5} id={6}"; } }

        /// <summary>Opción de CLS_Execute que descarga los paquetes de una solicitud.</summary>
        public static string LogTypeMark { get { return "DescargarCfdi"; } }

        /// <summary>Opción de CLS_Execute que importa los paquetes de una solicitud.</summary>
        public static string ImportTypeMark { get { return "ProcessCfdi"; } }

        public static string FormatMonitorLunchDownload { get { return "Lanzando la descarga del proyecto {0}, solicitud {1}."; } }

        public static string FormatMonitorLunchImport { get { return "Lanzando la importación del proyecto {0}, solicitud {1}."; } }

        public static string ExceptionNoFIELEx { get { return "No se encontró una FIEL vigente para la solicitud."; } }

        public static string MsgValidatingMonitor { get { return "Verificando la solicitud con el SAT."; } }

        public static string ValidatingRequestMonitorFailMsg { get { return "No se pudo verificar la solicitud con el SAT."; } }

        public static string DownloadConfirmMonitorMsg { get { return "El SAT confirmó los paquetes de la solicitud, en espera de descarga."; } }

        #endregion

        #region Pagos del ERP

        public static string APOSTROPHE { get { return "'"; } }

        public static string CLS_PagoErp_Clean_ConTem { get { return "LIMPIAR_TEMPORAL"; } }

        public static string CLS_PagosERP_AgregarCamposReporteException { get { return "Error al agregar los campos del reporte: {0}"; } }

        public static string CLS_PagosERP_AgregarSubTablasException { get { return "Error al agregar las tablas del reporte: {0}"; } }

        public static string CLS_PagosERP_CargarReporteExceptionEnSP { get { return "El reporte de pagos devolvió el error: {0}"; } }

        public static string CLS_PagosERP_Casting_Message { get { return "Convirtiendo los pagos del ERP."; } }

        public static string CLS_PagosERP_Casting_Step { get { return "CONVERTIR_PAGOS"; } }

        public static string CLS_PagosERP_DeleteByNoDocPagoException { get { return "Error al borrar los pagos del documento: {0}"; } }

        public static string CLS_PagosERP_DisponibleVistaSQLStep { get { return "VISTA_DISPONIBLE"; } }

        public static string CLS_PagosERP_Error { get { return "Error al insertar el pago del ERP: {0}"; } }

        public static string CLS_PagosERP_ErrorInReporte { get { return "Error al cargar el reporte de pagos del ERP: {0}"; } }

        public static string CLS_PagosERP_ErrorInReporteEjectuivo_ { get { return "Error al cargar el reporte ejecutivo de pagos del ERP: {0}"; } }

        public static string CLS_PagosERP_ErrorInReportePagos { get { return "Error al cargar el reporte de pagos: {0}"; } }

        public static string CLS_PagosERP_ErrorUpdated { get { return "Error al actualizar el pago del ERP: {0}"; } }

        public static string CLS_PagosERP_FindIdByDoctoPagoUUIDException { get { return "Error al buscar el pago del documento: {0}"; } }

        public static string CLS_PagosERP_GetEntityObjectException { get { return "Error al obtener el pago del ERP: {0}"; } }

        public static string CLS_PagosERP_ImportBulkERPException { get { return "Error al importar los pagos del ERP: {0}"; } }

        public static string CLS_PagosERP_Load_Error { get { return "Error al cargar los pagos del ERP: {0}"; } }

        public static string CLS_PagosERP_MessageDetail_First { get { return "Leyendo los documentos de pago a importar."; } }

        public static string CLS_PagosERP_NullObject { get { return "El objeto de pago del ERP no es válido."; } }

        public static string CLS_PagosERP_NullRow { get { return "El renglón de pago del ERP no es válido."; } }

        public static string CLS_PagosERP_ObtenerConfiguracionReporteException { get { return "No se encontró la configuración del ERP."; } }

        public static string CLS_PagosERP_ProblemasConciliarPagos { get { return "Hubo problemas al conciliar los pagos: {0}"; } }

        public static string CLS_PagosERP_ProcesarPagosERP { get { return "Error al procesar los pagos del ERP: {0}"; } }

        public static string CLS_PagosERP_Query_PagosERP_getAll { get { return "FROM PagosERP P WITH (NOLOCK)"; } }

        public static string CLS_PagosERP_Query_PagosERP_getAll_and { get { return "AND NOT EXISTS (SELECT 1 FROM PagosERP E WITH (NOLOCK) WHERE E.OrigenComprobante = 'ERP' AND E.NoDocumentoPago = P.NoDocumentoPago"; } }

        public static string CLS_PagosERP_Query_PagosERP_getAll_cond { get { return "WHERE P.NUM_DOC > 0 AND P.OrigenComprobante <> 'ERP'"; } }

        public static string CLS_PagosERP_Query_PagosERP_getAll_or { get { return "OR E.UUIDPago = P.UUIDPago"; } }

        public static string CLS_PagosERP_Query_PagosERP_getAll_orIsNull { get { return "OR ISNULL(P.UUIDFactura, '') = ''))"; } }

        public static string CLS_PagosERP_Query_PagosERP_getAll_very_contains { get { return "AND (P.Comentarios LIKE '%SAT%'"; } }

        public static string CLS_PagosERP_Query_PagosERP_getAll_very_contains_err { get { return "AND (E.UUIDFactura = P.UUIDFactura"; } }

        public static string CLS_PagosERP_Query_PagosERP_getAll_very_errors { get { return "OR ISNULL(P.has_error, 0) = 1)"; } }

        public static string CLS_PagosERP_Query_PagosERP_getAll_very_errors_rows { get { return "OR (E.SerieFactura = P.SerieFactura AND E.FolioFactura = P.FolioFactura)"; } }

        public static string CLS_PagosERP_Querying_extrenal { get { return "Error al consultar la tabla externa de pagos: {0}"; } }

        public static string CLS_PagosERP_TableNotFound { get { return "No se encontró la tabla del book [{0}]."; } }

        public static string CLS_PagosERP_VaciarTempException { get { return "Error al vaciar los pagos del ERP: {0}"; } }

        public static string CLS_PagosERP_docParaDataTableException { get { return "Error al convertir los documentos en tabla: {0}"; } }

        public static string CLS_PagosERP_pago_FolioFacturacion { get { return "P.FolioFactura AS FolioFacturacion,"; } }

        public static string CLS_PagosERP_pago_SaldoFactura { get { return "P.SaldoFactura,"; } }

        public static string CLS_PagosERP_pago_SaldoFacturaERP { get { return "NULL AS SaldoFactura_ERP,"; } }

        public static string CLS_PagosERP_pago_SerieFacturacion { get { return "P.SerieFactura AS SerieFacturacion,"; } }

        public static string CLS_PagosERP_pago_UUID_facturacion { get { return "P.UUIDFactura AS UUID_Facturacion,"; } }

        public static string CLS_PagosERP_pago_departamento { get { return "P.Departamento,"; } }

        public static string CLS_PagosERP_pago_departamentoERP { get { return "'' AS Departamento_ERP,"; } }

        public static string CLS_PagosERP_pago_fechafacturacion { get { return "P.FechaFacturacion,"; } }

        public static string CLS_PagosERP_pago_fechafacturacionERP { get { return "NULL AS FechaFacturacion_ERP,"; } }

        public static string CLS_PagosERP_pago_fecharegistro { get { return "P.FechaRegistro,"; } }

        public static string CLS_PagosERP_pago_fecharegistroERP { get { return "NULL AS FechaRegistro_ERP,"; } }

        public static string CLS_PagosERP_pago_folioFactura { get { return "P.FolioPago,"; } }

        public static string CLS_PagosERP_pago_folioPagoERP { get { return "'' AS FolioPago_ERP,"; } }

        public static string CLS_PagosERP_pago_formaPago { get { return "P.FormaPago,"; } }

        public static string CLS_PagosERP_pago_formaPagoERP { get { return "'' AS FormaPago_ERP,"; } }

        public static string CLS_PagosERP_pago_importe_facturacion { get { return "P.ImporteFactura AS Importe_Facturacion,"; } }

        public static string CLS_PagosERP_pago_importe_facturacionERP { get { return "NULL AS Importe_Facturacion_ERP,"; } }

        public static string CLS_PagosERP_pago_importe_pagado { get { return "P.ImportePagado AS Importe_Pagado,"; } }

        public static string CLS_PagosERP_pago_importe_pagadoERP { get { return "NULL AS Importe_Pagado_ERP,"; } }

        public static string CLS_PagosERP_pago_metodoPago { get { return "P.MetodoPago,"; } }

        public static string CLS_PagosERP_pago_metodoPagoERP { get { return "'' AS MetodoPago_ERP"; } }

        public static string CLS_PagosERP_pago_monedaDR { get { return "P.MonedaDR,"; } }

        public static string CLS_PagosERP_pago_monedaDRERP { get { return "'' AS MonedaDR_ERP,"; } }

        public static string CLS_PagosERP_pago_nodocpago { get { return "P.NoDocumentoPago AS NoDocPago,"; } }

        public static string CLS_PagosERP_pago_parcialidad { get { return "P.Parcialidad,"; } }

        public static string CLS_PagosERP_pago_parcialidaderp { get { return "NULL AS Parcialidad_ERP,"; } }

        public static string CLS_PagosERP_pago_referenciaERP { get { return "P.ReferenciaERP,"; } }

        public static string CLS_PagosERP_pago_referenciaERPERP { get { return "'' AS ReferenciaERP_ERP,"; } }

        public static string CLS_PagosERP_pago_serieF { get { return "P.SeriePago,"; } }

        public static string CLS_PagosERP_pago_seriePagoERP { get { return "'' AS SeriePago_ERP,"; } }

        public static string CLS_PagosERP_pago_tipocambioDR { get { return "P.TipoCambioDR,"; } }

        public static string CLS_PagosERP_pago_tipocambioDRERP { get { return "NULL AS TipoCambioDR_ERP,"; } }

        public static string CLS_PagosERP_select_first { get { return "SELECT"; } }

        public static string CLS_PagosERP_select_fourth { get { return "P.ClaveProveedor, P.RFCProveedor, P.RazonSocialProveedor, P.FechaPago, P.Moneda, P.TipoCambio, P.MontoPago,"; } }

        public static string CLS_PagosERP_select_second { get { return "P.NUM_DOC AS Id,"; } }

        public static string CLS_PagosERP_select_third { get { return "P.Version, P.RFCEmisor, P.OrigenComprobante, P.TipoComprobante,"; } }

        public static string CLS_Pagos_Erp_No_Enviado { get { return "Error al obtener los pagos no enviados: {0}"; } }

        public static string Err_DAL_CLS_PagoConciliado_DAL_GetConciliacionPagos { get { return "Error al obtener la conciliación de pagos: {0}"; } }

        public static string Err_DAL_CLS_PagoConciliado_DAL_Insert { get { return "Error al insertar el pago conciliado: {0}"; } }

        public static string Err_DAL_CLS_PagoConciliado_DAL_VerificarPagosNoConciliados { get { return "Error al verificar los pagos no conciliados: {0}"; } }

        public static string FROM_SYS_PROCEDURES { get { return "'"; } }

        public static string QueryCompuestoObtenerIdPagoglERP { get { return "AND NoDocumentoPago = '{0}' "; } }

        public static string QueryCompuestoObtenerIdPagoglFolioFactura { get { return "AND FolioFactura = '{0}' "; } }

        public static string QueryCompuestoObtenerIdPagoglFormaPago { get { return "AND FormaPago = '{0}' "; } }

        public static string QueryCompuestoObtenerIdPagoglMontoPago { get { return "AND MontoPago = '{0}' "; } }

        public static string QueryCompuestoObtenerIdPagoglNoVenta { get { return "AND UUIDFactura = '{0}' "; } }

        public static string QueryCompuestoObtenerIdPagoglSerieFactura { get { return "AND SerieFactura = '{0}' "; } }

        public static string Query_CLS_ExisteRegistro { get { return "SELECT CASE WHEN EXISTS (SELECT 1 FROM {0} WITH (NOLOCK) WHERE NUM_DOC > 0 AND OrigenComprobante = '{1}') THEN 1 ELSE 0 END"; } }

        public static string Query_CLS_Temporal_Delete { get { return "DELETE FROM {0}; SELECT @@ROWCOUNT;"; } }

        public static string Query_DeleteByListDoctoPago { get { return "DELETE FROM {0} WHERE {1} IN ('{2}'); SELECT @@ROWCOUNT;"; } }

        public static string Query_DeletePagoByDoctoPago { get { return "DELETE FROM {0} WHERE {1} = '{2}'; SELECT @@ROWCOUNT;"; } }

        public static string Query_FindIdByDoctoPagoSerieFolio { get { return "SELECT NUM_DOC FROM {0} WITH (NOLOCK) WHERE NUM_DOC > 0 AND {1} = '{2}' AND {3} = '{4}' AND {5} = '{6}'"; } }

        public static string Query_FindIdByDoctoPagoUUID { get { return "SELECT NUM_DOC FROM {0} WITH (NOLOCK) WHERE NUM_DOC > 0 AND {1} = '{2}' AND {3} = '{4}'"; } }

        public static string Query_GetPagosERPById { get { return "SELECT * FROM {0} WITH (NOLOCK) WHERE NUM_DOC = {1}"; } }

        public static string Query_ObtenerDatosParaEnviar { get { return "SELECT * FROM {0} WITH (NOLOCK) WHERE RFCEmisor = '{1}' AND ISNULL(Enviado, 0) = 0"; } }

        public static string Query_StoredProcedure { get { return "usp_RPT_PAGOSERP_AUDITANET"; } }

        public static string Query_StoredProcedureERPEjecutivo { get { return "usp_RPT_ERPPAGOSEJECUTIVO"; } }

        public static string Query_StoredProcedureNOEMITIDOS { get { return "usp_RPT_PAGOSERP_NOEMITIDOS_AUDITANET"; } }

        public static string Query_StoredProcedureRESUMIDOANUAL { get { return "usp_RPT_REPORTERESUMIDOANUALPAGOS"; } }

        public static string Query_StoredProcedureSAT { get { return "usp_RPT_PAGOS_AUDITANET"; } }

        public static string Query_StoredProcedure_RPT_ERP_PAGOS_EJECUTIVO { get { return "usp_RPT_ERPPAGOSEJECUTIVO"; } }

        public static string Query_StoredProcedure_RPT_ERP_PAGOS_EJECUTIVO_ANUAL_RESUMIDO { get { return "usp_RPT_REPORTERESUMIDOANUALPAGOS"; } }

        public static string Query_StoredProcedure_RPT_PAGOS { get { return "usp_RPT_PAGOSERP_AUDITANET"; } }

        public static string Query_StoredProcedure_RPT_PAGOS_AUDITANET { get { return "usp_RPT_PAGOS_AUDITANET"; } }

        public static string Query_StoredProcedure_RPT_PAGOS_ERP { get { return "usp_RPT_PAGOS_ERP"; } }

        public static string SELECT_COUNT_ASTERICS { get { return "SELECT COUNT(*) FROM sys.procedures WHERE name = '"; } }

        public static string Script_getPagosERPAll { get { return "SELECT * FROM {0} WITH (NOLOCK)"; } }

        public static string Script_getPagosERPPrefix { get { return "SET DATEFORMAT ymd; "; } }

        public static string StoredProcedureFacturasERPNoEmitidosComplementariosName { get { return "usp_RPT_FACTURAS_NOEMITIDOS_COMPLEMENTARIOS"; } }

        public static string Str_Connection_WR { get { return "Initial Catalog={0};Data Source={1};Persist Security Info=True;Integrated Security=SSPI"; } }

        public static string Str_Connection_WR_UsPass { get { return "Data Source={0};User Id={1};Password={2};Initial Catalog={3}"; } }

        public static string SubErp { get { return "ERP"; } }

        public static string SubSQL { get { return "SAT"; } }

        public static string TablaPrincipal { get { return "Principal"; } }

        public static string WHERE_NAME_EQUAL { get { return "AND '' <>"; } }

        public static string query_GetFiltroById { get { return "SELECT TOP 1 NUM_DOC FROM {0} WITH (NOLOCK) WHERE NUM_DOC > 0 {1}"; } }

        #endregion

        /// <summary>
        /// Textos y nombres con los que CLS_IoXML_BAL lee los CFDI: tablas y columnas del DataSet del XML (nodos y
        /// atributos del CFDI), formatos y mensajes.
        /// </summary>
        public static class Language
        {
            #region Nodos y atributos del CFDI

            public const string CFDI_COMPROBANTE = "Comprobante";
            public const string COMPROBANTE_FECHA = "Fecha";
            public const string CFDI_CONCEPTOS = "Conceptos";
            public const string CFDI_CONCEPTO_CONCEPTOS = "Concepto";
            public const string CFDI_CONCEPTO_IMPUESTOS = "Impuestos";
            public const string CFDI_CONCEPTO_TRASLADOS = "Traslado";
            public const string CFDI_CONCEPTO_RETENCIONES = "Retencion";
            public const string COMPROBANTE_BASE_CONCEPTO = "Base";
            public const string COMPROBANTE_TASA = "TasaOCuota";
            public const string COM_IMPORTECONCEPTO = "Importe";
            public const string TFD = "TimbreFiscalDigital";
            public const string TFD_UUID = "UUID";
            public const string TFD_FTIMBRADO = "FechaTimbrado";
            public const string TFD_NO_CERTIFICADO_SAT = "NoCertificadoSAT";
            public const string TFD_SELLO_CFD = "SelloCFD";
            public const string TFD_SELLO_SAT = "SelloSAT";

            #endregion

            #region Valores

            /// <summary>Nombre del IVA en los CFDI 3.2 (en 3.3 y 4.0 es la clave 002).</summary>
            public const string CFDi_IMPUESTOS_IVA = "IVA";
            /// <summary>Nombre del IEPS en los CFDI 3.2 (en 3.3 y 4.0 es la clave 003).</summary>
            public const string CFDi_IMPUESTOS_IEPS = "IEPS";
            /// <summary>Tipo de factor de los impuestos exentos, que no tienen tasa o cuota.</summary>
            public const string IMPUESTOS_RETENIDOS = "EXENTO";
            public const string RETENCIONES_NAME = "Retencion";
            /// <summary>Tipo de cambio vacío (pesos) y el que se le asigna.</summary>
            public const string PESOS = "";
            public const string TIPO_CAMBIO = "1";
            /// <summary>Tipo de fecha de la configuración que toma la fecha de timbrado.</summary>
            public const string TIMBRE = "Fecha de Timbrado";
            public const string AGRUPACION_CLASIFICADO_DEPARTAMENTO = "CLASIFICADO POR DEPARTAMENTO";
            public const string ORIGEN_INTERNO = "Interno";
            public const string CFDI_RELACIONADO_SEPARATOR = ",";
            public const string FORMATO_FECHA_HORA = "yyyy-MM-ddTHH:mm:ss";

            #endregion

            #region Archivos

            public const string CFDXMLFILENAME = "{0}.xml";
            public const string FILE_EXTENSIONXML = ".xml";
            public const string USTR_MODULO_OBJETO = "OBJETO";
            /// <summary>La ruta puede venir como URI de archivo: se quita el esquema y se decodifican los espacios.</summary>
            public const string PATH_SITUACION_1 = "file:///";
            public const string PATH_SITUACION_2 = "";
            public const string PATH_SITUACION_3 = "%20";
            public const string PATH_SITUACION_4 = " ";

            #endregion

            #region Mensajes

            public const string MSG_IS_NOT_COMPROBANTE_TYPE = "El archivo no es un comprobante fiscal digital.";
            public const string MESSAGE_NO_INFORMATION = "Sin información";

            #endregion
        }
    }
}
