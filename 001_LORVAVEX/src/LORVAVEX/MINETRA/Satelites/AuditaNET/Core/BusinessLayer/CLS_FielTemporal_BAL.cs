/*
 * Manages the temporary certificate record kept in a book named "TemporalSatelites". It reads and
 * saves the record through CLS_FielTemporal_DAL, describes the book's seven-field template so the
 * book can be created, and reads validity dates from certificate files. A second part checks how
 * close the stored FIEL and the current CSD are to expiry and emails the configured recipients.
 * CheckAndSendMail depends on IsFiel, IsCSD and DiasAvisos being set first; with their defaults
 * (false, false, 0) it checks nothing and sends nothing. Most methods rethrow errors as a new
 * Exception carrying only the original message.
 */
using System;
using System.Collections.Generic;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Zalrevik;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using System.Data;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer;
using LORVAVEX.PROCNASA;
using LORVAVEX.PROCNASA.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using System.Net.Mail;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    public class CLS_FielTemporal_BAL
    {

        /// <summary>
        /// Data-access object created once in the constructor and shared by GetFIELInfo, Save,
        /// GetData and the FIEL expiry check; ProcessCertificatePrivateFile creates its own
        /// instance instead.
        /// </summary>
        private CLS_FielTemporal_DAL FIELDal;
        private string m_BookName;
        private string m_ConnectionString;
        private bool m_IsFiel;
        private bool m_IsCSD;
        /// <summary>
        /// Warning threshold in days, compared against the remaining validity in CheckAndSendMail;
        /// it stays 0 unless set.
        /// </summary>
        private int m_DiasAvisos;

        /// <summary>
        /// Used both as the template version and as the version argument passed to
        /// CLS_BookStructure.
        /// </summary>
        string SatellitesVersion = "MINETRA-SATELITES-v12.1.0";

        public CLS_FielTemporal_BAL()
        {
            FIELDal = new CLS_FielTemporal_DAL();
            // BookName also becomes the header table name and the template description in
            // GetBookStructure; CLS_FIEL_BAL looks up the book by CLS_FielTemporal_DAL.BookName,
            // not by this property.
            BookName = "TemporalSatelites";
        }

        #region Propiedades

        public string BookName
        {
            get { return m_BookName; }
            set { m_BookName = value; }
        }
        public string ConnectionString
        {
            get { return m_ConnectionString; }
            set { m_ConnectionString = value; }
        }

        public bool IsFiel
        {
            get { return m_IsFiel; }
            set { m_IsFiel = value; }
        }

        public bool IsCSD
        {
            get { return m_IsCSD; }
            set { m_IsCSD = value; }
        }

        public int DiasAvisos
        {
            get { return m_DiasAvisos; }
            set { m_DiasAvisos = value; }
        }

        #endregion

        #region Consultas, Altas, Bajas y Cambios a la Base de Datos

        /// <summary>
        /// Obtiene la informacion de el FILE asociado(En caso de tener)
        /// </summary>
        /// <returns>objeto con la FIEL en caso en exista</returns>
        public CLS_FielTemporalInfo GetFIELInfo()
        {
            // Any failure reaches the caller as a plain Exception with the same message.
            try
            {
                CLS_FielTemporalInfo FIELInfo = FIELDal.GetFIEL();
                // A row whose Id is 0 or less counts as absent, so callers such as
                // CLS_FIEL_BAL.GetFiel only need to check for null.
                if (FIELInfo != null && FIELInfo.Id > 0) { return FIELInfo; }
                else { return null; }
            }
            catch (Exception ex) { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// Works as an upsert keyed on Id: a positive Id updates the row, otherwise it is inserted;
        /// the DAL's result is returned, or 0 when FielInfo is null.
        /// </summary>
        public int Save(CLS_FielTemporalInfo FielInfo)
        {
            try
            {
                if (FielInfo != null)
                {
                    if (FielInfo.Id > 0) { return FIELDal.Update(FielInfo); }
                    else { return FIELDal.Insert(FielInfo); }
                }
            }
            catch (Exception ex) { throw new Exception(ex.Message); }
            return 0;
        }

        /// <summary>
        /// FieldName values are the keys under which the book stores and reads data; CLS_FIEL_BAL
        /// reads the attachments by "CertificadoSat" and "LlavePrivadaSat", so renaming them here
        /// breaks that lookup.
        /// </summary>
        public CLS_Template_Field_Collection GetFieldCollectionStructure()
        {
            CLS_Template_Field_Collection FieldCollection = new CLS_Template_Field_Collection();
            CLS_Template_Fields NewField = new CLS_Template_Fields();

            // Each field gets a fresh object before it is added, because reusing one instance
            // would make every entry in the collection the same object.
            NewField = new CLS_Template_Fields();
            // Fields stack vertically 20 units apart (Y from 45 to 165), and tab order rises by 4
            // (from 12 to 36) in the same order.
            NewField.Coord_X = 5;
            NewField.Coord_Y = 45;
            NewField.Description = "Archivo del Certificado .cer";
            NewField.Documentation = string.Empty;
            NewField.FieldName = "CertificadoSat";
            NewField.FieldType = "TYPE_ATTACHEDFILE";
            NewField.isMandatory = true;
            // The two attachment fields use length 4000 and width 400; the text fields below use
            // length 250 and leave Width unset.
            NewField.Length = 4000;
            NewField.Width = 400;
            NewField.SectionType = 'E';
            NewField.TabIndex = 12;
            FieldCollection.Add(NewField);

            NewField = new CLS_Template_Fields();
            NewField.Coord_X = 5;
            NewField.Coord_Y = 65;
            NewField.Description = "Archivo Llave Privada";
            NewField.Documentation = string.Empty;
            NewField.FieldName = "LlavePrivadaSat";
            NewField.FieldType = "TYPE_ATTACHEDFILE";
            NewField.isMandatory = true;
            NewField.Length = 4000;
            NewField.Width = 400;
            NewField.SectionType = 'E';
            NewField.TabIndex = 16;
            FieldCollection.Add(NewField);

            NewField = new CLS_Template_Fields();
            NewField.Coord_X = 5;
            NewField.Coord_Y = 85;
            NewField.Description = "RFC del Contribuyente";
            NewField.Documentation = string.Empty;
            NewField.FieldName = "RFCSat";
            NewField.FieldType = "TYPE_ALPHANUMERIC";
            NewField.isMandatory = true;
            NewField.Length = 250;
            NewField.SectionType = 'E';
            NewField.TabIndex = 20;
            FieldCollection.Add(NewField);

            NewField = new CLS_Template_Fields();
            NewField.Coord_X = 5;
            NewField.Coord_Y = 105;
            NewField.Description = "Password the la Llave Privada";
            NewField.Documentation = string.Empty;
            NewField.FieldName = "ClavePrivadaSat";
            NewField.FieldType = "TYPE_ALPHANUMERIC";
            NewField.isMandatory = true;
            NewField.Length = 250;
            NewField.SectionType = 'E';
            NewField.TabIndex = 24;
            // Only this field is marked as a password entry, so its value is masked on input.
            NewField.isPassword = true;
            FieldCollection.Add(NewField);

            NewField = new CLS_Template_Fields();
            NewField.Coord_X = 5;
            NewField.Coord_Y = 125;
            NewField.Description = "Nombre";
            NewField.Documentation = string.Empty;
            NewField.FieldName = "NombreSat";
            // NombreSat and ApellidoPaternoSat leave isMandatory unset, unlike the four fields
            // above.
            NewField.FieldType = "TYPE_ALPHA";
            NewField.Length = 250;
            NewField.SectionType = 'E';
            NewField.TabIndex = 28;
            FieldCollection.Add(NewField);

            NewField = new CLS_Template_Fields();
            NewField.Coord_X = 5;
            NewField.Coord_Y = 145;
            NewField.Description = "Apellido Paterno";
            NewField.Documentation = string.Empty;
            NewField.FieldName = "ApellidoPaternoSat";
            NewField.FieldType = "TYPE_ALPHA";
            NewField.Length = 250;
            NewField.SectionType = 'E';
            NewField.TabIndex = 32;
            FieldCollection.Add(NewField);

            NewField = new CLS_Template_Fields();
            NewField.Coord_X = 5;
            NewField.Coord_Y = 165;
            NewField.Description = "Email de Alerta, separados por ;";
            NewField.Documentation = string.Empty;
            NewField.FieldName = "EmailNotificacionAnticipada";
            NewField.FieldType = "TYPE_ALPHAWITHSPECIALCHARACHTERS";
            // The default is the literal "EmailCuentaTimbres"; SendMail in this class takes its
            // recipients from the client configuration, not from this field.
            NewField.DefaultValue = "EmailCuentaTimbres";
            NewField.Length = 250;
            NewField.SectionType = 'E';
            NewField.TabIndex = 36;
            FieldCollection.Add(NewField);


            return FieldCollection;
        }
        /// <summary>
        /// Builds the description used to create the book: folio counters start at 1, the book is
        /// active, and both its name and its header table come from BookName.
        /// </summary>
        public CLS_BookStructure GetBookStructure(String AssemblyName)
        {
            string Ver = SatellitesVersion;

            CLS_BookInfo BookInfo = new CLS_BookInfo();
            BookInfo.ActualFolio = 1;
            BookInfo.InitialFolio = 1;
            // GLOBAL.gUsuario has to be set before this call, or reading Login throws a
            // NullReferenceException.
            BookInfo.LastUser = GLOBAL.gUsuario.Login;
            BookInfo.Name = BookName;
            BookInfo.Description = "Tabla Temporal para guardar el certificado";
            BookInfo.HeaderTableName = BookName;
            BookInfo.Status = CLS_BookInfo.eStatus.Activo;
            //Generamos los campos de la nueva plantilla
            CLS_Template Template = new CLS_Template();
            Template.Description = BookName;
            Template.Version = SatellitesVersion;
            // The template fields come from GetFieldCollectionStructure, so any field change there
            // is picked up by this structure.
            Template.Fields = this.GetFieldCollectionStructure();
            return new CLS_BookStructure(AssemblyName, BookInfo, Ver, Template);
        }

        /// <summary>
        /// Passes the DAL's DataTable through unchanged.
        /// </summary>
        public DataTable GetData()
        {
            return FIELDal.GetData();
        }


        /// <summary>
        /// Obtiene las fechas de vigencia de la FIEL a partir de sus archivos
        /// </summary>
        /// <param name="id"></param>
        /// <param name="cer">El archivo del certificado (.cer)</param>
        /// <param name="key">El archivo de la llave privada (.key)</param>
        /// <param name="pass">La contraseña de la llave privada</param>
        /// <returns></returns>
        public CLS_FielTemporalInfo GetFIELInfoByTempFile(int id, String cer, String key, String pass)
        {
            try
            {
                // The certificate and key files are processed only to read their dates; nothing is
                // saved here.
                CLS_CertificadoInfo datosFiel = new CLS_CertificadoInfo();
                datosFiel = ProcessCertificatePrivateFile(cer, key, pass);

                // Only ValidoDe and ValidoHasta are filled from the processed certificate; every
                // other field, including Id, keeps its default.
                return new CLS_FielTemporalInfo()
                {
                    ValidoDe = datosFiel.ValidFrom,
                    ValidoHasta = datosFiel.ValidTo
                };
            }
            catch (Exception ex) { throw new Exception(ex.Message); }
        }

        /// <summary>
        /// Carga el certificado (.cer) de la Firma Electronica Avanzada(FIEL)
        /// </summary>
        /// <param name="cer">El archivo de la FIEL(.cer)</param>
        /// <param name="key">El archivo de la llave privada (.key)</param>
        /// <param name="pass">La contraseña de la llave privada(.key)</param>
        /// <returns>La informacion del certificado procesado</returns>
        public CLS_CertificadoInfo ProcessCertificatePrivateFile(string cer, string key, string pass)
        {
            // Packs the three inputs into a CLS_CertificadoInfo and hands it to a new DAL
            // instance; the returned object, not the one built here, is what callers get.
            CLS_CertificadoInfo certificado = new CLS_CertificadoInfo();
            certificado.KeyFile = key;
            certificado.CetificateFile = cer;
            certificado.Password = pass;
            CLS_FielTemporal_DAL CertificadoDAL = new CLS_FielTemporal_DAL();
            certificado = CertificadoDAL.ProcessCertificatePrivateFile(certificado);
            return certificado;
        }

        #endregion

        #region Notificacion VigenciaCertificado

        // Metodo para identificar si el certificado esta activo(FIEL, CSD) y mandar notificaciones
        public bool CheckAndSendMail()
        {
            // Remaining validity as fractional days; it turns negative once the certificate has
            // expired.
            double DiasRestantes = 0;
            DateTime FechaVencimiento = DateTime.Now;

            if (IsFiel)
            {
                // This reads the DAL directly instead of going through GetFIELInfo, so the Id > 0
                // filter used there does not apply.
                CLS_FielTemporalInfo DatosFiel = FIELDal.GetFIEL();
                if (DatosFiel != null)
                {
                    FechaVencimiento = DatosFiel.ValidoHasta;
                    // Example: an expiry 10.5 days away with DiasAvisos set to 15 gives 10.5 < 15,
                    // so mail is sent with 10 days once the cast truncates; an expiry 2.3 days ago
                    // gives -2.3 and is sent as -2.
                    DiasRestantes = (FechaVencimiento - DateTime.Now).TotalDays;
                    // En el caso de que la fiel este por vencer mandamos correo
                    if (DiasRestantes < this.DiasAvisos)
                    {
                        SendMail(FechaVencimiento, (int)DiasRestantes, "FIEL");
                    }
                }
            }

            // IsFiel and IsCSD are independent, so one call can send two messages, one for each
            // certificate type.
            if (IsCSD)
            {
                CLS_CertificadoInfo DatosFiel = new CLS_CertificadoInfo();
                CLS_CertificadoBAL CSDCertificadoBLL = new CLS_CertificadoBAL();
                // Buscamos el CSD activo
                DatosFiel = CSDCertificadoBLL.GetCertificadoActivo(DateTime.Now);
                // En caso de no encontar un CSD activo entonces nos cargamos el no. 1
                if (DatosFiel == null) { DatosFiel = CSDCertificadoBLL.GetCertificado(1); }

                if (DatosFiel != null)
                {
                    FechaVencimiento = DatosFiel.ValidTo;
                    // Uses the same threshold and truncation as the FIEL check, so an already
                    // expired CSD always falls below any non-negative DiasAvisos.
                    DiasRestantes = (FechaVencimiento - DateTime.Now).TotalDays;
                    // En el caso de que el certificado este por vencer mandamos correo
                    if (DiasRestantes < this.DiasAvisos)
                    {
                        SendMail(FechaVencimiento, (int)DiasRestantes, "CSD");
                    }
                }
            }

            // Always returns true whether or not mail was sent; errors from the lookups or from
            // SendMail propagate as exceptions.
            return true;
        }

        // Metodo que manda emails a los administradores de cada empresa
        public void SendMail(DateTime fechaExp, int diasrest, String tipo)
        {
            #region Configuracion de correos

            CLS_ClientConfiguration clientConfigurationBLL = new CLS_ClientConfiguration();
            // clientConfigurationInfo supplies the SMTP server, port, credentials, SSL flag and
            // client name used for sending, while cfgInfo decides whether to send and to whom.
            CLS_EstuderConfigurationInfo clientConfigurationInfo = clientConfigurationBLL.GetConfig();

            CLS_EstuderConfigurationInfo cfgInfo = new CLS_EstuderConfigurationInfo();
            CLS_ClientConfiguration cfgBLL = new CLS_ClientConfiguration();
            // From here on, nothing is sent unless SmtpLogin is non-empty and differs from one
            // specific hard-coded address; otherwise the method returns without sending.
            cfgInfo = cfgBLL.GetConfig();

            // Configuracion del correo para enviar correo
            if (cfgInfo.SmtpLogin != "notificaciones@proveedor.example" && !String.IsNullOrEmpty(cfgInfo.SmtpLogin))
            {

                List<String> sendedEmail = new List<String>();

                cfgInfo = cfgBLL.GetConfig();


                // Agregar corresos de los administradores
                if (!String.IsNullOrEmpty(cfgInfo.AdministratorEmail.ToString()))
                {
                    // Recipients are split on ';', so a value "A;B;" yields "A", "B" and an empty
                    // entry, and each piece is added as it is, without trimming.
                    String[] AdminEmailArray = cfgInfo.AdministratorEmail.ToString().Split(';');

                    foreach (String mailadrres in AdminEmailArray)
                    {
                        sendedEmail.Add(mailadrres);
                    }
                }
                else
                {
                    // When no administrator addresses are configured, the SMTP login itself
                    // becomes the only recipient.
                    sendedEmail.Add(cfgInfo.SmtpLogin.ToString());
                }

                #endregion

                CLS_EstuderConfigurationInfo cfgInf01 = clientConfigurationInfo;

                // The message is chosen by tipo and the sign of diasrest: 0.5 days left truncates
                // to 0 and gets the expired text, and any tipo other than "FIEL" or "CSD" sends
                // nothing.
                if (tipo == "FIEL" && diasrest > 0)
                {
                    String mensaje = String.Format("Cliente : {0} <br /><br />" +
                                                   "Favor de generar una nueva fiel , a finde evitar la suspension de sus servicios.<br /><br />" +
                                                   "El certificado de sellado expirara el: {1} ,favor de gestionar la renovacion.<br /><br />" +
                                                   "El certificado vence en {2} dias..", cfgInf01.ClientName, fechaExp, diasrest);

                    // The sender is the trimmed SMTP login, and the recipients are the list built
                    // above.
                    LORVAVEX.PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(cfgInf01.SmtpServer, cfgInf01.SmtpPort, cfgInf01.SmtpLogin,
                                                                    cfgInf01.SmtpPass,
                                                                    cfgInf01.SmtpLogin.Trim(),
                                                                    "Notificacón automatica, La fiel esta por vencer",
                                                                    sendedEmail, String.Format("La fiel de {0} esta a punto de vencer, generar una nueva fiel !!", cfgInf01.ClientName),
                                                                    mensaje, false, true, null, cfgInf01.SmtpSSL);
                }
                else if (tipo == "FIEL" && diasrest <= 0)
                {
                    // Example: diasrest -2 is shown through Math.Abs as "hace 2 dias".
                    String mensaje = String.Format("Cliente : {0} <br /><br />" +
                                                   "Favor de generar una nueva fiel , a finde evitar la suspension de sus servicios.<br /><br />" +
                                                   "El certificado de sellado expiro el: {1} ,favor de gestionar la renovacion.<br /><br />" +
                                                   "El certificado vencio  hace {2} dias...", cfgInf01.ClientName, fechaExp, Math.Abs(diasrest));

                    // Same call as the upcoming-expiry case; only the body text differs, and the
                    // subject line is the same.
                    LORVAVEX.PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(cfgInf01.SmtpServer, cfgInf01.SmtpPort, cfgInf01.SmtpLogin,
                                                                    cfgInf01.SmtpPass,
                                                                    cfgInf01.SmtpLogin.Trim(),
                                                                    "Notificacón automatica, La fiel esta por vencer",
                                                                    sendedEmail, String.Format("La fiel de {0} esta a punto de vencer, generar una nueva fiel !!", cfgInf01.ClientName),
                                                                    mensaje, false, true, null, cfgInf01.SmtpSSL);
                }
                else if (tipo == "CSD" && diasrest > 0)
                {
                    // The CSD messages follow the FIEL pattern but use their own subject and
                    // heading text.
                    String mensaje = String.Format("Cliente: {0} <br /><br />" +
                                                   "Favor de generar un nuevo certificado digital, a finde evitar la suspension de sus servicios.<br /><br />" +
                                                   "El certificado de sellado expirara el: {1} ,favor de gestionar la renovación,  <br /><br />" +
                                                   "El certificado vence en {2} dias..", cfgInf01.ClientName, fechaExp, diasrest);

                    LORVAVEX.PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(cfgInf01.SmtpServer, cfgInf01.SmtpPort, cfgInf01.SmtpLogin,
                                                                    cfgInf01.SmtpPass,
                                                                    cfgInf01.SmtpLogin.Trim(),
                                                                    "Notificación automatica, El certificado digital esta por vencer",
                                                                    sendedEmail, string.Format("El Certificado digital de {0} esta a punto de vencer", cfgInf01.ClientName),
                                                                    mensaje, false, true, null, cfgInf01.SmtpSSL);
                }
                else if (tipo == "CSD" && diasrest <= 0)
                {
                    String mensaje = String.Format("Cliente: {0} <br /><br />" +
                                                   "Favor de generar un nuevo certificado digital, a finde evitar la suspension de sus servicios.<br /><br />" +
                                                   "El certificado de sellado expiro el: {1} ,favor de gestionar la renovación,  <br /><br />" +
                                                   "El certificado vencio hace {2} dias..", cfgInf01.ClientName, fechaExp, Math.Abs(diasrest));

                    // Like the FIEL pair, both CSD branches send with identical arguments apart
                    // from the body.
                    LORVAVEX.PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(cfgInf01.SmtpServer, cfgInf01.SmtpPort, cfgInf01.SmtpLogin,
                                                                    cfgInf01.SmtpPass,
                                                                    cfgInf01.SmtpLogin.Trim(),
                                                                    "Notificación automatica, El certificado digital esta por vencer",
                                                                    sendedEmail, string.Format("El Certificado digital de {0} esta a punto de vencer", cfgInf01.ClientName),
                                                                    mensaje, false, true, null, cfgInf01.SmtpSSL);
                }
            }
        }
        #endregion
    }
}
