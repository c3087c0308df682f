using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
{
	/// <summary>
	/// Nombres de la llamada con la que el monitor consulta en el servidor la solicitud de descarga
	/// (los mismos que usan las demás llamadas de esta clase: tabla, atributos y nodos de respuesta).
	/// </summary>
	public partial class CLS_RequestService
	{
		/// <summary>Atributos de la información de la solicitud</summary>
		public static class ILLConstancias
		{
			public const string IdSolicitud = "iSol";
		}

		/// <summary>Métodos (tablas) de los servicios</summary>
		public static class ILLMetodosServicios
		{
			public static readonly Dictionary<string, string> SolicitudDescarga = new Dictionary<string, string>
			{
				{ "NameMethod", "SATGetRequest" }
			};
		}

		/// <summary>Nodos y atributos de las respuestas de los servicios</summary>
		public static class IMLRespuestas
		{
			public static readonly Dictionary<string, string> SolicitudDescarga = new Dictionary<string, string>
			{
				{ "NameNode", "legacy" },
				{ "Response", "transport" },
				{ "cod_estatus", "cujns" },
				{ "mensaje", "YQNCY" },
				{ "Error", "GTABG" }
			};
		}
	}
}
