
/*
 * Holds one series definition for an RFC. It includes an operation type, an approval number and
 * year, a folio range with its next folio, an active flag, a key and XML folio text, a book id,
 * and two invoice-related settings. All members are plain get/set pairs over private fields with
 * no validation, except IsRetencion, which is a public field. The constructor assigns nothing, so
 * numbers start at 0, bools at false and strings at null.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    public class CLS_SerieInfo
    {
        public class DataBaseFieldName
        {

        }


        #region [Variables Locales]
        private int _Id;
        private string _RFC;
        private int _operationType;
        private string _Serie;
        private int _ApprovalNumber;
        private int _ApprovalYear;
        /// <summary>
        /// The folio values are long, not int, so numbers above 2,147,483,647 fit. Nothing here
        /// keeps NextFolio between FirstFolio and LastFolio, so an out-of-range value is stored as
        /// given.
        /// </summary>
        private long _FirstFolio;
        private long _LastFolio;
        private long _NextFolio;
        private bool _Active;
        private string _SerialKey;
        /// <summary>
        /// XmlFolios is kept as raw text; this class does not parse or check it.
        /// </summary>
        private string _xmlFolios;
        private int _bookId;
        /// <summary>
        /// TimbraFactura is stored as text, while OmitirFactura and Active are bool, so the two
        /// invoice settings are read and compared differently.
        /// </summary>
        private string _timbraFactura;
        private bool _omitirFactura;
        
        
        #endregion
        #region [ Constructor normal ]
        public CLS_SerieInfo()
        {
        }
        #endregion

        #region Propiedades

        
        public int Id
		{
			get{ return this._Id; }
			set { this._Id = value; }
		}
        
        public string RFC
        {
            get { return this._RFC; }
            set { this._RFC = value; }
        }
        
        public int OperationType
        {
            get { return this._operationType; }
            set { this._operationType = value; }
        }
        
        public string Serie
        {
            get { return this._Serie; }
            set { this._Serie = value; }
        }
        
        public int ApprovalNumber
        {
            get { return this._ApprovalNumber; }
            set { this._ApprovalNumber = value; }
        }
        
        public int ApprovalYear
        {
            get { return this._ApprovalYear; }
            set { this._ApprovalYear = value; }
        }
        
        public long FirstFolio
        {
            get { return this._FirstFolio; }
            set { this._FirstFolio = value; }
        }
        
        public long LastFolio
        {
            get { return this._LastFolio; }
            set { this._LastFolio = value; }
        }
        
        public long NextFolio
        {
            get { return this._NextFolio; }
            set { this._NextFolio = value; }
        }

        public bool Active
        {
            get
            {
                return _Active;
            }

            set
            {
                _Active = value;
            }
        }

        public string SerialKey
        {
            get
            {
                return _SerialKey;
            }

            set
            {
                _SerialKey = value;
            }
        }

        public string XmlFolios
        {
            get
            {
                return _xmlFolios;
            }

            set
            {
                _xmlFolios = value;
            }
        }

        public int BookId
        {
            get
            {
                return _bookId;
            }

            set
            {
                _bookId = value;
            }
        }

        public string TimbraFactura
        {
            get
            {
                return _timbraFactura;
            }

            set
            {
                _timbraFactura = value;
            }
        }

        public bool OmitirFactura
        {
            get
            {
                return _omitirFactura;
            }

            set
            {
                _omitirFactura = value;
            }
        }
        /// <summary>
        /// IsRetencion is a public field rather than a property, so reflection or data binding that
        /// lists only properties will not include it. It starts false.
        /// </summary>
        public bool IsRetencion;

        #endregion
    }
}
