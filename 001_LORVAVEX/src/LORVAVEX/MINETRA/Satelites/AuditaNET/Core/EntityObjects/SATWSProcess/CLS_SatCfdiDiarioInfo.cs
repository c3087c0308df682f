/*
 * Describes one daily count of CFDIs of one type as a plain data object: each property stores and
 * returns its field unchanged, and FieldNames gives the texts for the properties.
 */
using System;
using System.ServiceModel;
using System.Web.Services;


namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess
{
	//------------------------------------
	//Entidad de los resúmenes diarios de CFDIs
	//------------------------------------
	public class CLS_SatCfdiDiarioInfo
    {
        private int iId;
        private DateTime dFecha;
        /// <summary>
        /// An unset instance has TipoComprobante Emitidos and Estatus NoExistente, because both
        /// enums put those names at 0.
        /// </summary>
        private Tipo t_Tipo;
        private int iCantidad;
        private bool bMasQuinientos;
        private TEstatus t_Estatus;
        /// <summary>
        /// IdSolicitud is an int here, while CLS_SolicitudInfo and CLS_DescargaInfo hold
        /// IdSolicitud as a string, so moving a value between them needs a conversion.
        /// </summary>
        private int iIdSolicitud;
        private bool bActualizado;
        /// <summary>
        /// C# accepts any int cast to this enum, so (Tipo)2 is stored without error even though it
        /// has no name.
        /// </summary>
        public enum Tipo
        {
            Emitidos = 0,
            Recibidos = 1
        }
        public enum TEstatus
        {
            NoExistente = 0,
            Existente = 1
        }
        /// <summary>
        /// Lists a text for every property except Actualizado.
        /// </summary>
        public class FieldNames
        {
            public const string Id = "NUM_DOC";
            public const string Fecha = "Fecha";
            public const string TipoComprobante = "TipoComprobante"; // [Emitidos=0, Recibidos=1]
            public const string Cantidad = "Cantidad";
            public const string MasQuinientos = "MasQuinientos";
            public const string Estatus = "Estatus"; // [No Existente = 0, Existente = 1]
            public const string IdSolicitud = "IdSolicitud";
        };

		public CLS_SatCfdiDiarioInfo()
		{
			
		}
        public int Id
        {
            get { return iId; }
            set { iId = value; }
        }

        public DateTime Fecha
        {
            get { return dFecha; }
            set { dFecha = value; }
        }
        public Tipo TipoComprobante
        {
            get { return t_Tipo; }
            set { t_Tipo = value; }
        }
        public int Cantidad
        {
            get { return iCantidad; }
            set { iCantidad = value; }
        }
        public bool MasQuinientos
        {
            get { return bMasQuinientos; }
            set { bMasQuinientos = value; }
        }
        public TEstatus Estatus
        {
            get { return t_Estatus; }
            set { t_Estatus = value; }
        }
        public int IdSolicitud
        {
            get { return iIdSolicitud; }
            set { iIdSolicitud = value; }
        }
        public bool Actualizado
        {
            get { return bActualizado; }
            set { bActualizado = value; }
        }
    }
}
