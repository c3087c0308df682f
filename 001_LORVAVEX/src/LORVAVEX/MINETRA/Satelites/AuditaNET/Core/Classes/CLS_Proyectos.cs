/*
 * Lists the projects the current user may open, and switches the shared global configuration over
 * to one chosen project. GetProjectsCorpByUser builds a two-column table of project ids and names.
 * It reads them from the corporate database when ConfigCorp.xml sits beside the assembly, and from
 * the locally stored project list otherwise, keeping only projects the user has permission for.
 * GetConnectionStringOfProject returns the chosen project's eBook connection string and, as a side
 * effect, overwrites many CONFIG fields, including three connection strings. The constructor
 * copies CONFIG.SystemConnectionString once, so an instance only sees the project selected before
 * it was created.
 */
using System;
using System.Reflection;
using System.Data;
using System.IO;
using System.ServiceModel;
using System.Collections.Generic;

using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;

using static LORVAVEX.PROCNASA.GLOBAL;
using LORVAVEX.PROCNASA.DataAccess;
using LORVAVEX.PROCNASA.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes
{
    public class CLS_Proyectos
    {
        #region Atributos
        private String _connectionString;
        #endregion

        #region Constructores
        /// <summary>
        /// ConnectionString stays null when the global string is null or empty, and later changes
        /// to CONFIG do not reach an existing instance.
        /// </summary>
        public CLS_Proyectos()
        {
            //- Inicializar cadena de conexión
            if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
            {
                this.ConnectionString = CONFIG.SystemConnectionString;
            }
        }
        #endregion

        #region Propiedades
        public String ConnectionString
        {
            get
            {
                return _connectionString;
            }

            set
            {
                _connectionString = value;
            }
        }
        #endregion

        #region Métodos
        /// <summary>
        /// Returns an empty table rather than null when nothing is found or permitted; any failure
        /// surfaces as a wrapped exception instead.
        /// </summary>
        public DataTable GetProjectsCorpByUser()
        {
            string gPath;
            DataTable tableProjects;

            DataTable dtEntidades = null;

            string strConnectionString = string.Empty;
            CLS_ProjectPermit cLS_ProjectPermit;

            try
            {
                cLS_ProjectPermit = new CLS_ProjectPermit();

                //- Obtener la dirección de instalación de MINETRA
                gPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().GetName().CodeBase).Replace(@"file:\", string.Empty);

                tableProjects = new DataTable();
                tableProjects.Columns.Add("companyId", typeof(int));
                tableProjects.Columns.Add("companyName", typeof(string));

                //- eBook instalado corporativo
                if (System.IO.File.Exists(gPath + "\\ConfigCorp.xml"))
                {
                    // Replaces the global CONFIG_CORP on every call in the corporate case, and
                    // Read must run before its connection string is used.
                    CONFIG_CORP = new CLS_ConfigCorp(@"CORP", gPath);

                    CONFIG_CORP.Read();

                    strConnectionString = CONFIG_CORP.DbMinetraConnectionString;

                    // The user's initials are quoted, with inner single quotes doubled, and
                    // substituted for the placeholder in the query script. Initials D'A become
                    // 'D''A', and null initials become ''.
                    dtEntidades = SqlHelper.ExecuteDatatable(Core.Properties.Resources.scr_PermisosProyectos.Replace("##INICIALES_USUARIO##", "'" + (gUsuario.Iniciales ?? string.Empty).Replace("'", "''") + "'"), strConnectionString, 999);

                    if (dtEntidades != null && dtEntidades.Rows.Count > 0)
                    {
                        foreach (DataRow row in dtEntidades.Rows)
                        {
                            // Convert.ToInt32 throws on a DBNull or non-numeric CodEntidad, which
                            // aborts the whole listing through the catch below.
                            int _id = System.Convert.ToInt32(row["CodEntidad"]);

                            // Ids of zero or less are skipped, and each remaining entity is
                            // checked against the user's project permissions one by one.
                            if (_id > 0 && cLS_ProjectPermit.UserHasPermitionToProject(gUsuario.Iniciales, _id))
                            {
                                // Id and name are added as strings, and the table converts the id
                                // to the int column type.
                                tableProjects.Rows.Add(new object[] { row["CodEntidad"].ToString(), row["Entidad"].ToString() });
                            }
                        }
                    }
                }
                //- eBook instalado individual
                else
                {
                    // Individual install: the project list comes from the locally deserialized
                    // projects instead of a database query.
                    List<CLS_ProjectInfo> projectsList =
                        new CLS_Project().DeserializeProjects();

                    if (projectsList != null && projectsList.Count > 0)
                    {
                        foreach (CLS_ProjectInfo project in projectsList)
                        {
                            if (project.Id > 0 &&
                                cLS_ProjectPermit.UserHasPermitionToProject(gUsuario.Iniciales, project.Id))
                            {
                                tableProjects.Rows.Add(new object[] { project.Id, project.ConfigurationName });
                            }
                        }
                    }
                }

                return tableProjects;
            }
            catch (Exception ex)
            {
                // Only the message is kept under a method prefix, so the original exception type
                // and stack trace are not passed on.
                throw new Exception("CLS_Gestor.GetProjectsCorpByUser: " + ex.Message);
            }
        }

        /// <summary>
        /// The returned string uses the project's Ebook* server and credentials, while the CONFIG
        /// strings below use its Password* server and credentials.
        /// </summary>
        public String GetConnectionStringOfProject(int projectId)
        {
            try
            {
                String strConnectionString = String.Empty;

                // A null project leads to an exception on the next property access, which the
                // catch rewraps.
                CLS_ProjectInfo project = new CLS_Project().GetProjectFromSys(projectId);

                CLS_DatabaseConnectionInfo databaseConnection = new CLS_DatabaseConnectionInfo();
                databaseConnection.Server = project.EbookServer;
                databaseConnection.Database = project.EbookDatabase;
                databaseConnection.UserName = project.EbookUser;
                databaseConnection.Password = project.EbookPassword;

                strConnectionString =
                    new CLS_DatabaseConnection().GetConnectionString(databaseConnection);

                //- Asignar nombres de base de datos usados en el Gestor
                CONFIG.DbEstuder = project.EstuderDatabase;
                CONFIG.DbPass = project.PasswordDatabase;
                CONFIG.DbSystem = project.EbookDatabase;
                //- Asignar nombres de usuario y clave de la base de datos del Gestor
                CONFIG.Password = project.PasswordPassword;
                CONFIG.ProjectName = project.ConfigurationName;
                CONFIG.Server = project.PasswordServer;
                CONFIG.Username = project.PasswordUser;

                CONFIG.LicenseCode = project.IdSerial.ToString();
                CONFIG.ProjectCode = project.Id.ToString();

                CONFIG.LicenseObjectId = project.LicenseObjectId;

                CONFIG.LicenseSerial = project.LicenseSerial;

                //- Asignar las cadenas de conexión de las bases de datos del Gestor
                if (!string.IsNullOrEmpty(CONFIG.Username))
                {
                    // A non-empty Username selects SQL login strings. All three share the server,
                    // user and password and differ only in Initial Catalog.
                    CONFIG.SystemConnectionString = string.Format(@"Data Source={0};User ID={1};Password={2};Initial Catalog={3};Persist Security Info=True", CONFIG.Server.ToString().Trim(), CONFIG.Username.ToString().Trim(), CONFIG.Password.ToString().Trim(), CONFIG.DbSystem.ToString().Trim());
                    CONFIG.PassConnectionString = string.Format(@"Data Source={0};User ID={1};Password={2};Initial Catalog={3};Persist Security Info=True", CONFIG.Server.ToString().Trim(), CONFIG.Username.ToString().Trim(), CONFIG.Password.ToString().Trim(), CONFIG.DbPass.ToString().Trim());
                    CONFIG.EstuderConnectionString = string.Format(@"Data Source={0};User ID={1};Password={2};Initial Catalog={3};Persist Security Info=True", CONFIG.Server.ToString().Trim(), CONFIG.Username.ToString().Trim(), CONFIG.Password.ToString().Trim(), CONFIG.DbEstuder.ToString().Trim());
                }
                else
                {
                    // Here the format puts the catalog at {0} and the server at {1}. Server "SRV "
                    // and DbSystem "BOOK" give "Data Source=SRV;Initial Catalog=BOOK;Integrated
                    // Security=True".
                    CONFIG.SystemConnectionString = string.Format(@"Data Source={1};Initial Catalog={0};Integrated Security=True", CONFIG.DbSystem.ToString().Trim(), CONFIG.Server.ToString().Trim());
                    CONFIG.PassConnectionString = string.Format(@"Data Source={1};Initial Catalog={0};Integrated Security=True", CONFIG.DbPass.ToString().Trim(), CONFIG.Server.ToString().Trim());
                    CONFIG.EstuderConnectionString = string.Format(@"Data Source={1};Initial Catalog={0};Integrated Security=True", CONFIG.DbEstuder.ToString().Trim(), CONFIG.Server.ToString().Trim());
                }

                // CONN_STRING_SIST takes the Estuder string and CONN_STRING_BOOK takes the System
                // string, so both must be set after the branch above.
                CONFIG.CONN_STRING_SIST = CONFIG.EstuderConnectionString;
                CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString;
                CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString;

                CONFIG.CLAVE_SISTEMA = Core.Properties.Resources.ProgramName;

                // Returned after all CONFIG updates, so callers can rely on the global
                // configuration already pointing at this project.
                return strConnectionString;
            }
            catch (Exception ex)
            {
                throw new Exception("CLS_Gestor.GetConnectionStringOfProject: " + ex.Message);
            }
        }
        #endregion
    }
}
