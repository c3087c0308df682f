namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP
{
    /// <summary>
    /// Reglas de negocio de los pagos del ERP; la conciliación con los complementos de pago está en CLS_PagosERP_DAL,
    /// que sólo crea una instancia.
    /// </summary>
    public class CLS_PagosERP_BAL
    {
    }
}
