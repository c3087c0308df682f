/*
 * Holds one diesel quota row for a year and month, with the quota amount and the diesel price.
 * Anio and Mes are plain ints with no range checks, so out-of-range months are stored as given.
 * Both money values are decimal, so arithmetic on them keeps exact base-10 amounts.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CalculoDiesel
{
    public class CLS_CuotaAnualDiesel_Info 
    {
        private int _Id;
        private int _Anio;
        private int _Mes;
        /// <summary>
        /// A decimal with default 0 until set, so an unset quota reads as zero rather than as
        /// missing.
        /// </summary>
        private decimal _Cuota;
        private decimal _PrecioDiesel;

        public CLS_CuotaAnualDiesel_Info()
        {

        }

        /// <summary>
        /// The key maps to NUM_DOC. The rest use the property names unchanged.
        /// </summary>
        public class FieldNames
        {
            public const string Id = "NUM_DOC";
            public const string Anio = "Anio";
            public const string Mes =  "Mes";
            public const string Cuota = "Cuota";
            public const string PrecioDiesel =  "PrecioDiesel";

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
        public int Anio
        {
            get { return _Anio; }
            set { _Anio = value; }
        }
        public int Mes
        {
            get { return _Mes; }
            set { _Mes = value; }
        }
        public decimal Cuota
        {
            get { return _Cuota; }
            set { _Cuota = value; }
        }
        public decimal PrecioDiesel
        {
            get { return _PrecioDiesel; }
            set { _PrecioDiesel = value; }
        }
        #endregion
    }
}
