using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper;
using FieldNames = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper.CLS_Bitacora_UpdateAndExclude_Paper_Info.FieldNames;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper
{
    /// <summary>
    /// Bitácora de las modificaciones (números de registro SAP) y exclusiones hechas a los comprobantes de Paper:
    /// da las consultas de sus reportes (preguntas DateFrom, DateTo y Registro).
    /// </summary>
    public class CLS_Bitacora_UpdateAndExclude_PaperBAL
    {
        public const string BookName = "Bitacora_UpdateAndExclude_Paper";

        public string ConnectionString { get; set; }

        #region Metodos
        /// <summary>Consulta del reporte de la bitácora de modificaciones.</summary>
        public string ScriptsBitacoraModificaciones()
        {
            return Script(CLS_Bitacora_UpdateAndExclude_Paper_Info.ProcesosPaper.Modificar);
        }

        /// <summary>Consulta del reporte de la bitácora de exclusiones.</summary>
        public string ScriptsBitacoraExclusiones()
        {
            return Script(CLS_Bitacora_UpdateAndExclude_Paper_Info.ProcesosPaper.Excluir);
        }

        private string Script(CLS_Bitacora_UpdateAndExclude_Paper_Info.ProcesosPaper proceso)
        {
            CLS_MAESTRA maestra = new CLS_MAESTRA();
            if (!string.IsNullOrEmpty(ConnectionString)) maestra.ConnectionString = ConnectionString;
            string table = maestra.GetHeaderTableName(BookName);

            return string.Format(
                "SELECT B.{1}, B.{2}, B.{3}, B.{4}, B.{5}, B.{6}, B.{7}, B.DTCreated FROM {0} B " +
                "WHERE B.{7} = '{8}' AND CAST(B.DTCreated AS DATE) BETWEEN @DateFrom AND @DateTo " +
                "AND (ISNULL(@Registro, '') = '' OR B.{3} = @Registro OR B.{4} = @Registro) ORDER BY B.DTCreated",
                table, FieldNames.Id, FieldNames.UUID, FieldNames.CfdiNumRegistroSAP, FieldNames.PaymentNumRegistroSAP,
                FieldNames.Motivo_Cambio, FieldNames.Accion, FieldNames.Proceso, proceso.ToString());
        }
        #endregion
    }
}
