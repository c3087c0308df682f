/*
 * Records the download state of one date, split into year, month and day. It stores whether that
 * date was downloaded, a total count, the date of the latest item, a series/folio string and a
 * voucher type. FielNames gives the column each value maps to. LastComprobante is derived rather
 * than stored and turns the latest date into display text.
 */
using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    public class CLS_RegistroComprobantesDescargados
    {
        public class FielNames
        {
            public const string Id="NUM_DOC";
            /// <summary>
            /// The year column is "ANIO", written without the ñ used in the property name Año.
            /// </summary>
            public const string Año = "ANIO";
            public const string Mes = "MES";
            public const string Dia = "DIA";
            /// <summary>
            /// Descargado, TotalComprobantes and FechaUltimoComprobante map to the English column
            /// names "DOWNLOADED", "TOTAL" and "LASTDATE", so the property names cannot be used to
            /// guess the column names.
            /// </summary>
            public const string Descargado = "DOWNLOADED";
            public const string TotalComprobantes = "TOTAL";
            public const string FechaUltimoComprobante = "LASTDATE";
            public const string SerieFolio = "SERIEFOLIO";
            public const string TipoComprobante = "TipoComprobante";
        }


        #region [Variables Locales]
        private int _Id;
        private int _año;
        private int _mes;
        private int _dia;
        private bool _descargado;
        private int _totalComprobantes;
        /// <summary>
        /// This field stays at DateTime.MinValue until it is assigned, because the constructor sets
        /// nothing. LastComprobante treats that value as "no date".
        /// </summary>
        private DateTime _fechaUltimoComprobante;
        private string _sierieFolio;
        private string _tipoComprobante;
        #endregion
        #region [ Constructor normal ]
        public CLS_RegistroComprobantesDescargados()
        {
        }
        #endregion

        #region Propiedades

        
        public int Id
		{
			get{ return this._Id; }
			set { this._Id = value; }
		}
        
        public int Año
        {
            get { return this._año; }
            set { this._año = value; }
        }
        
        public int Mes
        {
            get { return this._mes; }
            set { this._mes = value; }
        }
        
        public int Dia
        {
            get { return this._dia; }
            set { this._dia = value; }
        }
        
        public bool Descargado
        {
            get { return this._descargado; }
            set { this._descargado = value; }
        }
        
        public int TotalComprobantes
        {
            get { return this._totalComprobantes; }
            set { this._totalComprobantes = value; }
        }
        
        public DateTime FechaUltimoComprobante
        {
            get { return this._fechaUltimoComprobante; }
            set { this._fechaUltimoComprobante = value; }
        }
        
        public string SerieFolio
        {
            get { return this._sierieFolio; }
            set { this._sierieFolio = value; }
        }
        
        /// <summary>
        /// This property has no column in FielNames; it is computed on each read. An unset date
        /// (DateTime.MinValue) gives an empty string, and any other date gives
        /// FechaUltimoComprobante.ToString(), so the text format follows the current thread
        /// culture.
        /// </summary>
        public string LastComprobante
        {
            get
            {
                return (FechaUltimoComprobante != DateTime.MinValue)?FechaUltimoComprobante.ToString():string.Empty;
            }
        }

        public string TipoComprobante
        {
            get
            {
                return _tipoComprobante;
            }

            set
            {
                _tipoComprobante = value;
            }
        }


        #endregion
    }
}
