using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;

internal sealed class UuidRelacionadoFieldNames : CLS_UUIDRelacionadoCFDI_Info.FieldNames
{
    /// <summary>
    /// Obtiene el nombre de la columna "Id".
    /// </summary>
    public override string Id
    {
        get { return "Id"; }
    }

    /// <summary>
    /// Obtiene el nombre de la columna del tipo.
    /// </summary>
    public override string IdTipo
    {
        get { return "[416]"; }
    }

    /// <summary>
    /// Obtiene el nombre de la columna del tipo de relación.
    /// </summary>
    public override string TipoRelacion
    {
        get { return "[415]"; }
    }

    /// <summary>
    /// Obtiene el nombre de la columna del UUID maestro.
    /// </summary>
    public override string UUIDMaestra
    {
        get { return "[415_]"; }
    }

    /// <summary>
    /// Obtiene el nombre de la columna de la operación.
    /// </summary>
    public override string IdOperacion
    {
        get { return "[415_1]"; }
    }

    /// <summary>
    /// Obtiene el nombre de la columna del UUID relacionado.
    /// </summary>
    public override string UUIDRelacionado
    {
        get { return "[416_1]"; }
    }
}
