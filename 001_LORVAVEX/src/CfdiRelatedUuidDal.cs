/*
 * Adapts the base data layer for related CFDI UUIDs to the "Pagos" book with its own field-name
 * set; the connection name goes straight to the base.
 */
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;

internal sealed class CfdiRelatedUuidDal : CLS_UUIDRelacionadoCFDI_DAL
{
  private UuidRelacionadoFieldNames fieldNames = new UuidRelacionadoFieldNames();

  public CfdiRelatedUuidDal(string connectionName = "") : base(connectionName)
  {
  }

  public override string BookName => "Pagos";

  public override CLS_UUIDRelacionadoCFDI_Info.FieldNames FieldName => this.fieldNames;
}
