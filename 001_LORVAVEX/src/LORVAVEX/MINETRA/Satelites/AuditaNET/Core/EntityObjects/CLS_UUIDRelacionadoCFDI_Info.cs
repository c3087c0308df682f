namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    /// <summary>
    /// Nombres de las columnas del libro UUIDRelacionadoCFDISAT (CLS_UUIDRelacionadoCFDI_DAL): los mismos que los del libro de Zalrevik.
    /// </summary>
    public class CLS_UUIDRelacionadoCFDI_Info : Zalrevik.Core.EntityObjects.CLS_UUIDRelacionadoCFDI_Info.FieldNames
    {
    }
}
