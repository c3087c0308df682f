/*
 * Holds one logged update or exclusion entry keyed by UUID, with the two enums naming the allowed
 * actions and processes. Accion and Proceso are stored as strings, so nothing in this class checks
 * them against the enums or converts between them.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper
{
    public class CLS_Bitacora_UpdateAndExclude_Paper_Info
    {
        public class FieldNames
        {
            public const string Id = "NUM_DOC";
            public const string UUID = "UUID";
            public const string CfdiNumRegistroSAP = "CfdiNumRegistroSAP";
            public const string PaymentNumRegistroSAP = "PaymentNumRegistroSAP";
            public const string Motivo_Cambio = "Motivo_Cambio";
            public const string Accion = "Accion";
            public const string Proceso = "Proceso";
        }

        /// <summary>
        /// Explicit values keep the numeric forms stable if members are reordered. For example,
        /// (int)AcccionesPaper.EliminarExclusion is 2 while its ToString() is "EliminarExclusion",
        /// so writers and readers of Accion must agree on one form.
        /// </summary>
        public enum AcccionesPaper
        {
            ModificarSAP = 0,
            AgregarExclusion = 1,
            EliminarExclusion = 2
        }

        public enum ProcesosPaper
        {
            Excluir = 0,
            Modificar = 1
        }

        private int _NUM_DOC;
        private string _UUID;
        private string _CfdiNumRegistroSAP;
        private string _PaymentNumRegistroSAP;
        private string _Motivo_Cambio;
        private string _Accion;
        private string _Proceso;

        public CLS_Bitacora_UpdateAndExclude_Paper_Info() { }

        public int Id
        {
            get { return _NUM_DOC; }
            set { _NUM_DOC = value; }
        }

        public string UUID
        {
            get { return _UUID; }
            set { _UUID = value; }
        }

        public string CfdiNumRegistroSAP
        {
            get { return _CfdiNumRegistroSAP; }
            set { _CfdiNumRegistroSAP = value; }
        }

        public string PaymentNumRegistroSAP
        {
            get { return _PaymentNumRegistroSAP; }
            set { _PaymentNumRegistroSAP = value; }
        }

        public string Motivo_Cambio
        {
            get { return _Motivo_Cambio; }
            set { _Motivo_Cambio = value; }
        }

        /// <summary>
        /// Accepts any string, including values outside both enums, and stays null until set.
        /// </summary>
        public string Accion
        {
            get { return _Accion; }
            set { _Accion = value; }
        }

        public string Proceso
        {
            get { return _Proceso; }
            set { _Proceso = value; }
        }
    }
}
