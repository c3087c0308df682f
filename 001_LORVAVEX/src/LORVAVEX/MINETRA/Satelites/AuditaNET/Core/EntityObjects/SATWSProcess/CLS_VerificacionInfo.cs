/*
 * Holds the result of checking one request, such as its state strings, a CFDI count and a list of
 * CLS_PaqueteInfo items, as plain fields behind get/set properties with no logic. The nested
 * FieldNames class gives string keys for the scalar properties, with Id mapped to "NUM_DOC". Every
 * value comes from the code that fills the object, and nothing here keeps related values in step.
 */
using System.Collections.Generic;
using System.Security.Cryptography;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess
{
    public class CLS_VerificacionInfo
    {
        #region Declarations
        private int _id;
        private string _idSolicitud;
        private string _rfcSolicitante;
        private string _idsPaquete;
        private int _numeroCFDIs;
        private string _estadoSolicitud;
        private string _codigoEstadoSolicitud;
        private string _codEstatus;
        private string _mensaje;
        /// <summary>
        /// This field is a plain int rather than the CLS_SolicitudInfo02.Estatus enum. Moving a
        /// value between the two needs a cast, and no range check applies.
        /// </summary>
        private int _estatusAuditaNET;
        /// <summary>
        /// The list stays null until a caller assigns one, because the constructor does not create
        /// it.
        /// </summary>
        private List<CLS_PaqueteInfo> _paquetes;
        #endregion

        #region Contructors

        /// <summary>
        /// The constructor sets nothing, so a new instance has null strings, zero ints and a null
        /// Paquetes list.
        /// </summary>
        public CLS_VerificacionInfo()
        {
        }
        #endregion

        public int Id
        {
            get { return _id; }
            set { _id= value; }
        }
        public string IdSolicitud
        {
            get { return _idSolicitud; }
            set { _idSolicitud= value; }
        }
        public string RFCSolicitante
        {
            get { return _rfcSolicitante; }
            set { _rfcSolicitante = value; }
        }
        /// <summary>
        /// IdsPaquete is a single string kept apart from the Paquetes list. Setting one does not
        /// update the other.
        /// </summary>
        public string IdsPaquete
        {
            get { return _idsPaquete; }
            set { _idsPaquete = value; }
        }
        /// <summary>
        /// NumeroCFDIs is stored as given and is not computed from the Paquetes list.
        /// </summary>
        public int NumeroCFDIs
        {
            get { return _numeroCFDIs; }
            set { _numeroCFDIs = value; }
        }
        public string EstadoSolicitud
        {
            get { return _estadoSolicitud; }
            set { _estadoSolicitud= value; }
        }
        public string CodigoEstadoSolicitud
        {
            get { return _codigoEstadoSolicitud; }
            set { _codigoEstadoSolicitud= value; }
        }
        public string CodEstatus
        {
            get { return _codEstatus; }
            set { _codEstatus= value; }
        }
        public string Mensaje
        {
            get { return _mensaje; }
            set { _mensaje= value; }
        }
        public int EstatusAuditaNET
        {
            get { return _estatusAuditaNET; }
            set { _estatusAuditaNET= value; }
        }
        public List<CLS_PaqueteInfo> Paquetes
        {
            get { return _paquetes; }
            set { _paquetes = value;}
        }

        /// <summary>
        /// The keys cover every property except Paquetes. Each key equals its property name, except
        /// Id.
        /// </summary>
        public class FieldNames
        {
            public const string Id = "NUM_DOC";
            public const string IdSolicitud = "IdSolicitud";
            public const string RFCSolicitante = "RFCSolicitante";
            public const string IdsPaquete = "IdsPaquete";
            public const string NumeroCFDIs = "NumeroCFDIs";
            public const string EstadoSolicitud = "EstadoSolicitud";
            public const string CodigoEstadoSolicitud = "CodigoEstadoSolicitud";
            public const string CodEstatus = "CodEstatus";
            public const string Mensaje = "Mensaje";
            public const string EstatusAuditaNET = "EstatusAuditaNET";
        }
    }
}
