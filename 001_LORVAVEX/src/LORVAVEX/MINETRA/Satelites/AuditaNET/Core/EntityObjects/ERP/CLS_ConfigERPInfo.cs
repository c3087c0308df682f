/*
 * Defines two settings holders. CLS_ConfigERPInfo keeps three path strings, two decimal limits,
 * two dates and a Plantillas list of CLS_ConfigPlantillaInfo entries. Each of those entries has an
 * id and a minimum and maximum day count. Every property only stores and returns its field, so any
 * range rules on these values must come from the code that fills them. Each class has a nested
 * FieldNames with string keys for its scalar values.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;


namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP
{
    public class CLS_ConfigERPInfo
    {
        private int intId;
        private string strTxtPath;
        private string strErroresPath;
        private string strExitososPath;
        private decimal decDiferenciaCantidades;
        /// <summary>
        /// Both DateTime fields hold DateTime.MinValue until set, and both decimals hold 0, so an
        /// unassigned object reads as the earliest possible date and a zero tolerance.
        /// </summary>
        private DateTime dtFechaEntradaVigor;
        private decimal decToleranciaEntregaPendiente;
        private DateTime dtFechaInicioValidacion;
        /// <summary>
        /// Null until Plantillas is assigned; FieldNames has no key for it.
        /// </summary>
        private List<CLS_ConfigPlantillaInfo> ltsConfigPlantilla;


        public CLS_ConfigERPInfo()
        {

        }

        public int Id
        {
            get { return intId; }
            set { intId = value; }
        }

        public string TxtPath
        {
            get { return strTxtPath; }
            set { strTxtPath = value; }
        }

        public string ErroresPath
        {
            get { return strErroresPath; }
            set { strErroresPath = value; }
        }

        public string ExitososPath
        {
            get { return strExitososPath; }
            set { strExitososPath = value; }
        }

        public decimal DiferenciaCantidades
        {
            get { return decDiferenciaCantidades; }
            set { decDiferenciaCantidades = value; }
        }

        public DateTime FechaEntradaVigor
        {
            get { return dtFechaEntradaVigor; }
            set { dtFechaEntradaVigor = value; }
        }

        public decimal ToleranciaEntregaPendiente
        {
            get { return decToleranciaEntregaPendiente; }
            set { decToleranciaEntregaPendiente = value; }
        }

        public DateTime FechaInicioValidacion
        {
            get { return dtFechaInicioValidacion; }
            set { dtFechaInicioValidacion = value; }
        }

        public List<CLS_ConfigPlantillaInfo> Plantillas
        {
            get { return ltsConfigPlantilla; }
            set { ltsConfigPlantilla = value; }
        }

        /// <summary>
        /// Id maps to NUM_DOC, and the remaining keys repeat the property names.
        /// </summary>
        public class FieldNames
        {
            public const string Id = "NUM_DOC";
            public const string TxtPath = "TxtPath";
            public const string ErroresPath = "ErroresPath";
            public const string ExitososPath = "ExitososPath";
            public const string DiferenciaCantidades = "DiferenciaCantidades";
            public const string FechaEntradaVigor = "FechaEntradaVigor";
            public const string ToleranciaEntregaPendiente = "ToleranciaEntregaPendiente";
            public const string FechaInicioValidacion = "FechaInicioValidacion";
        }
    }

    public class CLS_ConfigPlantillaInfo
    {
        private int intIdPlantilla;
        /// <summary>
        /// The day bounds are stored as given; nothing here keeps DiasMinimo at or below DiasMaximo
        /// or turns away negative values.
        /// </summary>
        private int intDiasMinimo;
        private int intDiasMaximo;

        public CLS_ConfigPlantillaInfo()
        {

        }

        public int IdPlantilla
        {
            get { return intIdPlantilla; }
            set { intIdPlantilla = value; }
        }

        public int DiasMinimo
        {
            get { return intDiasMinimo; }
            set { intDiasMinimo = value; }
        }

        public int DiasMaximo
        {
            get { return intDiasMaximo; }
            set { intDiasMaximo = value; }
        }


        /// <summary>
        /// The day keys are shortened: DiasMinimo maps to DMinimo and DiasMaximo maps to DMaximo,
        /// so a lookup by property name would not find them.
        /// </summary>
        public class FieldNames
        {
            public const string IdPlantilla = "IdPlantilla";
            public const string DiasMinimo = "DMinimo";
            public const string DiasMaximo = "DMaximo";
        }
    }
}
