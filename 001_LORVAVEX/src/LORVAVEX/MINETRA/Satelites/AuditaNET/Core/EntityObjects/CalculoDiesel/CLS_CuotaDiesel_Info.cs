/*
 * Holds one dated diesel quota: the date it applies to, the amount, a publication date, an
 * end-of-application date and a DOF reference string. The properties store values without checks,
 * so nothing forces FinAplicacion to be on or after Fecha.
 */
using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CalculoDiesel
{
    public class CLS_CuotaDiesel_Info
    {
        private int _Id;
        /// <summary>
        /// DateTime fields left unset keep default(DateTime), which equals DateTime.MinValue. That
        /// default is indistinguishable from a real date unless callers treat it as empty.
        /// </summary>
        private DateTime _Fecha;
        private decimal _Cuota;
        private DateTime _FhaPublicacion;
        private DateTime _FinAplicacion;
        private string _ReferenciaDOF;

        public CLS_CuotaDiesel_Info()
        {

        }

        /// <summary>
        /// The key maps to NUM_DOC. Fecha, Cuota, FhaPublicacion, FinAplicacion and ReferenciaDOF
        /// use the property names as column names.
        /// </summary>
        public class FieldNames
        {
            public const string Id = "NUM_DOC";
            public const string Fecha = "Fecha";
            public const string Cuota = "Cuota";
            public const string FhaPublicacion = "FhaPublicacion";
            public const string FinAplicacion = "FinAplicacion";
            public const string ReferenciaDOF = "ReferenciaDOF";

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
        public DateTime Fecha
        {
            get { return _Fecha; }
            set { _Fecha = value; }
        }
        public decimal Cuota
        {
            get { return _Cuota; }
            set { _Cuota = value; }
        }
        public DateTime FhaPublicacion
        {
            get { return _FhaPublicacion; }
            set { _FhaPublicacion = value; }
        }
        public DateTime FinAplicacion
        {
            get { return _FinAplicacion; }
            set { _FinAplicacion = value; }
        }
        public string ReferenciaDOF
        {
            get { return _ReferenciaDOF; }
            set { _ReferenciaDOF = value; }
        }
        #endregion
    }
}
