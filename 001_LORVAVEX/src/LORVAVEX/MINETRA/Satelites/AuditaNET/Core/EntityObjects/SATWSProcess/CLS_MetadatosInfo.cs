/*
 * Holds the metadata of one CFDI as a plain data object. Each field is exposed unchanged through a
 * get/set property. FieldNames gives a text per property, with Id mapped to NUM_DOC.
 */
using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess
{
	public class CLS_MetadatosInfo
	{
		private int iId;
		private string iUuid;
		private string iNombreEmisor;
		private string sRFCEmisor;
		private string sNombreReceptor;
		private string sRFCReceptor;
		private string sRFCPac;
        /// <summary>
        /// The three dates are non-nullable DateTime, so an unset date reads as DateTime.MinValue
        /// rather than null; a test for no cancellation has to compare FechaCancelacion against
        /// that value.
        /// </summary>
        private DateTime iFechaEmision;
		private DateTime iFechaCertificacionSat;
		/// <summary>
		/// Monto is a float, which keeps about seven significant digits, so 1234567.89 is held as
		/// 1234567.875.
		/// </summary>
		private float iMonto;
		/// <summary>
		/// EfectoComprobante and Estatus are free strings, with no enum or list of allowed values
		/// limiting them here.
		/// </summary>
		private string iEfectoComprobante;
		private string iEstatus;
        private DateTime iFechaCancelacion;

        public class FieldNames
        {
			/// <summary>
			/// NUM_DOC, not Id, is the text for the Id property, the same as in the other
			/// SATWSProcess entities.
			/// </summary>
			public const string Id = "NUM_DOC";
			public const string UUID = "UUID";
			public const string NombreEmisor = "NombreEmisor";
			public const string RFCEmisor = "RFCEmisor";
			public const string NombreReceptor = "NombreReceptor";
			public const string RFCReceptor = "RFCReceptor";
			public const string RFCPac = "RFCPac";
			public const string FechaEmision = "FechaEmision";
			public const string FechaCertificacionSat = "FechaCertificacionSat";
			public const string Monto = "Monto";
			public const string EfectoComprobante = "EfectoComprobante";
            public const string Estatus = "Estatus";
            public const string FechaCancelacion = "FechaCancelacion";
        };

		public CLS_MetadatosInfo()
		{
			
		}

		public int Id
		{
			get{ return iId;}
			set{ iId = value;}
		}

		public string UUID
		{
			get{ return iUuid;}
			set{ iUuid = value;}
		}

		public string NombreEmisor
		{
			get{ return iNombreEmisor;}
			set{ iNombreEmisor = value;}
		}
		public string RFCEmisor
		{
			get{ return sRFCEmisor;}
			set{ sRFCEmisor = value;}
		}
		public string NombreReceptor
		{
			get{ return sNombreReceptor;}
			set{ sNombreReceptor = value;}
		}
		public string RFCReceptor
		{
			get{ return sRFCReceptor;}
			set{ sRFCReceptor = value;}
		}
		public string RFCPac
		{
			get{ return sRFCPac;}
			set{ sRFCPac = value;}
		}
        public DateTime FechaEmision
        {
			get{ return iFechaEmision;}
			set{ iFechaEmision = value;}
		}
        public DateTime FechaCertificacionSat
		{
			get{ return iFechaCertificacionSat;}
			set{ iFechaCertificacionSat = value;}
		}
		public float Monto
		{
			get{ return iMonto;}
			set{ iMonto = value;}
		}
		public string EfectoComprobante
		{
			get{ return iEfectoComprobante;}
			set{ iEfectoComprobante = value;}
		}
        public string Estatus
        {
            get { return iEstatus; }
            set { iEstatus = value; }
        }
        public DateTime FechaCancelacion
        {
            get { return iFechaCancelacion; }
            set { iFechaCancelacion = value; }
        }
    }
}
