namespace Source.CORE.AuditaNET.Core.DataAccess.Properties
{
    /// <summary>
    /// Textos, formatos y consultas del diario de CFDI del SAT (CLS_SatCfdiDiario_DAL). Las consultas de resumen
    /// cuentan por día los comprobantes de la maestra del SAT (gMaestraSAT) emitidos o recibidos por el RFC.
    /// </summary>
    public static class CLS_INFO
    {
        #region Formatos y llaves

        public const string FORMAT_DATE = "yyyy-MM-dd";
        public const string KEY_LBLSTA = "lblStatus";
        public const string KEY_RELATION = "RelacionFecha";
        /// <summary>Marca de las licencias Demo PyME en el serial: sus recibidos se cuentan por entrada, no por la descarga del SAT.</summary>
        public const string KEY_DEMOPYME = "DEMOPYME";

        #endregion

        #region Consultas del book SAT_CFDI_Diario

        /// <summary>{0} tabla, {1} columna fecha, {2} fecha, {3} columna tipo, {4} tipo.</summary>
        public const string SQLQUERY_GETIDSATCFDIDIARIO = "SELECT NUM_DOC FROM {0} WITH (NOLOCK) WHERE NUM_DOC > 0 AND CAST({1} AS DATE) = '{2}' AND {3} = {4}";
        /// <summary>{0} tabla, {1} identificador.</summary>
        public const string SQLQUERY_TABLE_GET_ROW_BYID = "SELECT * FROM {0} WITH (NOLOCK) WHERE NUM_DOC = {1}";
        /// <summary>{0} tabla, {1} columna fecha, {2} fecha inicial, {3} fecha final, {4} columna cantidad.</summary>
        public const string SQLQURY_GET_CONSULTA_RANGO_FECHASCANTIDAD = "SELECT * FROM {0} WITH (NOLOCK) WHERE NUM_DOC > 0 AND CAST({1} AS DATE) BETWEEN '{2}' AND '{3}' ORDER BY {1}, {4} DESC";
        /// <summary>{0} tabla, {1} columna fecha, {2} fecha inicial, {3} fecha final, {4} columna tipo, {5} tipo, {6} columna cantidad.</summary>
        public const string SQLQURY_GET_CONSULTA_RANGO_FECHASCANTIDADTIPO = "SELECT * FROM {0} WITH (NOLOCK) WHERE NUM_DOC > 0 AND CAST({1} AS DATE) BETWEEN '{2}' AND '{3}' AND {4} = {5} ORDER BY {1}, {6} DESC";
        /// <summary>{0} tabla, {1} columna fecha, {2} fecha inicial, {3} fecha final, {4} columna estatus, {5} columna tipo, {6} tipo: los días aún no existentes en la base.</summary>
        public const string SQLQURY_GET_CONSULTA_RANGO_FECHASCANTIDADTIPOESTATUS = "SELECT * FROM {0} WITH (NOLOCK) WHERE NUM_DOC > 0 AND CAST({1} AS DATE) BETWEEN '{2}' AND '{3}' AND ISNULL({4}, 0) = 0 AND {5} = {6} ORDER BY {1}";

        #endregion

        #region Resumen diario de la base

        private const string ResumenSelect = "SELECT CAST(FechaFacturacionSAT AS DATE) AS Fecha, COUNT(*) AS Numero FROM gMaestraSAT WITH (NOLOCK) WHERE NUM_DOC > 0 ";
        private const string ResumenGroup = " GROUP BY CAST(FechaFacturacionSAT AS DATE) ORDER BY Fecha";
        /// <summary>Las entradas: los comprobantes de ingreso, como los guarda CLS_IoXML_BAL.getTipoComprobante (CFDI 3.3 "i", 3.2 "ingreso").</summary>
        private const string Entradas = " AND TipoComprobanteSAT IN ('i', 'ingreso')";

        /// <summary>Emitidos: {0} año, {1} mes, {2} días del mes, {3} RFC.</summary>
        public const string BY_CONSULTA_RESUMEN_CFDI_FACTURA_ANIOMES = ResumenSelect + "AND RFCEmisorSAT = '{3}' AND CAST(FechaFacturacionSAT AS DATE) BETWEEN DATEFROMPARTS({0}, {1}, 1) AND DATEFROMPARTS({0}, {1}, {2})" + ResumenGroup;
        /// <summary>Emitidos: {0} año, {1} RFC.</summary>
        public const string BY_CONSULTA_RESUMEN_CFDI_FACTURA_ANIO = ResumenSelect + "AND RFCEmisorSAT = '{1}' AND YEAR(FechaFacturacionSAT) = {0}" + ResumenGroup;
        /// <summary>Recibidos capturados como entradas (comprobantes de ingreso): {0} año, {1} mes, {2} días del mes, {3} RFC.</summary>
        public const string BY_CONSULTA_RESUMEN_CFDI_FACTURA_RECIBIDAS_ENTRADAS_ANIOMES = ResumenSelect + "AND RFCReceptorSAT = '{3}'" + Entradas + " AND CAST(FechaFacturacionSAT AS DATE) BETWEEN DATEFROMPARTS({0}, {1}, 1) AND DATEFROMPARTS({0}, {1}, {2})" + ResumenGroup;
        /// <summary>Recibidos capturados como entradas (comprobantes de ingreso): {0} año, {1} RFC.</summary>
        public const string BY_CONSULTA_RESUMEN_CFDI_FACTURA_RECIBIDAS_ENTRADAS_ANIO = ResumenSelect + "AND RFCReceptorSAT = '{1}'" + Entradas + " AND YEAR(FechaFacturacionSAT) = {0}" + ResumenGroup;
        /// <summary>Recibidos descargados del SAT: {0} año, {1} mes, {2} días del mes, {3} RFC.</summary>
        public const string BY_CONSULTA_RESUMEN_CFDI_FACTURA_RECIBIDAS_ENTRADAS_WS = ResumenSelect + "AND RFCReceptorSAT = '{3}' AND CAST(FechaFacturacionSAT AS DATE) BETWEEN DATEFROMPARTS({0}, {1}, 1) AND DATEFROMPARTS({0}, {1}, {2})" + ResumenGroup;
        /// <summary>Recibidos descargados del SAT: {0} año, {1} RFC.</summary>
        public const string BY_CONSULTA_RESUMEN_CFDI_FACTURA_RECIBIDAS_ENTRADAS_ANIO_WS = ResumenSelect + "AND RFCReceptorSAT = '{1}' AND YEAR(FechaFacturacionSAT) = {0}" + ResumenGroup;
        /// <summary>Emitidos en la base de una sucursal: {0} año y {1} mes iniciales, {2} año y {3} mes finales, {4} días del mes final, {5} RFC.</summary>
        public const string CONSULTA_RESUMEN_STATICMULTIEMPRESA = ResumenSelect + "AND RFCEmisorSAT = '{5}' AND CAST(FechaFacturacionSAT AS DATE) BETWEEN DATEFROMPARTS({0}, {1}, 1) AND DATEFROMPARTS({2}, {3}, {4})" + ResumenGroup;
        /// <summary>Recibidos en la base de una sucursal: {0} año y {1} mes iniciales, {2} año y {3} mes finales, {4} días del mes final, {5} RFC.</summary>
        public const string CONSULTA_RESUMEN_STATICMULTIEMPRESARECIBIDAS = ResumenSelect + "AND RFCReceptorSAT = '{5}' AND CAST(FechaFacturacionSAT AS DATE) BETWEEN DATEFROMPARTS({0}, {1}, 1) AND DATEFROMPARTS({2}, {3}, {4})" + ResumenGroup;

        #endregion

        #region Columnas de la comparación SAT contra base

        public const string TOTALSAT = "TotalSAT";
        public const string TOTALBD = "TotalBD";
        public const string SEARCH = "Buscar";
        public const string FECHAD = "Dia";
        public const string SEARCHMAS500 = "Proyecto";
        public const string ESTATUS = "Estatus";
        public const string SATEMITIDAS = "SATEmitidos";
        public const string SATRECIBIDA = "SATRecibidos";
        public const string BDEMITIDAS = "BDEmitidos";
        public const string BDRECIBIDAS = "BDRecibidos";
        public const string MSJMASQUINI = "MasDeQuinientos";
        public const string MASQUINIENTOS = "MasQuinientos";
        public const string EMITIDAS = "Emitidos";
        public const string RECIBIDAS = "Recibidos";
        public const string BOTH = "Emitidos y recibidos";

        #endregion

        #region Estatus del día

        public const string NOSENCUENTRACOMPLETO = "No se encuentra completo";
        public const string LBLCOMPLETOSCAPTURADOS = "Completos y capturados";
        public const string NROAMABS = "Hay más comprobantes en la base que en el SAT";
        public const string COMPINCOMPLETASAMBS = "Comprobantes incompletos, falta el análisis de emitidos o recibidos";
        public const string COMPINCOMPLETASAMBS500 = "Emitidos incompletos, el SAT reporta más de 500 comprobantes";
        public const string COMPINCOMPLETARBS500 = "Recibidos incompletos, el SAT reporta más de 500 comprobantes";
        public const string NROREPETIDA = "Faltan emitidos y recibidos en la base";
        public const string NROREPETIDA2 = "Las cantidades del SAT y de la base no coinciden";
        public const string NROAMABS500 = "Faltan emitidos en la base, el SAT reporta más de 2000";
        public const string NROAMBS500 = "Faltan emitidos en la base";
        public const string NROARBS500 = "Faltan recibidos en la base, el SAT reporta más de 2000";
        public const string NROARBS520 = "Faltan recibidos en la base";
        public const string NROAMBS2 = "Faltan emitidos en la base";
        public const string NROARBS2 = "Faltan recibidos en la base";

        #endregion

        #region Mensajes

        public const string KEY_ENTITYDATA = "No se recibió la información del diario de CFDI.";
        public const string MSJ_VALUESNOTRECEIVED = "No se recibieron los valores del registro.";
        public const string MSJ_IDCFDIDIARIO = "No se encontró el registro del diario de CFDI.";
        public const string MSJ_NOTINFOMAESTRA = "No encontré la tabla de encabezado del book [{0}].";
        public const string MSJ_INSERTIN_DATA = "Error al insertar el registro del diario de CFDI: {0}";
        public const string MSJ_UPDATEIN_DATA = "Error al actualizar el registro del diario de CFDI: {0}";
        public const string MSJ_INSERTINSOLICITUD_DATA = "Error al insertar el registro del diario de CFDI de la solicitud: {0}";
        public const string MSJ_UPDATEINSOLICITUD_DATA = "Error al actualizar el registro del diario de CFDI de la solicitud: {0}";
        public const string MSJ_BYIDCFDIDIARIODAL = "Error al obtener el identificador del diario de CFDI: {0}";
        public const string MSJ_ENTITYOBJECTSATCFDIDIARIODAL = "Error al obtener el registro del diario de CFDI: {0}";
        public const string BYNAME_BY_RANK_SATCFDIDIARIODAL = "Error al obtener el diario de CFDI del periodo: {0}";
        public const string BYNAME_BY_RANK_MULTISATCFDIDIARIODAL = "Error al obtener el diario de CFDI del periodo de la sucursal: {0}";
        public const string MSJRELACIONCFDICONSULTA = "Error al consultar la relación de CFDI del SAT contra la base: {0}";
        public const string MSJRELACIONCFDIMULTIEMPRESA = "Error al consultar la relación de CFDI de las sucursales: {0}";
        public const string MSJ_OBTERGETDATA = "Error al obtener los datos del diario: {0}";
        public const string MSJ_OBTERGETDATAMULTIEMPRESA = "Error al obtener los datos del diario de las sucursales: {0}";
        public const string MSJ_RESPRFCLICENC = "No se obtuvo la información de la compañía.";
        public const string MSJWS = "Consultando el diario del SAT ";
        public const string MSJDB = "Consultando la base de datos ";
        public const string TICKTKCONSULTAINIWS = "Inicio de la consulta del SAT";
        public const string TICKTKCONSULTAINIBD = "Inicio de la consulta de la base";

        #endregion
    }
}
