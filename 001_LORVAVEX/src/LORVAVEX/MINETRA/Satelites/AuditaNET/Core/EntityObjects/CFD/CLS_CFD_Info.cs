namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CFD
{
    /// <summary>
    /// Book de comprobantes (CFD) que la conciliación de pagos (CLS_PagoConciliado_DAL) une con sus pagos.
    /// </summary>
    public class CLS_CFD_Info
    {
        public const string BookName = "CFD";
    }
}
