/*
 * Runs a single job request from a space-separated argument string. ExecuteOption validates the
 * user through Login, reads the option key and the extra parameters, and points the static
 * GLOBAL.CONFIG at the project named by an "id=" parameter. It then hands off to one of four CFDI
 * routines. Every outcome is reported through the shared Response field, which Tocheo builds from
 * a "type|ok|message" string; exceptions are caught in ExecuteOption and become a failed Response.
 * Login must run before SetProject, and SetProject before any routine, because each step reads
 * state the previous one leaves in the instance fields or in GLOBAL.CONFIG.
 */
#region Using

using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.PROCNASA;
using LORVAVEX.PROCNASA.BusinessLayer;
using LORVAVEX.PROCNASA.DataAccess;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
#endregion

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes
{
	public class CLS_Execute
	{
		#region Propiedades

		/// <summary>
		/// Third token of the argument string; ExecuteOption switches on it to choose the routine.
		/// </summary>
		public string OptionKey { get; set; }

		/// <summary>
		/// Tokens from the fourth onward, in order; stays null when fewer than four tokens are
		/// passed, a case both search routines reject with an explicit message.
		/// </summary>
		public List<string> ParameterList { get; set; }

		/// <summary>
		/// Set by ExecuteOption through Setpath and handed to the search routines as their
		/// ExecutionPath.
		/// </summary>
		private string _Path;
		/// <summary>
		/// Returned by ExecuteOption; each routine replaces it on success, and the catch in
		/// ExecuteOption replaces it on failure.
		/// </summary>
		private CLS_ServerZeroClient.Response Response = new CLS_ServerZeroClient.Response();
		/// <summary>
		/// First field of every Tocheo message; nothing in this class reassigns it, so it is always
		/// "Recibidos".
		/// </summary>
		private string _TipoArchivo = "Recibidos";
		private string _Path_ = string.Empty;

		#endregion


		#region Constructores

		public CLS_Execute()
		{

		}

		#endregion

		#region Path

		private string GetPath()
		{
			return _Path;
		}

		private void Setpath(string value)
		{
			_Path = value;
		}

		#endregion

		#region Providers

		/// <summary>
		/// Returns an empty string on success and a user-facing message otherwise; exceptions are
		/// turned into their message instead of being thrown. Expected layout: [0] login, [1]
		/// password, [2] option key, [3..] extra parameters.
		/// </summary>
		public string Login(string[] Parameters, string Path)
		{
			//userID, Pass, Adicional
			_Path_ = Path;

			try
			{
				// ConfigPM.xml is read only when no configuration is loaded or its system
				// connection string is empty, so a later call in the same process keeps whatever
				// project SetProject last selected.
				if (GLOBAL.CONFIG == null || string.IsNullOrEmpty(GLOBAL.CONFIG.SystemConnectionString))
				{
					GLOBAL.CONFIG = new CLS_Config99("ConfigPM.xml", Path);
					GLOBAL.CONFIG.Read();
					// The CONN_STRING aliases are copied from the strings just read:
					// CONN_STRING_SIST gets the Estuder string and CONN_STRING_BOOK gets the
					// system string.
					GLOBAL.CONFIG.CONN_STRING_SIST = GLOBAL.CONFIG.EstuderConnectionString;
					GLOBAL.CONFIG.CONN_STRING_PASS = GLOBAL.CONFIG.PassConnectionString;
					GLOBAL.CONFIG.CONN_STRING_BOOK = GLOBAL.CONFIG.SystemConnectionString;
					GLOBAL.CONFIG.CLAVE_SISTEMA = "<SYSTEM_KEY_1>";
				}

				// The connection is checked before the credentials because ExistUsuario_ needs the
				// database to answer.
				if (!SqlHelper.VerifyDatabaseConnection(GLOBAL.CONFIG.SystemConnectionString))
				{
					return $@"No se estableció la Cadena de Conexión, el proyecto ""{GLOBAL.CONFIG.ProjectName}"" no puede iniciar.";
				}

				// Example: args "user pwd ProcessCfdi 15 id=7" yields login "user", OptionKey
				// "ProcessCfdi" and ParameterList ["15", "id=7"].
				if (Parameters.Length > 1)
				{
                    if (ExistUsuario_(Parameters[0], Parameters[1]))
					{
						// The matched user is kept in GLOBAL for the rest of the process.
						GLOBAL.gUsuario = LORVAVEX.PROCNASA.Classes.CLS_USUARIO.GetUsuaurioByLogin_(Parameters[0]);
					}
					else
					{
						return "Usuario y/o password incorrectos.";
					}
				}
				else
				{
					return "No se pasaron los parámetros del usuario que intenta ingresar.";
				}

				// The option key is required here, but extra parameters are optional; each routine
				// checks the ones it needs.
				if (Parameters.Length > 2)
				{
					OptionKey = Parameters[2];

					if (Parameters.Length > 3)
					{
						ParameterList = new List<string>();

						for (int i = 3; i < Parameters.Length; i++)
						{
							ParameterList.Add(Parameters[i]);
						}
					}
				}
				else
				{
					return "No se pasaron los parámetros adicionales.";
				}

				return string.Empty;
			}
			catch (Exception ex)
			{
				return ex.Message;
			}
		}

		/// <summary>
		/// Matches the login and the value Funciones.Codifica_ returns for the password against
		/// BOTS.USUARIOS through PassConnectionString, and returns true when at least one row
		/// matches. Database errors are rethrown with a prefix, and Login reports them as text.
		/// </summary>
		public bool ExistUsuario_(string cLOGIN, string cPASS)
		{
			try
			{
				DataTable dt = new DataTable();

				using (var connection = new SqlConnection(GLOBAL.CONFIG.PassConnectionString))
				using (var command = new SqlCommand(@"SELECT ID, LOGIN, CONTRASEÑA FROM BOTS.USUARIOS WHERE LOGIN=@login AND CONTRASEÑA=@pass", connection))
				{
					// A null login or password is sent as DBNull; under default SQL null
					// comparison that matches no row, so the method returns false.
					command.Parameters.AddWithValue("@login", (object)cLOGIN ?? DBNull.Value);
					command.Parameters.AddWithValue("@pass", (object)Funciones.Codifica_(cPASS) ?? DBNull.Value);

					using (var adapter = new SqlDataAdapter(command))
					{
						adapter.Fill(dt);
					}
				}

				if (dt != null && dt.Rows.Count > 0)
				{
					return true;
				}

			}
			catch (Exception ex)
			{
				throw new Exception("Se ha producido el siguiente error: \r\n" + ex.Message);
			}

			return false;
		}

		#endregion

		#region Execute Option

		/// <summary>
		/// Id becomes the connection path for the two search routines, which pass it to
		/// ServerZeroConnect. The split is on single spaces, so two consecutive spaces produce an
		/// empty token and shift every later position. The result is always a Response, even though
		/// it is typed as object.
		/// </summary>
		public object ExecuteOption(string Id, string args, string path)
		{
			try
			{
				string[] Parameters = args.Split(' ');

				Setpath(path);

				// A non-empty Login message is thrown so that the catch below reports it as a
				// failed Response.
				var result = Login(Parameters, path);

				if (!string.IsNullOrEmpty(result))
				{
					throw new Exception(result);
				}

				switch (OptionKey)
				{
					// This key always fails, and its message tells the operator to run the
					// updater.
					case "InsertarCFDIRecibidosSAT":
						{
							throw new Exception("Opción desactualizada, es necesario actualiza el satélite, por favor ejecute Actualizador.exe");
						}
					case "InsertarCFDIRecibidos":
						{
							// Each active option first switches the project using the "id="
							// parameter, if one is present.
							SetProject(ParameterList);
							BuscarArchivosFinal(Id);
						}
						break;
					case "EnviarSolicitud":
						{
							SetProject(ParameterList);
							BuscarArchivosFinal_(Id);
                        }
						break;
					case "DescargarCfdi":
						{
							SetProject(ParameterList);
							DescargarCFDI();
						}
						break;
					case "ProcessCfdi":
						{
							SetProject(ParameterList);
							ImportarCFDI();
						}
						break;
					default:
						throw new Exception(OptionKey + " no ha sido configurado.");
				}

				return Response;
			}
			catch (Exception ex)
			{
                // bool.ToString writes "False", which Tocheo lowercases and compares, so OK comes
                // out false and Description carries the error text.
                Response = Tocheo(string.Format("{0}|{1}|{2}", _TipoArchivo, false, ex.Message));
				return Response;
			}
		}

        /// <summary>
        /// Splits the value on '|': OK is true only when the second field, trimmed and lowercased,
        /// equals "true", and Description is the third field. Data is the XML of a DataSet
        /// "Process" with one row in "TablaProceso", whose fields fill Columna_1 onward. Example:
        /// "Recibidos|True|done" gives OK true, Description "done", and columns 1 to 3 set to
        /// Recibidos, True, done. A message that itself contains '|' keeps only its text before the
        /// pipe in Description. Fewer than three fields leaves the response empty.
        /// </summary>
        private LORVAVEX.PROCNASA.BusinessLayer.CLS_ServerZeroClient.Response Tocheo(string value)
        {
            try
            {
                var response = new LORVAVEX.PROCNASA.BusinessLayer.CLS_ServerZeroClient.Response();

                string[] messages = value.Split('|');

                if (messages.Length >= 3)
                {
                    response.OK = messages[1].Trim().ToLower() == "true";
                    response.Description = messages[2];

                    var table = new System.Data.DataTable("TablaProceso");

                    // The ten columns are fixed; the loop below stops at ten, so any fields beyond
                    // the tenth are dropped.
                    for (int i = 1; i <= 10; i++)
                    {
                        table.Columns.Add($"Columna_{i.ToString()}", typeof(System.String));
                    }

                    // Creamos rengón
                    var row = table.NewRow();

                    for (int i = 0; i < messages.Length && i < 10; i++)
                    {
                        row[i] = messages[i];
                    }

                    table.Rows.Add(row);

                    var dataset = new DataSet("Process");
                    dataset.Tables.Add(table);
                    response.Data = dataset.GetXml();
                }

                return response;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

		/// <summary>
		/// Same steps as the list overload, but the id is passed directly; an id of zero or less
		/// leaves GLOBAL.CONFIG unchanged.
		/// </summary>
		private void SetProject(int projectId)
		{
			if (Convert.ToInt32(projectId) > 0)
			{
				// The locally stored project is tried first; only when it is missing is the remote
				// service asked, using credentials produced by CLS_Encryption.
				var configuration = new CLS_Project().GetProjectFromSys(Convert.ToInt32(projectId));

				if (configuration == null)
				{
					using (var projectService = new Service())
					{
						projectService.AuthSoapHdValue = new AuthSoapHd();
						projectService.AuthSoapHdValue.UserName = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("UmcWdr1XzOB6b3DcYVWwvQ=="));
						projectService.AuthSoapHdValue.Password = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("byDE5W2GWbxVM8N/Ah/7kv=="));

						var obj = projectService.GetProject(Convert.ToInt32(projectId));

						if (obj == null)
						{
							throw new Exception(string.Format("No se ha encontrado ninguna configuración con el ID {0}.", projectId));
						}

						configuration = new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo();
						configuration.EstuderDatabase = obj.EstuderDatabsase;
						configuration.PasswordDatabase = obj.PasswordDatabase;
						configuration.EbookDatabase = obj.EbookDatabase;
						configuration.PasswordPassword = obj.PasswordPassword;
						configuration.ConfigurationName = obj.ConfigurationName;
						configuration.PasswordServer = obj.PasswordServer;
						configuration.PasswordUser = obj.PasswordUser;
						// A project fetched from the service has no serial, so IdSerial is 0 and
						// LicenseSerial is empty.
						configuration.IdSerial = 0;
						configuration.Id = obj.Id;
						configuration.LicenseObjectId = obj.LicenseObjectId;
						configuration.LicenseSerial = string.Empty;
					}
				}

				GLOBAL.CONFIG.DbEstuder = configuration.EstuderDatabase;
				GLOBAL.CONFIG.DbPass = configuration.PasswordDatabase;
				GLOBAL.CONFIG.DbSystem = configuration.EbookDatabase;
				GLOBAL.CONFIG.Password = configuration.PasswordPassword;
				GLOBAL.CONFIG.ProjectName = configuration.ConfigurationName;
				GLOBAL.CONFIG.Server = configuration.PasswordServer;
				GLOBAL.CONFIG.Username = configuration.PasswordUser;
				GLOBAL.CONFIG.LicenseCode = configuration.IdSerial.ToString();
				GLOBAL.CONFIG.ProjectCode = configuration.Id.ToString();
				GLOBAL.CONFIG.LicenseObjectId = configuration.LicenseObjectId;
				GLOBAL.CONFIG.LicenseSerial = configuration.LicenseSerial;

				// A non-empty user name selects SQL authentication; otherwise integrated Windows
				// authentication is used with the same server and catalogs.
				if (!string.IsNullOrEmpty(GLOBAL.CONFIG.Username))
				{
					GLOBAL.CONFIG.SystemConnectionString = string.Format("Data Source={0};User Id={1};Password={2};Initial Catalog={3}", GLOBAL.CONFIG.Server.ToString().Trim(), GLOBAL.CONFIG.Username.ToString().Trim(), GLOBAL.CONFIG.Password.ToString().Trim(), GLOBAL.CONFIG.DbSystem.ToString().Trim());
					GLOBAL.CONFIG.PassConnectionString = string.Format("Data Source={0};User Id={1};Password={2};Initial Catalog={3}", GLOBAL.CONFIG.Server.ToString().Trim(), GLOBAL.CONFIG.Username.ToString().Trim(), GLOBAL.CONFIG.Password.ToString().Trim(), GLOBAL.CONFIG.DbPass.ToString().Trim());
					GLOBAL.CONFIG.EstuderConnectionString = string.Format("Data Source={0};User Id={1};Password={2};Initial Catalog={3}", GLOBAL.CONFIG.Server.ToString().Trim(), GLOBAL.CONFIG.Username.ToString().Trim(), GLOBAL.CONFIG.Password.ToString().Trim(), GLOBAL.CONFIG.DbEstuder.ToString().Trim());
				}
				else
				{
					GLOBAL.CONFIG.SystemConnectionString = string.Format("Initial Catalog={0};Data Source={1};Persist Security Info=True;Integrated Security=SSPI", GLOBAL.CONFIG.DbSystem.ToString().Trim(), GLOBAL.CONFIG.Server.ToString().Trim());
					GLOBAL.CONFIG.PassConnectionString = string.Format("Initial Catalog={0};Data Source={1};Persist Security Info=True;Integrated Security=SSPI", GLOBAL.CONFIG.DbPass.ToString().Trim(), GLOBAL.CONFIG.Server.ToString().Trim());
					GLOBAL.CONFIG.EstuderConnectionString = string.Format("Initial Catalog={0};Data Source={1};Persist Security Info=True;Integrated Security=SSPI", GLOBAL.CONFIG.DbEstuder.ToString().Trim(), GLOBAL.CONFIG.Server.ToString().Trim());
				}

				// The alias mapping matches the one in Login, so later code sees the same layout
				// whichever path loaded the configuration.
				GLOBAL.CONFIG.CONN_STRING_SIST = GLOBAL.CONFIG.EstuderConnectionString;
				GLOBAL.CONFIG.CONN_STRING_PASS = GLOBAL.CONFIG.PassConnectionString;
				GLOBAL.CONFIG.CONN_STRING_BOOK = GLOBAL.CONFIG.SystemConnectionString;
				GLOBAL.CONFIG.CLAVE_SISTEMA = "<SYSTEM_KEY_2>";

				// The new system connection is verified before any routine runs, so a bad project
				// stops the job with its id in the message.
				if (!SqlHelper.VerifyDatabaseConnection(GLOBAL.CONFIG.SystemConnectionString))
				{
					throw new Exception(string.Format("No se ha podido establecer la Cadena de Conexión para el ProyectoId : {0}. El proyecto no puede iniciar.", projectId));
				}
			}
		}

		/// <summary>
		/// Takes the first parameter whose lowercase form contains "id=" and uses its first run of
		/// digits as the project id. Example: "ProjectId=42" lowercases to "projectid=42" and
		/// yields 42. Without such a parameter the configuration from ConfigPM.xml stays in effect.
		/// </summary>
		private void SetProject(List<string> parameters)
		{
			if (parameters != null && parameters.Count > 0)
			{
				var subdomain = parameters.Find(x => x.ToLower().Contains(@"id="));

				if (!string.IsNullOrEmpty(subdomain))
				{
					// With no digits, Match returns an empty string and Convert.ToInt32 throws a
					// FormatException, which ExecuteOption reports.
					var subdomainNumber = Regex.Match(subdomain, @"(\d+)").Value;

					var configuration = new CLS_Project().GetProjectFromSys(Convert.ToInt32(subdomainNumber));

					// The lookup order and the field copy below are the same as in the integer
					// overload.
					if (configuration == null)
					{
						using (var projectService = new Service())
						{
							projectService.AuthSoapHdValue = new AuthSoapHd();
							projectService.AuthSoapHdValue.UserName = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("UmcWdr1XzOB6b3DcYVWwvQ=="));
							projectService.AuthSoapHdValue.Password = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("byDE5W2GWbxVM8N/Ah/7kv=="));

							var obj = projectService.GetProject(Convert.ToInt32(subdomainNumber));

							if (obj == null)
							{
								throw new Exception(string.Format("No se ha encontrado ninguna configuración con el ID {0}.", subdomainNumber));
							}

							configuration = new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo();
							configuration.EstuderDatabase = obj.EstuderDatabsase;
							configuration.PasswordDatabase = obj.PasswordDatabase;
							configuration.EbookDatabase = obj.EbookDatabase;
							configuration.PasswordPassword = obj.PasswordPassword;
							configuration.ConfigurationName = obj.ConfigurationName;
							configuration.PasswordServer = obj.PasswordServer;
							configuration.PasswordUser = obj.PasswordUser;
							configuration.IdSerial = 0;
							configuration.Id = obj.Id;
							configuration.LicenseObjectId = obj.LicenseObjectId;
							configuration.LicenseSerial = string.Empty;
						}
					}

					GLOBAL.CONFIG.DbEstuder = configuration.EstuderDatabase;
					GLOBAL.CONFIG.DbPass = configuration.PasswordDatabase;
					GLOBAL.CONFIG.DbSystem = configuration.EbookDatabase;
					GLOBAL.CONFIG.Password = configuration.PasswordPassword;
					GLOBAL.CONFIG.ProjectName = configuration.ConfigurationName;
					GLOBAL.CONFIG.Server = configuration.PasswordServer;
					GLOBAL.CONFIG.Username = configuration.PasswordUser;
					GLOBAL.CONFIG.LicenseCode = configuration.IdSerial.ToString();
					GLOBAL.CONFIG.ProjectCode = configuration.Id.ToString();
					GLOBAL.CONFIG.LicenseObjectId = configuration.LicenseObjectId;
					GLOBAL.CONFIG.LicenseSerial = configuration.LicenseSerial;

					// The authentication choice follows the same user-name rule as in the integer
					// overload.
					if (!string.IsNullOrEmpty(GLOBAL.CONFIG.Username))
					{
						GLOBAL.CONFIG.SystemConnectionString = string.Format("Data Source={0};User Id={1};Password={2};Initial Catalog={3}", GLOBAL.CONFIG.Server.ToString().Trim(), GLOBAL.CONFIG.Username.ToString().Trim(), GLOBAL.CONFIG.Password.ToString().Trim(), GLOBAL.CONFIG.DbSystem.ToString().Trim());
						GLOBAL.CONFIG.PassConnectionString = string.Format("Data Source={0};User Id={1};Password={2};Initial Catalog={3}", GLOBAL.CONFIG.Server.ToString().Trim(), GLOBAL.CONFIG.Username.ToString().Trim(), GLOBAL.CONFIG.Password.ToString().Trim(), GLOBAL.CONFIG.DbPass.ToString().Trim());
						GLOBAL.CONFIG.EstuderConnectionString = string.Format("Data Source={0};User Id={1};Password={2};Initial Catalog={3}", GLOBAL.CONFIG.Server.ToString().Trim(), GLOBAL.CONFIG.Username.ToString().Trim(), GLOBAL.CONFIG.Password.ToString().Trim(), GLOBAL.CONFIG.DbEstuder.ToString().Trim());
					}
					else
					{
						GLOBAL.CONFIG.SystemConnectionString = string.Format("Initial Catalog={0};Data Source={1};Persist Security Info=True;Integrated Security=SSPI", GLOBAL.CONFIG.DbSystem.ToString().Trim(), GLOBAL.CONFIG.Server.ToString().Trim());
						GLOBAL.CONFIG.PassConnectionString = string.Format("Initial Catalog={0};Data Source={1};Persist Security Info=True;Integrated Security=SSPI", GLOBAL.CONFIG.DbPass.ToString().Trim(), GLOBAL.CONFIG.Server.ToString().Trim());
						GLOBAL.CONFIG.EstuderConnectionString = string.Format("Initial Catalog={0};Data Source={1};Persist Security Info=True;Integrated Security=SSPI", GLOBAL.CONFIG.DbEstuder.ToString().Trim(), GLOBAL.CONFIG.Server.ToString().Trim());
					}

					GLOBAL.CONFIG.CONN_STRING_SIST = GLOBAL.CONFIG.EstuderConnectionString;
					GLOBAL.CONFIG.CONN_STRING_PASS = GLOBAL.CONFIG.PassConnectionString;
					GLOBAL.CONFIG.CONN_STRING_BOOK = GLOBAL.CONFIG.SystemConnectionString;
					GLOBAL.CONFIG.CLAVE_SISTEMA = "<SYSTEM_KEY_3>";

					if (!SqlHelper.VerifyDatabaseConnection(GLOBAL.CONFIG.SystemConnectionString))
					{
						throw new Exception(string.Format("No se ha podido establecer la Cadena de Conexión para el ProyectoId : {0}. El proyecto no puede iniciar.", subdomainNumber));
					}
				}
			}
		}

		/// <summary>
		/// Expects [0] initial date, [1] final date, [2] "Emitidos" or "Recibidos", [3] day count,
		/// and an optional [4] flag. ServerZeroDisconnect runs in the finally block, even when the
		/// analysis throws. Errors are rethrown with a prefix, and ExecuteOption turns them into a
		/// failed Response.
		/// </summary>
		private void BuscarArchivosFinal(string path)
		{
			try
			{
				if (ParameterList == null || ParameterList.Count < 4)
				{
					throw new Exception("El número de parámetros adicionales desde el WebService son incorrectos, Path;InitialDate;FinalDate. OBLIGATORIOS");
				}

				var analisisMetadatos = new CLS_AnalisisMetadatos();

				try
				{
					analisisMetadatos.ServerZeroConnect(path);

					analisisMetadatos.ExecutionPath = GetPath();
					// Convert.ToDateTime parses with the current culture, so the expected date
					// format depends on the machine settings.
					analisisMetadatos.InitialDate = Convert.ToDateTime(ParameterList[0]);
					analisisMetadatos.FinalDate = Convert.ToDateTime(ParameterList[1]);

					if (ParameterList[2] == "Emitidos")
					{
						analisisMetadatos.Tipo = CLS_SatCfdiDiarioInfo.Tipo.Emitidos;
					}
					else if (ParameterList[2] == "Recibidos")
					{
						analisisMetadatos.Tipo = CLS_SatCfdiDiarioInfo.Tipo.Recibidos;
					}
					else 
	                {
						throw new Exception("La variable SatTipoCFDI es incorrecta (Recibidos, Emitidos).");
					}

					// A positive count replaces the explicit dates with a window relative to
					// today. Example: 3 gives three days ago through yesterday; zero or a negative
					// count keeps the dates from [0] and [1].
					if (Convert.ToInt32(ParameterList[3]) > 0)
					{
						analisisMetadatos.FinalDate = DateTime.Today.AddDays(-1);
						analisisMetadatos.InitialDate = DateTime.Today.AddDays(Convert.ToInt32(ParameterList[3]) * -1);
					}

	                // A fifth value of "Recibidos" narrows the range to the single day
	                // InitialDate; with a count of 3 only the day three days ago is analysed.
	                if (ParameterList.Count >= 5 && ParameterList[4] == "Recibidos")
	                {
	                    analisisMetadatos.FinalDate = analisisMetadatos.InitialDate;
	                }

					analisisMetadatos.StartProcess();
	                // Tocheo already sets OK from "True"; the next line sets it to true again
	                // explicitly.
	                Response = Tocheo(string.Format("{0}|{1}|{2}", _TipoArchivo, true, "CFDI objecto de procesamiento"));
	                Response.OK = true;
				}
				finally
				{
					analisisMetadatos.ServerZeroDisconnect();
				}
            }
			catch (Exception ex)
			{
				throw new Exception("Ha ocurrido el siguiente error al procesar los CFDIs: " + ex.Message);
			}
		}

		/// <summary>
		/// Expects [0] and [1] dates, [2] type, [3] and [4] flags, [5] day count, and an optional
		/// [6] flag. Indexes 0 through 5 are read without checks, and index 6 only when present.
		/// Connection handling and error wrapping match BuscarArchivosFinal.
		/// </summary>
		private void BuscarArchivosFinal_(string path)
		{
			try
			{
				if (ParameterList == null || ParameterList.Count < 4)
				{
					throw new Exception("El número de parámetros adicionales desde el WebService son incorrectos, Path;InitialDate;FinalDate. OBLIGATORIOS");
				}

				var solicitud = new CLS_EnvioSolicitud();

				try
				{
					solicitud.ServerZeroConnect(path);

					solicitud.ExecutionPath = GetPath();
					solicitud.FechaInicial = Convert.ToDateTime(ParameterList[0]);
					solicitud.FechaFinal = Convert.ToDateTime(ParameterList[1]);

					if (ParameterList[2] == "Emitidos")
					{
						solicitud.Tipo = CLS_SatCfdiDiarioInfo.Tipo.Emitidos;
					}
					else if (ParameterList[2] == "Recibidos")
					{
						solicitud.Tipo = CLS_SatCfdiDiarioInfo.Tipo.Recibidos;
					}
					else
					{
						throw new Exception("La variable SatTipoCFDI es incorrecta (Recibidos, Emitidos).");
					}

					// For each flag the literal "Recibidos" means true, and any other token means
					// false.
					solicitud.Sobreescribir = ParameterList[3] == "Recibidos";
	                solicitud.MantenerXML = ParameterList[4] == "Recibidos";
					solicitud.DiasAnterioresAyer = Convert.ToInt32(ParameterList[5]);
	                solicitud.SoloUltimoDia = ParameterList.Count >= 7 && ParameterList[6] == "Recibidos";

					solicitud.EnviarSolicitud();

					var result = "Se ha terminado la captura del CFDI en el satélite. Esta solicitud ha generado {0} CFDI.";

					// Text returned by the service replaces the default completion message when it
					// has content.
					if (!string.IsNullOrWhiteSpace(solicitud.ServerZeroResult))
					{
						result = solicitud.ServerZeroResult;
					}

	                Response = Tocheo(string.Format("{0}|{1}|{2}", _TipoArchivo, true, result));
	                Response.OK = true;
				}
				finally
				{
					solicitud.ServerZeroDisconnect();
				}

            }
			catch (Exception ex)
			{
				throw new Exception("Ha ocurrido el siguiente error al procesar los CFDIs: " + ex.Message);
			}
		}

		/// <summary>
		/// ParameterList[0] must be an integer project id; it goes to StartProcess, while the log
		/// identifier comes from the ProjectCode that SetProject stored. On success the message
		/// only points to the process log.
		/// </summary>
		private void DescargarCFDI()
		{
			try
			{
				var parcial = new CLS_DescargaCFDI_BAL();

				var projectId = Convert.ToInt32(ParameterList[0]);
				parcial.LogIdentifier = GLOBAL.CONFIG.ProjectCode;

				parcial.StartProcess(projectId);

                Response = Tocheo(string.Format("{0}|{1}|{2}", _TipoArchivo, true, "CFDI objecto de procesamiento, favor de verificar el log del proceso."));
                Response.OK = true;
            }
			catch (Exception ex)
			{
				throw new Exception("Ha ocurrido el siguiente error al descargar los CFDIs: " + ex.Message);
			}
		}

		/// <summary>
		/// Follows the same steps as DescargarCFDI with the import class. An exception from
		/// StartProcess is wrapped with an import-specific prefix before ExecuteOption reports it.
		/// </summary>
		private void ImportarCFDI()
		{
			try
			{
				var importarCfdiThread = new CLS_ImportacionCFDI_BAL();

				var projectId = Convert.ToInt32(ParameterList[0]);
				importarCfdiThread.LogIdentifier = GLOBAL.CONFIG.ProjectCode;

				importarCfdiThread.StartProcess(projectId);

                Response = Tocheo(string.Format("{0}|{1}|{2}", _TipoArchivo, true, "CFDI objecto de procesamiento, favor de verificar el log del proceso."));
                Response.OK = true;
            }
			catch (Exception ex)
			{
				throw new Exception("Ha ocurrido el siguiente error al procesar los CFDIs: " + ex.Message);
			}
		}

		#endregion

	}
}
