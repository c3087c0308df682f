/*
 * Holds one vouchers header read or written by column name: an integer key, version, operation
 * type, employer registration, account number, total and UUID, plus a list of detail rows. The
 * nested FieldNames class gives the column name for each scalar property, so callers can pair a
 * column with its property without writing the string twice. The properties are plain get/set
 * wrappers with no checks, so any value, including null strings, is stored as given.
 */
using System.Collections.Generic;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    public class CLS_ValesDeDespensa_Info
    {
        private int _Id;
        private double _version;
        private string _tipoOperacion;
        private string _registroPatronal;
        private string _numeroDeCuenta;
        private double _total;
        private string _UUID;
        /// <summary>
        /// Not created by the constructor, so Detalles stays null until a caller assigns a list;
        /// code that iterates it must check for null first.
        /// </summary>
        private List<CLS_ValesDeDespensaDET_Info> _Detalles;

        public CLS_ValesDeDespensa_Info()
        {

        }

        /// <summary>
        /// Holds only constants, so instances carry no state. Detalles has no entry here, so the
        /// detail list has no column name on this header.
        /// </summary>
        public class FieldNames
        {
            /// <summary>
            /// The key maps to NUM_DOC, while the other columns end in SAT.
            /// </summary>
            public const string Id = "NUM_DOC";
            public const string version = "versionSAT";
            public const string tipoOperacion = "tipoOperacionSAT";
            public const string registroPatronal = "registroPatronalSAT";
            public const string numeroDeCuenta = "numeroDeCuentaSAT";
            public const string total = "totalSAT";
            public const string UUID = "UUIDSAT";

            public FieldNames()
            {

            }
        }

        #region Propieties

        public int Id
        {
            get { return _Id; }
            set { _Id = value; }
        }
        public double version
        {
            get { return _version; }
            set { _version = value; }
        }
        public string tipoOperacion
        {
            get { return _tipoOperacion; }
            set { _tipoOperacion = value; }
        }
        public string registroPatronal
        {
            get { return _registroPatronal; }
            set { _registroPatronal = value; }
        }
        public string numeroDeCuenta
        {
            get { return _numeroDeCuenta; }
            set { _numeroDeCuenta = value; }
        }
        /// <summary>
        /// Stored as double, as version is, so amounts carry binary floating-point rounding.
        /// </summary>
        public double total
        {
            get { return _total; }
            set { _total = value; }
        }
        public string UUID
        {
            get { return _UUID; }
            set { _UUID = value; }
        }
        public List<CLS_ValesDeDespensaDET_Info> Detalles
        {
            get { return _Detalles; }
            set { _Detalles = value; }
        }
        #endregion
    }
}
