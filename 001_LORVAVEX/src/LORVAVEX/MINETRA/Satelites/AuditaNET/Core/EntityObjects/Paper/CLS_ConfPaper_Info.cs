/*
 * Holds one configuration record for paper processing. It keeps six directory paths, and a weekly
 * schedule made of an all-days flag, seven day flags, a scheduled time and an interval. It also
 * keeps two decimal error margins. Each property is a bare get/set over its private field with no
 * checks. A fresh instance from the empty constructor therefore carries null strings, false flags,
 * zero numbers and DateTime.MinValue until a caller fills it. The nested FielNames class gives the
 * string name that pairs each property with its stored column.
 */
using System;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper.Catalogos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper {
    public class CLS_ConfPaper_Info {
        private int _id;
        private String _dirsap;
        private String _dirb2b;
        private String _dirproc;
        private String _direrrores;
        private bool _todosdias;
        private bool _lun;
        private bool _mar;
        private bool _mie;
        private bool _jue;
        private bool _vie;
        private bool _sab;
        private bool _dom;
        /// <summary>
        /// Stored as a full DateTime, and it stays DateTime.MinValue, not null, when never
        /// assigned.
        /// </summary>
        private DateTime _horaprog;
        /// <summary>
        /// Backs IntervalTask, so search for both names when tracing uses; no unit is fixed here.
        /// </summary>
        private int _tiempo;
        private String _dirprocb2b;
        private String _direrroresb2b;
        /// <summary>
        /// Both margins are decimals with no range check, so negative or very large values pass
        /// through unchanged.
        /// </summary>
        private decimal _margenerror;
        private decimal _margenerrordocto;

        public CLS_ConfPaper_Info() { }

        public class FielNames {
            /// <summary>
            /// Id is stored under NUM_DOC, the same Id column name every FielNames class in this
            /// namespace uses.
            /// </summary>
            public const String Id = "NUM_DOC";
            public const String DirectorioSAP = "DirectorioSAP";
            public const String DirectorioB2B = "DirectorioB2B";
            /// <summary>
            /// Some constant values differ from their property name; this one reads
            /// DirectoriodeProcesados. Lookups must use the constant, not the property name.
            /// </summary>
            public const String DirectorioProcesados = "DirectoriodeProcesados";
            public const String DirectoarioErrores = "DirectorioErrores";
            public const String TodoslosDias = "TodoslosDias";
            public const String Lunes = "Lunes";
            public const String Martes = "Martes";
            public const String Miercoles = "Miercoles";
            public const String Jueves = "Jueves";
            public const String Viernes = "Viernes";
            public const String Sabado = "Sabado";
            public const String Domingo = "Domingo";
            public const String HoraProgramada = "HoraProgramada";
            /// <summary>
            /// Names the column for the value kept in _tiempo.
            /// </summary>
            public const String IntervalTask = "IntervalTask";
            public const String DirectorioProcesadosB2B= "DirectorioProcesadosB2B";
            public const String DirectorioErroresB2B = "DirectorioErroresB2B";
            public const String MargenError = "MargenError";
            public const String MargenErrorDocto = "MargenErrorDocto";
        }


        public int Id {
            get { return _id; }
            set { _id= value; }
        }

        public String DirectorioSAP {
            get { return _dirsap; }
            set { _dirsap = value; }
        }

        public String DirectorioB2B {
            get { return _dirb2b; }
            set { _dirb2b = value; }
        }

        public String DirectorioProcesados{
            get { return _dirproc; }
            set { _dirproc = value; }
        }

        public String DirectorioErrores {
            get { return _direrrores; }
            set { _direrrores = value; }
        }
        public bool TodoslosDias {
            get { return _todosdias; }
            set { _todosdias = value; }
        }
        public bool Lunes {
            get { return _lun; }
            set { _lun = value; }
        }
        public bool Martes {
            get { return _mar; }
            set { _mar = value; }
        }
        public bool Miercoles {
            get { return _mie; }
            set { _mie = value; }
        }
        public bool Jueves {
            get { return _jue; }
            set { _jue = value; }
        }
        public bool Viernes {
            get { return _vie; }
            set { _vie = value; }
        }
        public bool Sabado {
            get { return _sab; }
            set { _sab = value; }
        }
        public bool Domingo {
            get { return _dom; }
            set { _dom = value; }
        }

        public DateTime HoraProgramada {
            get { return _horaprog; }
            set { _horaprog = value; }
        }

        public int IntervalTask {
            get { return _tiempo; }
            set { _tiempo = value; }
        }

        public String DirectorioProcesadosB2B {
            get { return _dirprocb2b; }
            set { _dirprocb2b = value; }
        }

        public String DirectorioErroresB2B {
            get { return _direrroresb2b; }
            set { _direrroresb2b = value; }
        }

        public decimal MargenError {
            get { return _margenerror; }
            set { _margenerror = value; }
        }

        public decimal MargenErrorDocto {
            get { return _margenerrordocto; }
            set { _margenerrordocto = value; }
        }
    }
}
