using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;

/// <summary>
/// Nombres de propiedades del libro de UUID relacionados
/// </summary>
internal sealed class UuidRelationFieldNames : CLS_TipoRelacionCFDI_Info.FieldNames
{
    public UuidRelationFieldNames()
    {
    }

    /// <summary>
    /// Nombre de propiedad: Id
    /// </summary>
    public override string Id { get {return "Id";}  }
    /// <summary>
    /// Nombre de propiedad: Tipo
    /// </summary>
    public override string Tipo { get {return "Tipo";}  }
    /// <summary>
    /// Nombre de propiedad: UUIDMaestra
    /// </summary>
    public override string UUIDMaestra { get {return "UUIDMaestra";}  }
    /// <summary>
    /// Nombre de propiedad: IdOperacion
    /// </summary>
    public override string IdOperacion { get {return "IdOperacion";}  }

    public sealed class EmptyMarker
    {
        public EmptyMarker()
        {
        }
    }
}
