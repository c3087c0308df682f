/*
 * Holds one rule record with an integer id, a bool Estatus and the strings condicional, campo,
 * operador, valor, sql, seccion and BookName. The class only stores these values. It neither
 * builds nor runs the sql text, and it does not apply the rule itself.
 */
using System.Xml.Serialization;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP
{
    public class CLS_ExclusionesREP_Info
    {
        private int intId;
        private string strcondicional;
        private string strcampo;
        private string stroperador;
        private string strvalor;
        private string strsql;
        private string strseccion;
        private string strBookName;
        /// <summary>
        /// Estatus reads false until set, and the string fields read null.
        /// </summary>
        private bool blnEstatus;

        public CLS_ExclusionesREP_Info()
        {

        }

        public int Id
        {
            get { return intId; }
            set { intId = value; }
        }

        public string condicional
        {
            get { return strcondicional; }
            set { strcondicional = value; }
        }

        public string campo
        {
            get { return strcampo; }
            set { strcampo = value; }
        }

        public string operador
        {
            get { return stroperador; }
            set { stroperador = value; }
        }

        public string valor
        {
            get { return strvalor; }
            set { strvalor = value; }
        }

        /// <summary>
        /// Returned exactly as assigned; this class does no escaping or checking of the text.
        /// </summary>
        public string sql
        {
            get { return strsql; }
            set { strsql = value; }
        }

        public string seccion
        {
            get { return strseccion; }
            set { strseccion = value; }
        }

        public string BookName
        {
            get { return strBookName; }
            set { strBookName = value; }
        }

        public bool Estatus
        {
            get { return blnEstatus; }
            set { blnEstatus = value; }
        }

        /// <summary>
        /// Keys differ from the lower-case property names: each starts with a capital letter, sql
        /// maps to SQL, and Id maps to NUM_DOC.
        /// </summary>
        public class FieldNames
        {
            public const string Id = "NUM_DOC";
            public const string condicional = "Condicional";
            public const string campo = "Campo";
            public const string operador = "Operador";
            public const string valor = "Valor";
            public const string sql = "SQL";
            public const string seccion = "Seccion";
            public const string BookName = "BookName";
            public const string Estatus = "Estatus";
        }
    }
}
