namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    /// <summary>
    /// Nombres de las columnas del libro TipoRelacionCFDISAT (CLS_TipoRelacionCFDI_DAL): los mismos que los del libro de Zalrevik.
    /// </summary>
    public class CLS_TipoRelacionCFDI_Info : Zalrevik.Core.EntityObjects.CLS_TipoRelacionCFDI_Info.FieldNames
    {
    }
}
