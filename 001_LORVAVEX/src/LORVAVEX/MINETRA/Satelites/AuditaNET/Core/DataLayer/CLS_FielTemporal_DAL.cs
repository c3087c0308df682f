/*
 * Reads, stores and updates a single certificate-and-key record in the "Aud_FielTemporal" book,
 * and validates certificate and key files through a cryptography component. GetFIEL, Insert and
 * Update first ask CLS_MAESTRA for the book's header table name; the reads then query that table,
 * and the writes hand field lists to Functions. Reads run against CONFIG.SystemConnectionString,
 * while CLS_MAESTRA and the writes use the instance's ConnectionString.
 * ProcessCertificatePrivateFile does not touch the database: it turns the component's numeric
 * state into either a filled CLS_CertificadoInfo or an exception.
 */
using Cryptography.Entities;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using LORVAVEX.PROCNASA.BusinessLayer;
using LORVAVEX.PROCNASA.DataAccess;
using static LORVAVEX.PROCNASA.GLOBAL;
using System;
using System.Collections.Generic;
using System.Data;
using System.Runtime.CompilerServices;
using System.Security.Cryptography.X509Certificates;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    public class CLS_FielTemporal_DAL
    {

        /// <summary>
        /// Logical book name that is passed to CLS_MAESTRA and Functions; GetData uses it directly
        /// as a table name.
        /// </summary>
        public const string BookName = "Aud_FielTemporal";
        private string _ConnectionString;
        /// <summary>
        /// Holds the header table name resolved by the last Insert or Update; it is only ever
        /// checked for being non-empty.
        /// </summary>
        private string _TipoServidorBD = string.Empty;

        /// <summary>
        /// ConnectionString is left null when CONFIG.SystemConnectionString is null or empty, so
        /// set it before any call that uses it.
        /// </summary>
        public CLS_FielTemporal_DAL()
        {
            if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
            {
                ConnectionString = CONFIG.SystemConnectionString;
            }

        }


        public string ConnectionString
        {
            get
            {
                return _ConnectionString;
            }
            set
            {
                _ConnectionString = value;
            }
        }

        /// <summary>
        /// Returns the first row of the header table as an entity, or null when the table is empty
        /// or the query returns no table; the query has no ORDER BY, so it does not pick a
        /// particular row.
        /// </summary>
        public CLS_FielTemporalInfo GetFIEL()
        {
            // The table name is resolved with this instance's ConnectionString, but the query
            // itself runs on CONFIG.SystemConnectionString.
            DataTable dt = SqlHelper.ExecuteDatatable($"SELECT TOP (1) * FROM {new CLS_MAESTRA { ConnectionString = ConnectionString }.GetHeaderTableName(BookName)}", CONFIG.SystemConnectionString);
            if (dt != null && dt.Rows.Count > 0)
            {
                return SetFielInfo(dt.Rows[0]);
            }

            return null;
        }

        /// <summary>
        /// Maps one row to an entity by column name; a missing column throws from the DataRow
        /// indexer.
        /// </summary>
        private CLS_FielTemporalInfo SetFielInfo(DataRow pDataRow)
        {
            if (pDataRow != null)
            {
                CLS_FielTemporalInfo item = new CLS_FielTemporalInfo();
                item.Id = Convert.ToInt32(pDataRow[CLS_FielTemporalInfo.FieldNames.Id]);
                item.RutaCertificado = pDataRow["RutaCertificado"].ToString();
                item.RutaKey = pDataRow["RutaKey"].ToString();
                item.ClavePrivada = pDataRow["ClavePrivada"].ToString();
                item.RFC = pDataRow["RFC"].ToString();

                // A DBNull value converts to an empty string, so null validity dates leave the
                // property at its default instead of failing in Convert.ToDateTime.
                if (!string.IsNullOrEmpty(pDataRow["ValidoDe"].ToString()))
                {
                    item.ValidoDe = Convert.ToDateTime(pDataRow["ValidoDe"].ToString());
                }

                if (!string.IsNullOrEmpty(pDataRow["ValidoHasta"].ToString()))
                {
                    item.ValidoHasta = Convert.ToDateTime(pDataRow["ValidoHasta"].ToString());
                }

                return item;

            }

            throw new ArgumentNullException("No se pudo obtener la FIEL");

        }

        /// <summary>
        /// Returns the value from Functions.InsertinBook, or 0 when FielInfo is null or the header
        /// table name comes back empty.
        /// </summary>
        public int Insert(CLS_FielTemporalInfo FielInfo)
        {
            try
            {
                if (FielInfo != null)
                {
                    List<CLS_FieldValues> FieldValues = new List<CLS_FieldValues>();
                    FieldValues.Add(new CLS_FieldValues("RutaCertificado", FielInfo.RutaCertificado, ModEnums.FieldType.TEXT));
                    FieldValues.Add(new CLS_FieldValues("RutaKey", FielInfo.RutaKey, ModEnums.FieldType.TEXT));
                    FieldValues.Add(new CLS_FieldValues("RFC", FielInfo.RFC, ModEnums.FieldType.TEXT));
                    // ClavePrivada is tagged PASSWORD instead of TEXT, which leaves its handling
                    // to Functions.
                    FieldValues.Add(new CLS_FieldValues("ClavePrivada", FielInfo.ClavePrivada, ModEnums.FieldType.PASSWORD));
                    FieldValues.Add(new CLS_FieldValues("ValidoDe", FielInfo.ValidoDe.ToString(), ModEnums.FieldType.DATETIME));
                    FieldValues.Add(new CLS_FieldValues("ValidoHasta", FielInfo.ValidoHasta.ToString(), ModEnums.FieldType.DATETIME));
                    CLS_MAESTRA oCLS_MAESTRA = new CLS_MAESTRA
                    {
                        ConnectionString = ConnectionString
                    };
                    // Serves only as a check that the book is registered; the insert itself is
                    // addressed by BookName.
                    _TipoServidorBD = oCLS_MAESTRA.GetHeaderTableName(BookName);
                    if (!string.IsNullOrEmpty(_TipoServidorBD))
                    {
                        return Functions.InsertinBook(BookName, FieldValues, null, ConnectionString);
                    }
                }

            }
            catch (Exception ex)
            {
                // Rethrows with the message only, so the caller receives a plain Exception without
                // the original type or stack trace.
                throw new Exception(ex.Message);
            }

            return 0;
        }
        /// <summary>
        /// Uses the same field list and guards as Insert, but targets the existing row through
        /// FielInfo.Id; it returns 0 in the same cases.
        /// </summary>
        public int Update(CLS_FielTemporalInfo FielInfo)
        {
            try
            {
                if (FielInfo != null)
                {
                    List<CLS_FieldValues> FieldValues = new List<CLS_FieldValues>();
                    FieldValues.Add(new CLS_FieldValues("RutaCertificado", FielInfo.RutaCertificado, ModEnums.FieldType.TEXT));
                    FieldValues.Add(new CLS_FieldValues("RutaKey", FielInfo.RutaKey, ModEnums.FieldType.TEXT));
                    FieldValues.Add(new CLS_FieldValues("RFC", FielInfo.RFC, ModEnums.FieldType.TEXT));
                    FieldValues.Add(new CLS_FieldValues("ClavePrivada", FielInfo.ClavePrivada, ModEnums.FieldType.PASSWORD));
                    FieldValues.Add(new CLS_FieldValues("ValidoDe", FielInfo.ValidoDe.ToString(), ModEnums.FieldType.DATETIME));
                    FieldValues.Add(new CLS_FieldValues("ValidoHasta", FielInfo.ValidoHasta.ToString(), ModEnums.FieldType.DATETIME));
                    CLS_MAESTRA oCLS_MAESTRA = new CLS_MAESTRA
                    {
                        ConnectionString = ConnectionString
                    };
                    this._TipoServidorBD = oCLS_MAESTRA.GetHeaderTableName(BookName);
                    if (!string.IsNullOrEmpty(_TipoServidorBD))
                    {
                        // An Id that matches no row is passed to Functions unchanged, and the
                        // result depends on UpdateinBook.
                        return Functions.UpdateinBook(BookName, FieldValues, null, FielInfo.Id, ConnectionString);
                    }
                }

            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            return 0;
        }

        /// <summary>
        /// Returns every row of the table named BookName itself, without resolving the header table
        /// name that GetFIEL uses.
        /// </summary>
        public DataTable GetData()
        {

            try
            {
                return SqlHelper.ExecuteDatatable($"SELECT * FROM {BookName}", CONFIG.SystemConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }


        /// <summary>
        /// Checks the key path, the certificate path and the password in that order, then asks the
        /// component to extract and encrypt the private key as of today's date.
        /// </summary>
        public CLS_CertificadoInfo ProcessCertificatePrivateFile(CLS_CertificadoInfo CertificadoInfo)
        {
            try
            {
                Cryptography.Components.FirebirdCryptography fsaCryptography = new Cryptography.Components.FirebirdCryptography();
                CertificateInfo result = new CertificateInfo();
                CLS_CertificadoInfo item = new CLS_CertificadoInfo();
                string certificateData;
                string certificatePassword;
                string key;
                // Today's date with no time of day becomes the evaluation date, which the validity
                // check presumably compares against.
                DateTime? dteEvaluation = new DateTime?(DateTime.Today);

                key = CertificadoInfo.KeyFile;
                certificateData = CertificadoInfo.CetificateFile;
                certificatePassword = CertificadoInfo.Password;

                // A null path or password makes Trim throw, and the catch below turns that into a
                // plain Exception.
                if (CertificadoInfo.KeyFile.Trim() == string.Empty)
                {
                    throw new Exception("No Key inputed");
                }
                else if (CertificadoInfo.CetificateFile.Trim() == string.Empty)
                {
                    throw new Exception("No Certificate file.");
                }
                else if (CertificadoInfo.Password.Trim() == string.Empty)
                {
                    throw new Exception("No Password to unlock key file.");
                }

                result = fsaCryptography.ExtractAndEncryptPrivateKeyEx(key, certificatePassword, certificateData, new DateTime?(dteEvaluation.Value));

                // Only state 0 copies the component's results and reads both files from disk into
                // byte arrays.
                if (result != null && result.State == 0)
                {
                    item.SerialNumber = result.SerialNumber;
                    item.ValidFrom = result.ValidFrom;
                    item.ValidTo = result.ValidTo;
                    item.Data = result.Data;
                    item.Active = result.Active;
                    item.ResultKeyFile = result.ResultKeyFile;
                    item.PfxFile = result.PfxFile;
                    item.PfxPassword = certificatePassword;

                    item.KeyFile = CertificadoInfo.KeyFile;
                    item.CetificateFile = CertificadoInfo.CetificateFile;
                    item.Password = CertificadoInfo.Password;
                    // Reads the files from the trimmed paths, while the KeyFile and CetificateFile
                    // properties keep the paths as given.
                    item.CetificateFileBytes = PROCNASA.BusinessLayer.CLS_FileAccess.GetFileAsByteArray(CertificadoInfo.CetificateFile.Trim());
                    item.KeyFileBytes = PROCNASA.BusinessLayer.CLS_FileAccess.GetFileAsByteArray(CertificadoInfo.KeyFile.Trim());
                    item.PrivateKeyLength = result.PrivateKeyLength;
                }

                // States 1 to 8 each throw with their own message, so a partly filled item never
                // reaches the caller for those states.
                switch (result.State)
                {
                    case 1:
                        throw new Exception("Invalid certificate, it's from a provider other than Servicio de Administracion Tributaria.");
                    case 2:
                        throw new Exception("Problem reading the key file.");
                    case 3:
                        throw new Exception("KeyFileKey pair doesn't match.");
                    case 4:
                        throw new Exception("Key file does not correspond to the certificate.");
                    case 5:
                        throw new Exception("Wrong Certificate.");
                    case 6:
                        throw new Exception("Wrong key file.");
                    case 7:
                        throw new Exception("Wrong Authority entity number.");
                    case 8:
                        throw new Exception("Invalid date range.");
                    // State 0 returns the filled item; any state outside 0 to 8, for example 9,
                    // returns a new item with no properties set.
                    default:
                        return item;
                }

            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }


    }
}
