/*
 * Holds one impuesto amount linked to a comprobante through IdComprobante, with FieldNames giving
 * the string name for each property.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
	public class CLS_ImpuestosRetencionesInfo
	{
		#region "  Fields  "
		private int _Id;
		private int _IdComprobante;
		private string _impuesto;
		private float _importe;
		#endregion

		#region "  Properties  "
		public int Id
		{
			get
			{
				return this._Id;
			}
			set
			{
				this._Id = value;
			}
		}
		/// <summary>
		/// Holds the Id of the related comprobante; no link is checked here.
		/// </summary>
		public int IdComprobante
		{
			get
			{
				return this._IdComprobante;
			}
			set
			{
				this._IdComprobante = value;
			}
		}
		public string impuesto
		{
			get
			{
				return this._impuesto;
			}
			set
			{
				this._impuesto = value;
			}
		}
		public float importe
		{
			get
			{
				return this._importe;
			}
			set
			{
				this._importe = value;
			}
		}
		#endregion

		#region "Constantes"
		public class FieldNames
		{
			/// <summary>
			/// Id maps to "NUM_DOC"; the other constants match their property names.
			/// </summary>
			public const string Id = "NUM_DOC";
			public const string IdComprobante = "IdComprobante";
			public const string impuesto = "impuesto";
			public const string importe = "importe";
		}
		#endregion
	}
}
