/*
 * Carries one certificate-and-key record as plain values: the certificate and key paths, the RFC,
 * a ClavePrivada string, a validity window and a Notificar flag. FieldNames gives the string name
 * tied to each property. Nothing is checked or normalized on set.
 */
using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    public class CLS_FielTemporalInfo
    {
        #region "  Constantes  "
        /// <summary>
        /// Each constant matches its property name except Id, which maps to "Num_Doc". That casing
        /// differs from the "NUM_DOC" used by the other classes in this namespace.
        /// </summary>
        public class FieldNames
        {
            public const string Id = "Num_Doc";
            public const string RutaCertificado = "RutaCertificado";
            public const string RutaKey = "RutaKey";
            public const string RFC = "RFC";
            public const string ClavePrivada = "ClavePrivada";
            public const string ValidoDe = "ValidoDe";
            public const string ValidoHasta = "ValidoHasta";
            public const string Notificar = "Notificar";
        }
        #endregion

        #region "  Declaraciones  "
        private int _Id;
        private string _RutaCertificado;
        private string _RutaKey;
        private string _ClavePrivada;
        private string _RFC;
        private DateTime _ValidoDe;
        private DateTime _ValidoHasta;
        private bool _Notificar;
        #endregion

        #region "  Propiedades  "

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

        public string RutaCertificado
        {
            get
            {
                return this._RutaCertificado;
            }

            set
            {
                this._RutaCertificado = value;
            }
        }

        public string RutaKey
        {
            get
            {
                return this._RutaKey;
            }

            set
            {
                this._RutaKey = value;
            }
        }

        public string ClavePrivada
        {
            get
            {
                return this._ClavePrivada;
            }

            set
            {
                this._ClavePrivada = value;
            }
        }

        /// <summary>
        /// Returned exactly as set, unlike CLS_FIEL_Info.RFC, which trims and upper-cases.
        /// </summary>
        public string RFC
        {
            get
            {
                return this._RFC;
            }

            set
            {
                this._RFC = value;
            }
        }

        /// <summary>
        /// When unset, both dates are DateTime.MinValue, and nothing here keeps ValidoDe earlier
        /// than ValidoHasta.
        /// </summary>
        public DateTime ValidoDe
        {
            get
            {
                return this._ValidoDe;
            }

            set
            {
                this._ValidoDe = value;
            }
        }

        public DateTime ValidoHasta
        {
            get
            {
                return this._ValidoHasta;
            }

            set
            {
                this._ValidoHasta = value;
            }
        }

        public bool Notificar
        {
            get
            {
                return this._Notificar;
            }

            set
            {
                this._Notificar = value;
            }
        }
        #endregion
    }
}
