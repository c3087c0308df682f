
/*
 * Carries one download record as a plain data object whose properties store and return their
 * fields unchanged, with FieldNames giving a text for each property.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess
{
	public class CLS_DescargaInfo
	{
		private int iId;
		private string iIdSolicitud;
		private string iRFCSolicitante;
		private string sIdPaquete;
		private string sCodEstatus;
		private string sMensaje;
		/// <summary>
		/// Stored as a plain int with no check that it falls in any range, while CodEstatus and
		/// Mensaje beside it are free strings.
		/// </summary>
		private int iEstatusAuditaNET;
		private string sNombreZip;
		private string sRutaZip;

        public class FieldNames
        {
			/// <summary>
			/// Unlike the other constants, the text for Id is NUM_DOC rather than the property
			/// name, so a lookup under "Id" would not match it.
			/// </summary>
			public const string Id = "NUM_DOC";
			public const string IdSolicitud = "IdSolicitud";
			public const string RFCSolicitante = "RFCSolicitante";
			public const string IdPaquete = "IdPaquete";
			public const string CodEstatus = "CodEstatus";
			public const string Mensaje = "Mensaje";
			public const string EstatusAuditaNET = "EstatusAuditaNET";
			public const string NombreZip = "NombreZip";
			public const string RutaZip = "RutaZip";
		};

		public CLS_DescargaInfo()
		{
			
		}

		public int Id
		{
			get{ return iId;}
			set{ iId = value;}
		}

		public string IdSolicitud
		{
			get{ return iIdSolicitud;}
			set{ iIdSolicitud = value;}
		}
		public string RFCSolicitante
		{
			get{ return iRFCSolicitante;}
			set{ iRFCSolicitante = value;}
		}
		public string IdPaquete
		{
			get{ return sIdPaquete;}
			set{ sIdPaquete = value;}
		}
		public string CodEstatus
		{
			get{ return sCodEstatus;}
			set{ sCodEstatus = value;}
		}
		public string Mensaje
		{
			get{ return sMensaje;}
			set{ sMensaje = value;}
		}
		public int EstatusAuditaNET
		{
			get{ return iEstatusAuditaNET;}
			set{ iEstatusAuditaNET = value;}
		}
		public string NombreZip
		{
			get{ return sNombreZip;}
			set{ sNombreZip = value;}
		}
		public string RutaZip
		{
			get{ return sRutaZip;}
			set{ sRutaZip = value;}
		}

	}

}
