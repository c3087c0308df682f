/*
 * Holds one detail row made up of an identifier, a date, a person's rfc, curp, name and social
 * security number, and an amount, as settable properties over private fields. FieldNames gives the
 * SAT-suffixed column for each value.
 */
using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    public class CLS_ValesDeDespensaDET_Info
    {
        public class FieldNames
        {
            /// <summary>
            /// The key column here is written "Num_Doc", not "NUM_DOC" as in the other record
            /// classes, so a case-sensitive column match treats them as different names.
            /// </summary>
            public const string Id = "Num_Doc";
            /// <summary>
            /// The other constants are the lower-case property name plus "SAT"; for example,
            /// numSeguridadSocial maps to "numSeguridadSocialSAT".
            /// </summary>
            public const string identificador = "identificadorSAT";
            public const string fecha = "fechaSAT";
            public const string rfc = "rfcSAT";
            public const string curp = "curpSAT";
            public const string nombre = "nombreSAT";
            public const string numSeguridadSocial = "numSeguridadSocialSAT";
            public const string importe = "importeSAT";
        }


        #region [Variables Locales]
        private int _Id;
        private string _identificador;
        /// <summary>
        /// fecha stays at DateTime.MinValue until it is assigned, because the constructor sets
        /// nothing.
        /// </summary>
        private DateTime _fecha;
        private string _rfc;
        private string _curp;
        private string _nombre;
        private string _numSeguridadSocial;
        /// <summary>
        /// importe is a double, with about 15 to 16 significant digits, unlike the float amounts in
        /// CLS_ImpuestosTrasladosInfo. Copying a value from there to here keeps float's rounding;
        /// for example, 0.16f becomes about 0.1599999964.
        /// </summary>
        private double _importe;
        #endregion
        #region [ Constructor normal ]
        public CLS_ValesDeDespensaDET_Info()
        {
        }
        #endregion

        #region Propiedades

        
        public int Id
		{
			get{ return this._Id; }
			set { this._Id = value; }
		}
        
        public string identificador
        {
            get { return this._identificador; }
            set { this._identificador = value; }
        }
        
        public DateTime fecha
        {
            get { return this._fecha; }
            set { this._fecha = value; }
        }
        
        public string rfc
        {
            get { return this._rfc; }
            set { this._rfc = value; }
        }
        
        public string curp
        {
            get { return this._curp; }
            set { this._curp = value; }
        }
        
        public string nombre
        {
            get { return this._nombre; }
            set { this._nombre = value; }
        }
        
        public string numSeguridadSocial
        {
            get { return this._numSeguridadSocial; }
            set { this._numSeguridadSocial = value; }
        }
        
        public double importe
        {
            get { return this._importe; }
            set { this._importe = value; }
        }


        #endregion
    }
}
