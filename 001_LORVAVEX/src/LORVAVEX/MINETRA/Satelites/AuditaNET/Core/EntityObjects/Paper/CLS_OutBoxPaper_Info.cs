/*
 * Carries one outgoing-message record tied to a paper supplier. It holds the supplier RFC and
 * name, the sender, recipient and copy recipient, and the subject and body. It also holds a send
 * date, a send status flag, an error text and a payment document reference. Each property only
 * stores and returns its private field. Nothing checks address formats, and nothing keeps the
 * status flag and error text in step. FielNames supplies the column names, with NUM_DOC for Id.
 */
using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper {
    public class CLS_OutBoxPaper_Info {
        private int _id;
        private String _rfc;
        private String _proveedor;
        private String _remitente;
        private String _destinatario;
        private String _destinatariocc;
        private String _asunto;
        private String _contenidomensaje;
        /// <summary>
        /// If never assigned, this holds DateTime.MinValue rather than null.
        /// </summary>
        private DateTime _fechaenvio;
        /// <summary>
        /// False on a fresh instance, so false by itself does not show that a send was attempted.
        /// </summary>
        private bool _estatus;
        private String _error;
        private String _doctopago;

        public CLS_OutBoxPaper_Info() { }

        public class FielNames {
            public const String Id = "NUM_DOC";
            public const String RFCProveedorPaper = "RFCProveedorPaper";
            /// <summary>
            /// ProveedorPaper maps to the column Proveedor, while RFCProveedorPaper keeps its own
            /// name.
            /// </summary>
            public const String ProveedorPaper = "Proveedor";
            public const String Remitente = "Remitente";
            public const String Destinatario = "Destinatario";
            public const String DestinatarioCC = "DestinatarioCC";
            public const String Asunto = "Asunto";
            public const String ContenidoMensaje = "ContenidoMensaje";
            public const String FechaEnvio = "FechaEnvio";
            public const String EstatusEnvio = "EstatusEnvio";
            public const String ErrorEnvio = "ErrorEnvio";
            /// <summary>
            /// DoctoPago39 is kept as a string column of the same name, and the class does not
            /// parse it.
            /// </summary>
            public const String DoctoPago39 = "DoctoPago39";
        }


        public int Id {
            get { return _id; }
            set { _id= value; }
        }

        public String RFCProveedorPaper {
            get { return _rfc; }
            set { _rfc = value; }
        }

        public String ProveedorPaper {
            get { return _proveedor; }
            set { _proveedor = value; }
        }

        public String Remitente {
            get { return _remitente; }
            set { _remitente = value; }
        }

        public String Destinatario {
            get { return _destinatario; }
            set { _destinatario = value; }
        }

        public String DestinatarioCC {
            get { return _destinatariocc; }
            set { _destinatariocc = value; }
        }
        public String Asunto {
            get { return _asunto; }
            set { _asunto = value; }
        }

        public String ContenidoMensaje {
            get { return _contenidomensaje; }
            set { _contenidomensaje = value; }
        }

        public DateTime FechaEnvio {
            get { return _fechaenvio; }
            set { _fechaenvio = value; }
        }

        public bool EstatusEnvio {
            get { return _estatus; }
            set { _estatus = value; }
        }

        public String ErrorEnvio {
            get { return _error; }
            set { _error = value; }
        }

        public String DoctoPago39 {
            get { return _doctopago; }
            set { _doctopago = value; }
        }
    }
}
