namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    /// <summary>
    /// Reglas de negocio de los impuestos por producto; el importador de CFDI sólo guarda una instancia.
    /// </summary>
    public class CLS_ImpuestoProductoBAL
    {
    }
}
