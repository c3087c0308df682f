/*
 * Holds one diesel payment-form entry with an integer key, a Clave and a Descripcion, plus their
 * column names in FieldNames. Values are stored as given, and unset strings stay null.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CalculoDiesel
{
    public class CLS_FormaDePagoDiesel_Info
    {
        private int _Id;
        private string _Clave;
        private string _Descripcion;
        public CLS_FormaDePagoDiesel_Info()
        {

        }

        /// <summary>
        /// The key maps to NUM_DOC. Clave and Descripcion use the property names unchanged.
        /// </summary>
        public class FieldNames
        {
            public const string Id = "NUM_DOC";
            public const string Clave = "Clave";
            public const string Descripcion = "Descripcion";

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
        public string Descripcion
        {
            get { return _Descripcion; }
            set { _Descripcion = value; }
        }
        #endregion
    }
}
