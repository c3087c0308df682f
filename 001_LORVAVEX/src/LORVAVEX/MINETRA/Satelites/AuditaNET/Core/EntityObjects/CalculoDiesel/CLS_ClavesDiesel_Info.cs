/*
 * Holds one diesel key entry with an integer key, a Clave and a Nombre. The nested FieldNames
 * class gives their column names, and the properties store values unchecked.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CalculoDiesel
{
    public class CLS_ClavesDiesel_Info
    {
        private int _Id;
        private string _Clave;
        private string _Nombre;
        public CLS_ClavesDiesel_Info()
        {

        }

        /// <summary>
        /// Only the key maps to NUM_DOC. The other column names equal the property names, with no
        /// SAT suffix.
        /// </summary>
        public class FieldNames
        {
            public const string Id = "NUM_DOC";
            public const string Clave = "Clave";
            public const string Nombre = "Nombre";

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
        public string Clave
        {
            get { return _Clave; }
            set { _Clave = value; }
        }
        public string Nombre
        {
            get { return _Nombre; }
            set { _Nombre = value; }
        }

        #endregion
    }
}
