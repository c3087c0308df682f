using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Xml;
using System.Xml.Linq;
using System.Net;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.RequestService;
using LORVAVEX.PROCNASA.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
{
	using Service = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.RequestService.Service;
	/// <summary>
	/// Clase encargada de consumir los servicios web de la aplicación SAT Estuder
	/// </summary>
	public partial class CLS_RequestService
	{
		private WebProxy proxy;

		/// <summary>
		/// Constructor de la clase
		/// </summary>
		public CLS_RequestService()
		{
			if (Proxy == null)
			{
				ConfigureProxy();
			}
		}

		/// <summary>
		/// Proxy a través del cual se mandan las peticiones
		/// </summary>
		/// <value>The proxy.</value>
		public WebProxy Proxy
		{
			get { return this.proxy; }
			set { this.proxy = value; }
		}

		/// <summary>
		/// indica si existe una solicitud para que el cliente descargue
		/// </summary>
		/// <param name="xd">Información de la solicitud descargada</param>
		/// <returns></returns>
		public XDocument ExistRequestSAT(XDocument xd)
		{
			string response = string.Empty;
			using (Service Service = new Service())
			{
				Service.UserAgent = "comsat";
				if (Proxy != null)
					Service.Proxy = Proxy;

				response = Service.ExistRequestSAT(GetXmlDocument(xd));
			}

			return XDocument.Parse(response);
		}

		/// <summary>
		/// Obtiene la solicitud del servidor
		/// </summary>
		/// <param name="xd">Información de la solicitud de descarga</param>
		/// <returns></returns>
		public XDocument GetRequestSAT(XDocument xd)
		{
			string response = string.Empty;
			using (Service Service = new Service())
			{
				Service.UserAgent = "comsat";
				if (Proxy != null)
					Service.Proxy = Proxy;

				response = Service.GetRequestSAT(GetXmlDocument(xd));
			}

			return XDocument.Parse(response);
		}

		/// <summary>
		/// Obtiene la descarga del server
		/// </summary>
		/// <param name="xd">Informacion de la descarga</param>
		/// <returns></returns>
		public XDocument GetDownloadSAT(XDocument xd)
		{
			string response = string.Empty;
			using (Service Service = new Service())
			{
				Service.UserAgent = "comsat";
				if (Proxy != null)
					Service.Proxy = Proxy;

				response = Service.GetDownloadSAT(GetXmlDocument(xd));
			}

			return XDocument.Parse(response);
		}

		/// <summary>
		/// Indica si el cliente existe
		/// </summary>
		/// <param name="xd">Información del cliente</param>
		/// <returns></returns>
		public XDocument GetClientSAT(XDocument xd)
		{
			string response = string.Empty;
			using (Service Service = new Service())
			{
				Service.UserAgent = "comsat";
				if (Proxy != null)
					Service.Proxy = Proxy;

				response = Service.GetClientSAT(GetXmlDocument(xd));
			}

			return XDocument.Parse(response);
		}

		/// <summary>
		/// Obtiene los datos del paquete de respaldo
		/// </summary>
		/// <param name="xd">Información del paquete</param>
		/// <returns></returns>
		public XDocument GetPackageBackSAT(XDocument xd)
		{
			string response = string.Empty;
			using (Service Service = new Service())
			{
				Service.UserAgent = "comsat";
				if (Proxy != null)
					Service.Proxy = Proxy;

				response = Service.GetPackageBackSAT(GetXmlDocument(xd));
			}

			return XDocument.Parse(response);
		}

		/// <summary>
		/// Obtiene el archivo del paquete de respaldo
		/// </summary>
		/// <param name="xd">Información del paquete</param>
		/// <param name="ErrorMssg">Mensaje de error</param>
		/// <returns></returns>
		public Byte[] GetFilePackageBackSAT(XDocument xd, ref string ErrorMssg)
		{
			using (Service Service = new Service())
			{
				Service.UserAgent = "comsat";
				if (Proxy != null)
					Service.Proxy = Proxy;

				return Service.GetFilePackageBackSAT(GetXmlDocument(xd), ref ErrorMssg);
			}
		}

		/// <summary>
		/// Almacena la solicitud en el servidor
		/// </summary>
		/// <param name="xd">Información de la solicitud</param>
		/// <returns></returns>
		public XDocument SaveRequestSAT(XDocument xd)
		{
			string response = string.Empty;
			using (Service Service = new Service())
			{
				Service.UserAgent = "comsat";
				if (Proxy != null)
					Service.Proxy = Proxy;

				response = Service.SaveRequestSAT(GetXmlDocument(xd));
			}

			return XDocument.Parse(response);
		}

		/// <summary>
		/// Almacena la descarga en el servidor
		/// </summary>
		/// <param name="xd">Información de la descarga</param>
		/// <returns></returns>
		public XDocument SaveDownloadSAT(XDocument xd)
		{
			string response = string.Empty;
			using (Service Service = new Service())
			{
				Service.UserAgent = "comsat";
				if (Proxy != null)
					Service.Proxy = Proxy;

				response = Service.SaveDownloadSAT(GetXmlDocument(xd));
			}

			return XDocument.Parse(response);
		}

		/// <summary>
		/// Almacena el registro del paquete en el servidor
		/// </summary>
		/// <param name="xd">Información del paquete</param>
		/// <returns></returns>
		public XDocument SaveRecordPackageSAT(XDocument xd)
		{
			string response = string.Empty;
			using (Service Service = new Service())
			{
				Service.UserAgent = "comsat";
				if (Proxy != null)
					Service.Proxy = Proxy;

				response = Service.SaveRecordPackageSAT(GetXmlDocument(xd));
			}

			return XDocument.Parse(response);
		}

		/// <summary>
		/// Almacena el paquete en el servidor
		/// </summary>
		/// <param name="xd">Información del paquete</param>
		/// <param name="contentFile">Contenido del archivo a respaldar</param>
		/// <returns></returns>
		public XDocument SavePackageBackSAT(XDocument xd, Byte[] contentFile)
		{
			string response = string.Empty;
			using (Service Service = new Service())
			{
				Service.UserAgent = "comsat";
				if (Proxy != null)
					Service.Proxy = Proxy;

				response = Service.SavePackageBackSAT(GetXmlDocument(xd), contentFile);
			}

			return XDocument.Parse(response);
		}

		/// <summary>
		/// Actualiza la información de la solicitud
		/// </summary>
		/// <param name="xd">Información de la solicitud</param>
		/// <returns></returns>
		public XDocument UpdateRequestSAT(XDocument xd)
		{
			string response = string.Empty;
			using (Service Service = new Service())
			{
				Service.UserAgent = "comsat";
				if (Proxy != null)
					Service.Proxy = Proxy;

				response = Service.UpdateRequestSAT(GetXmlDocument(xd));
			}

			return XDocument.Parse(response);
		}

		/// <summary>
		/// Busca descargas según el filtro definido
		/// </summary>
		/// <param name="xd">Filtro</param>
		/// <returns></returns>
		public XDocument FindDownloadsSAT(XDocument xd)
		{
			string response = string.Empty;
			using (Service Service = new Service())
			{
				Service.UserAgent = "comsat";
				if (Proxy != null)
					Service.Proxy = Proxy;

				response = Service.FindDownloadsSAT(GetXmlDocument(xd));
			}

			return XDocument.Parse(response);
		}

		/// <summary>
		/// Obtiene el valor del atributo de un elemento de un XML
		/// </summary>
		/// <param name="XD">XML del cual se obtendrá el valor</param>
		/// <param name="tree">Estructura del XML para obtener el valor</param>
		/// <returns>Valor</returns>
		public string GetValueAttrib(XDocument XD, string[] tree)
		{
			XElement xe = null;
			string Value = string.Empty;

			int i = 0;

			foreach (string Item in tree)
			{
				if (i == 0)
					xe = XD.Element(Item);
				else if (i == tree.Length - 1)
				{
					if (xe.Attributes(Item).Count() == 0)
						return string.Empty;
					else
						Value = xe.Attribute(Item).Value;
				}
				else
					xe = xe.Element(Item);
				i++;

				if (xe == null)
					return string.Empty;
			}

			return DecryptContent(Value);
		}

		/// <summary>
		/// Crea un XML de llamada a los servicios web de la aplicación SAT-WEB
		/// </summary>
		/// <param name="TableName">Nombre de la tabla</param>
		/// <param name="DataEntity">Datos a guardar serializados</param>
		/// <returns></returns>
		public XDocument CreateXML_Call(string TableName, Dictionary<string, string> DataEntity)
		{
			XDocument DocXML = new XDocument(new XDeclaration("1.0", "UTF-8", null));

			XElement registro = new XElement("call");

			XElement auth = new XElement("auth");

			XElement period = new XElement("period");

			XAttribute rstart = new XAttribute("startdate", EncryptContent(LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("<ENCRYPTED_START_KEY>")));
			XAttribute rend = new XAttribute("enddate", EncryptContent(LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("<ENCRYPTED_END_KEY>")));

			period.Add(rstart, rend);
			auth.Add(period);
			XElement sign = new XElement("signature");
			XAttribute rUser = new XAttribute("username", EncryptContent(LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("<ENCRYPTED_USER>")));
			XAttribute rDate = new XAttribute("timesent", EncryptContent(DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")));
			XAttribute licence = new XAttribute("licenceCode", EncryptContent(PROCNASA.GLOBAL.CONFIG.LicenseCode));
			XAttribute project = new XAttribute("projectCode", EncryptContent(PROCNASA.GLOBAL.CONFIG.ProjectCode));

			sign.Add(rUser, rDate, licence, project);
			auth.Add(sign);

			XElement operation = new XElement("operation");

			XElement info_outgoing = new XElement("infoSaling");


			XAttribute encTableName = new XAttribute("oooltttn", EncryptContent(TableName));
			info_outgoing.Add(encTableName);

			operation.Add(info_outgoing);

			XElement request_info = new XElement("requestInfo");

			XElement solInfo = new XElement("accusationInfo");

			XAttribute[] att = new XAttribute[DataEntity.Keys.Count];
			int i = 0;
			foreach (KeyValuePair<string, string> item in DataEntity)
				att[i++] = new XAttribute(item.Key, EncryptContent(item.Value));

			solInfo.Add(att);
			request_info.Add(solInfo);

			registro.Add(auth, operation, request_info);

			DocXML.Add(registro);

			return DocXML;
		}

		/// <summary>
		/// Obtiene un xml doc a partir de un xdocument
		/// </summary>
		/// <param name="document">Documento</param>
		/// <returns></returns>
		public static XmlDocument GetXmlDocument(XDocument document)
		{
			using (var xmlReader = document.CreateReader())
			{
				XmlDocument xmlDocument = new XmlDocument();
				xmlDocument.Load(xmlReader);
				if (document.Declaration != null)
				{
					var newDeclaration = xmlDocument.CreateXmlDeclaration(
						document.Declaration.Version,
						document.Declaration.Encoding,
						document.Declaration.Standalone);

					xmlDocument.InsertBefore(newDeclaration, xmlDocument.FirstChild);
				}

				return xmlDocument;
			}
		}

		/// <summary>
		/// Desencripta un contenido encriptado con MINETRA
		/// </summary>
		/// <param name="content">Cadena en String</param>
		/// <returns>Cadena encriptada</returns>
		public static string DecryptContent(string content)
		{
			return CLS_Encryption.Decrypt(content);
		}

		/// <summary>
		/// Encripta una cadena con el sistema de encription de Minetra
		/// </summary>
		/// <param name="content">Cadena en String</param>
		/// <returns>Cadena encriptada</returns>
		public static string EncryptContent(string content)
		{
			return CLS_Encryption.Encrypt(content);
		}

		/// <summary>
		/// obtiene los datos dle archivo a transmitir
		/// </summary>
		/// <param name="FileName"></param>
		/// <returns></returns>
		public Byte[] GetDataFile(string FileName)
		{
			return PROCNASA.BusinessLayer.CLS_FileAccess.GetFileAsByteArray(FileName);
		}
		/// <summary>
		/// crea el archivo del paquete
		/// </summary>
		/// <param name="FileName"></param>
		/// <param name="Content"></param>
		public void CreateFile(string FileName, Byte[] Content)
		{
			PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(FileName, Content);
		}

		/// <summary>
		/// Actualiza el estatus de la solicitud en el servidor
		/// </summary>
		/// <param name="SATWSSolicitudInfo"></param>
		/// <param name="_Estatus"></param>
		/// <returns></returns>
		public bool UpdateStatusRequestOnServer(CLS_SolicitudInfo SATWSSolicitudInfo, string _Estatus)
		{
			try
			{
				Dictionary<string, string> DataEntity = new Dictionary<string, string>();
				DataEntity.Add("TEPRE", _Estatus);
				DataEntity.Add("cid", GetRequestIdOnServer(SATWSSolicitudInfo).ToString());

				CLS_RequestService requestService = new CLS_RequestService();
				XDocument XmlRequest = requestService.CreateXML_Call("SATUpdateRequest", DataEntity);

				XDocument XmlResponse = requestService.UpdateRequestSAT(XmlRequest);

				string Count = requestService.GetValueAttrib(XmlResponse, new string[] { "legacy", "transport", "accusation", "cujns" });

				string RNone = requestService.GetValueAttrib(XmlResponse, new string[] { "legacy", "transport", "accusation", "YQNCY" });

				string MessageError = requestService.GetValueAttrib(XmlResponse, new string[] { "legacy", "transport", "accusation", "GTABG" });

				if (!string.IsNullOrEmpty(MessageError))
					throw new Exception(MessageError);

				return (Convert.ToInt32(Count) > 0);
			}
			catch (Exception)
			{
				return false;
			}
		}

		/// <summary>
		/// Obtiene el id de la solicitud del server
		/// </summary>
		/// <param name="SATWSSolicitudInfo"></param>
		/// <returns></returns>
		public int GetRequestIdOnServer(CLS_SolicitudInfo SATWSSolicitudInfo)
		{
			try
			{
				Dictionary<string, string> DataEntity = new Dictionary<string, string>();
				DataEntity.Add("iSol", SATWSSolicitudInfo.IdSolicitud);

				CLS_RequestService requestService = new CLS_RequestService();
				XDocument XmlRequest = requestService.CreateXML_Call("SATUpdateRequest", DataEntity);

				XDocument XmlResponse = requestService.GetRequestSAT(XmlRequest);

				return Convert.ToInt32(requestService.GetValueAttrib(XmlResponse, new string[] { "legacy", "transport", "accusation", "cujns" }));
			}
			catch (Exception ex)
			{
				throw ex;
			}
		}

		/// <summary>
		/// Indica si se puede hacer respaldo de los datos del cliente
		/// </summary>
		/// <param name="RFC"></param>
		/// <returns></returns>
		public static bool CanBackupOnServer(string RFC)
		{
			try
			{
				Dictionary<string, string> DataEntity = new Dictionary<string, string>();
				DataEntity.Add("QKDJDS", RFC);
				DataEntity.Add("URDD", "P");

				CLS_RequestService requestService = new CLS_RequestService();
				XDocument XmlRequest = requestService.CreateXML_Call("SATGetClient", DataEntity);

				XDocument XmlResponse = requestService.GetClientSAT(XmlRequest);

				string Count = requestService.GetValueAttrib(XmlResponse, new string[] { "legacy", "transport", "accusation", "cujns" });

				string MessageError = requestService.GetValueAttrib(XmlResponse, new string[] { "legacy", "transport", "accusation", "GTABG" });

				if (!string.IsNullOrEmpty(MessageError))
					throw new Exception(MessageError);

				return (Convert.ToInt32(Count) > 0);
			}
			catch (Exception ex)
			{
				throw ex;
			}
		}

		/// <summary>
		/// Indica si el paquete existe en el servidor
		/// </summary>
		/// <param name="PackageId"></param>
		/// <returns></returns>
		public static bool ExistPackageOnServer(string PackageId)
		{
			try
			{
				Dictionary<string, string> DataEntity = new Dictionary<string, string>();
				DataEntity.Add("VZWXn", PackageId);

				CLS_RequestService requestService = new CLS_RequestService();
				XDocument XmlRequest = requestService.CreateXML_Call("SATGetPackageBack", DataEntity);

				XDocument XmlResponse = requestService.GetPackageBackSAT(XmlRequest);

				string Count = requestService.GetValueAttrib(XmlResponse, new string[] { "legacy", "transport", "accusation", "cujns" });

				string MessageError = requestService.GetValueAttrib(XmlResponse, new string[] { "legacy", "transport", "accusation", "GTABG" });

				if (!string.IsNullOrEmpty(MessageError))
					throw new Exception(MessageError);

				return (Convert.ToInt32(Count) > 0);
			}
			catch (Exception ex)
			{
				throw ex;
			}
		}

		/// <summary>
		/// Indica si el cliente puede usar el análisis por medio de los WS
		/// </summary>
		/// <param name="RFC"></param>
		/// <returns></returns>
		public static bool CanUseAnalysisByWS(string RFC)
		{
			try
			{
				Dictionary<string, string> DataEntity = new Dictionary<string, string>();
				DataEntity.Add("QKDJDS", RFC);
				DataEntity.Add("URDD", "P");

				CLS_RequestService requestService = new CLS_RequestService();
				XDocument XmlRequest = requestService.CreateXML_Call("SATGetClient", DataEntity);

				XDocument XmlResponse = requestService.GetClientSAT(XmlRequest);

				string Count = requestService.GetValueAttrib(XmlResponse, new string[] { "legacy", "transport", "accusation", "cujns" });

				string MessageError = requestService.GetValueAttrib(XmlResponse, new string[] { "legacy", "transport", "accusation", "GTABG" });

				if (!string.IsNullOrEmpty(MessageError))
					throw new Exception(MessageError);

				return (Convert.ToInt32(Count) > 0);
			}
			catch (Exception ex)
			{
				throw ex;
			}
		}

		/// <summary>
		/// Configura el proxy para efectuar llamadas a los servicios web
		/// </summary>
		private void ConfigureProxy()
		{
			CLS_EstuderConfigurationInfo Configuration = new CLS_ClientConfiguration().GetConfig();
			if (Configuration != null)
			{
				if (!string.IsNullOrEmpty(Configuration.ProxyServer))
				{
					NetworkCredential Credenciales = new NetworkCredential(Configuration.ProxyLogin, Configuration.ProxyPass, Configuration.ProxyDomain);
					Proxy = new WebProxy(Configuration.ProxyServer, Configuration.ProxyPort);
					Proxy.Credentials = Credenciales;
				}
			}
		}
	}
}
