using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess
{
	/// <summary>
	/// Nombres de los campos del book de solicitudes con los que CLS_Solicitud_DAL arma sus consultas.
	/// </summary>
	public partial class CLS_SolicitudInfo
	{
		public const string FechaSolicitudStr = FieldNames.FechaSolicitud;
		public const string FechaInicialStr = FieldNames.FechaInicial;
		public const string FechaFinalStr = FieldNames.FechaFinal;
		public const string RFCSolicitanteStr = FieldNames.RFCSolicitante;
		public const string RFCEmisorStr = FieldNames.RFCEmisor;
		public const string RFCReceptorStr = FieldNames.RFCReceptor;
		public const string TipoSolicitudStr = FieldNames.TipoSolicitud;
		public const string EstatusAuditaNETStr = FieldNames.EstatusAuditaNET;
		public const string PrioridadEnColaStr = FieldNames.PrioridadEnCola;
	}
}
