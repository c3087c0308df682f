using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.DataLayer;
using EntityObjects = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;


/// <summary>
/// Capa de datos del libro de UUID relacionados
/// </summary>
internal sealed class UuidRelationDataLayer : CLS_TipoRelacionCFDI_DAL
{
    #region Campos

    private UuidRelationFieldNames m_FieldsName = new UuidRelationFieldNames();

    #endregion

    #region Constructores

    /// <summary>
    /// Método que carga los parametros del DAL: SchemaConnectionString
    /// </summary>
    /// <param name="sSchemaConnectionString">Cadena de conexión del esquema... eBook</param>
    public UuidRelationDataLayer(string sSchemaConnectionString = "") : base(sSchemaConnectionString) { }

    #endregion

    #region Propiedades

    /// <summary>
    /// BookName
    /// </summary>
    public override string BookName { get { return StringLookup.wk(996594444); } }
    /// <summary>
    /// FieldName
    /// </summary>
    public override EntityObjects.CLS_TipoRelacionCFDI_Info.FieldNames FieldName { get { return m_FieldsName; } }

    #endregion
}
