
/*
 * Holds one row of tax values (impuesto, tasa, importe, tipoFactor and Base), keyed by Id and tied
 * to a parent record through IdComprobante, as settable properties over private fields. FieldNames
 * gives the column name for each value, and Id reads from the key column "NUM_DOC" rather than a
 * column named after itself.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    public class CLS_ImpuestosTrasladosInfo
    {
        public class FieldNames
        {
            public const string Id="NUM_DOC";
            public const string IdComprobante = "IdComprobante";
            public const string impuesto = "impuesto";
            public const string tasa = "tasa";
            public const string importe = "importe";
            public const string tipoFactor = "tipoFactor";
            public const string Base = "Base";
        }


        #region [Variables Locales]
        /// <summary>
        /// The constructor sets nothing, so every field starts at its type default: 0 for the
        /// numbers and null for impuesto and tipoFactor.
        /// </summary>
        private int _Id;
        private int _IdComprobante;
        private string _impuesto;
        /// <summary>
        /// tasa, importe and Base are float, which keeps about seven significant digits. A rate of
        /// 0.16 is held as roughly 0.1599999964, so compare these with a tolerance or round them
        /// before comparing or printing.
        /// </summary>
        private float _tasa;
        private float _importe;
        private string _tipoFactor;
        private float _base;

        #endregion
        #region [ Constructor normal ]
        public CLS_ImpuestosTrasladosInfo()
        {
        }
        #endregion

        #region Propiedades

        
        public int Id
		{
			get{ return this._Id; }
			set { this._Id = value; }
		}
        
        public int IdComprobante
        {
            get { return this._IdComprobante; }
            set { this._IdComprobante = value; }
        }
        
        public string impuesto
        {
            get { return this._impuesto; }
            set { this._impuesto = value; }
        }
        
        public float tasa
        {
            get { return this._tasa; }
            set { this._tasa = value; }
        }
        
        public float importe
        {
            get { return this._importe; }
            set { this._importe = value; }
        }
        
        public string tipoFactor
        {
            get { return this._tipoFactor; }
            set { this._tipoFactor = value; }
        }
        
        public float Base
        {
            get { return this._base; }
            set { this._base = value; }
        }


        #endregion
    }
}
