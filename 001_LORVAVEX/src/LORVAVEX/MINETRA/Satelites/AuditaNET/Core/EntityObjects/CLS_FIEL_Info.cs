/*
 * Holds a certificate and private-key pair with its password and RFC, and caches both as files in
 * a per-project temp folder. It can also bundle the pair into a password-protected PKCS#12 blob
 * held by the nested PFX class. File names come only from the RFC and an eFileType value, so
 * SaveToDisk, ReadFromDisk and DeleteFromDisk reach the same files only while RFC stays unchanged
 * between calls. CerFilePath and KeyFilePath are set only after a save or read fully succeeds, and
 * are cleared on failure, deletion or disposal. PFX repeats the same save, read and delete pattern
 * for a single file in the same folder.
 */
using static LORVAVEX.PROCNASA.GLOBAL;
using Org.BouncyCastle.Crypto;
using Org.BouncyCastle.Pkcs;
using Org.BouncyCastle.Security;
using Org.BouncyCastle.X509;
using System;
using System.IO;
using System.Security.Cryptography.X509Certificates;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    public class CLS_FIEL_Info : IDisposable
    {
        /// <summary>
        /// Null until RFC is first set; the setter stores it trimmed and upper-cased, or empty for
        /// blank input.
        /// </summary>
        private string _rfc;
        private byte[] _dataCer;
        private byte[] _dataKey;
        private string _password;

        /// <summary>
        /// Changed only through SetCerFilePath: null before any save or read, the written path
        /// after success, and empty after a failed save, a delete or disposal.
        /// </summary>
        private string _CerFilePath;
        /// <summary>
        /// Follows the same rules as _CerFilePath, for the key file.
        /// </summary>
        private string _KeyFilePath;

        /// <summary>
        /// Lets Dispose(bool) run its cleanup once; later calls do nothing.
        /// </summary>
        private bool _disposedValue;

        /// <summary>
        /// Each member's integer value becomes a file extension: the lowercased RFC, a dot, then
        /// the number, as in "abc.94" for CER. The values must stay distinct or two files for one
        /// RFC would share a path.
        /// </summary>
        public enum eFileType
        {
            CER = 94,
            KEY = 95,
            PFX = 96
        }


        public CLS_FIEL_Info() { }



        public byte[] DataCer
        {
            get
            {
                return this._dataCer;
            }

            set
            {
                this._dataCer = value;
            }
        }

        public byte[] DataKey
        {
            get
            {
                return this._dataKey;
            }

            set
            {
                this._dataKey = value;
            }
        }

        public string Password
        {
            get
            {
                return this._password;
            }

            set
            {
                this._password = value;
            }
        }

        /// <summary>
        /// Normalizes on both set and get: " abc " reads back as "ABC", and null or whitespace
        /// reads back as empty. The path builders then lowercase it again.
        /// </summary>
        public string RFC
        {
            get
            {
                if (!string.IsNullOrWhiteSpace(this._rfc))
                {
                    return this._rfc.Trim().ToUpper();
                }

                return string.Empty;
            }
            set
            {
                this._rfc = string.IsNullOrWhiteSpace(value) ? string.Empty : value.Trim().ToUpper();
            }
        }

        public string CerFilePath
        {
            get
            {
                return this._CerFilePath;
            }
        }

        /// <summary>
        /// Private, so the public path changes only as a result of the disk operations below.
        /// </summary>
        private void SetCerFilePath(string value)
        {
            _CerFilePath = value;
        }

        public string KeyFilePath
        {
            get
            {
                return this._KeyFilePath;
            }
        }

        private void SetKeyFilePath(string value)
        {
            _KeyFilePath = value;
        }

        /// <summary>
        /// Builds the system temp folder plus LORVAVEX_SAT\ plus the configured ProjectCode plus
        /// _FIELS, and creates it on first use. Path.GetTempPath ends in a separator, which the
        /// format relies on. It is protected static so PFX can place its file in the same folder.
        /// </summary>
        protected static string GetTempPath()
        {
            string oPathTemp = string.Format(@"{0}LORVAVEX_SAT\{1}_FIELS", System.IO.Path.GetTempPath(), LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode);

            if (!Directory.Exists(oPathTemp))
            {
                Directory.CreateDirectory(oPathTemp);
            }

            return oPathTemp;
        }

        /// <summary>
        /// With RFC "ABC" this gives &lt;temp folder&gt;\abc.94; an empty RFC gives a file named
        /// just ".94".
        /// </summary>
        private string GetPathCertificado()
        {
            return Path.Combine(
                GetTempPath(),
                string.Format("{0}.{1}", RFC.Trim().ToLower(), (int)eFileType.CER));
        }

        /// <summary>
        /// Same scheme as GetPathCertificado but with the KEY value, so both files share one base
        /// name.
        /// </summary>
        private string GetPathKey()
        {
            return Path.Combine(
                GetTempPath(),
                string.Format("{0}.{1}", RFC.Trim().ToLower(), (int)eFileType.KEY));
        }

        /// <summary>
        /// Writes DataCer and then DataKey, overwriting any existing files, and marks each as
        /// Temporary. The public paths are published only after both writes succeed. A null DataCer
        /// or DataKey makes Write throw and lands in the catch.
        /// </summary>
        public void SaveToDisk()
        {
            string oPathArchivoSAT_CER = string.Empty;
            string oPathArchivoSAT_KEY = string.Empty;

            try
            {

                oPathArchivoSAT_CER = GetPathCertificado();

                using (FileStream FileNew = new FileStream(oPathArchivoSAT_CER, FileMode.Create, FileAccess.Write))
                {
                    FileNew.Write(this.DataCer, 0, this.DataCer.Length);
                    FileNew.Flush();
                    FileNew.Close();
                }

                // Assigning Temporary replaces whatever attributes the new file had.
                FileInfo FileInformation_CER = new FileInfo(oPathArchivoSAT_CER);
                FileInformation_CER.Attributes = FileAttributes.Temporary;

                // The key path is computed only after the certificate is written. If the
                // certificate write fails, this path stays empty and the catch leaves any older
                // key file alone.
                oPathArchivoSAT_KEY = GetPathKey();

                using (FileStream FileNew = new FileStream(oPathArchivoSAT_KEY, FileMode.Create, FileAccess.Write))
                {

                    FileNew.Write(this.DataKey, 0, this.DataKey.Length);
                    FileNew.Flush();
                    FileNew.Close();
                }

                FileInfo FileInformation_KEY = new FileInfo(oPathArchivoSAT_KEY);
                FileInformation_KEY.Attributes = FileAttributes.Temporary;

                SetCerFilePath(oPathArchivoSAT_CER);
                SetKeyFilePath(oPathArchivoSAT_KEY);
            }
            catch (Exception eException)
            {
                // Removes whatever was already written. Each delete has its own try, so a failure
                // on one neither skips the other nor replaces the original error.
                if (!string.IsNullOrWhiteSpace(oPathArchivoSAT_CER))
                {
                    try
                    {
                        File.Delete(oPathArchivoSAT_CER);
                    }
                    catch { }
                }

                if (!string.IsNullOrWhiteSpace(oPathArchivoSAT_KEY))
                {
                    try
                    {
                        File.Delete(oPathArchivoSAT_KEY);
                    }
                    catch { }
                }

                SetCerFilePath(string.Empty);
                SetKeyFilePath(string.Empty);

                // The caller gets a plain Exception whose message ends with the original message.
                throw new Exception("Ocurrió un error al guardar los Archivos del SAT en disco duro. " + eException.Message);
            }
        }

        /// <summary>
        /// Loads both files from the RFC-derived paths into DataCer and DataKey and returns true.
        /// Any failure, such as a missing file, returns false. On failure both byte arrays are set
        /// to null even if the certificate had already loaded, and CerFilePath and KeyFilePath keep
        /// their previous values.
        /// </summary>
        public bool ReadFromDisk()
        {
            try
            {
                string oPathArchivoSAT_CER = GetPathCertificado();
                int iLengthBuffer;


                using (FileStream FileArchivoSAT_CER = new FileStream(oPathArchivoSAT_CER, FileMode.Open, FileAccess.Read))
                {
                    iLengthBuffer = (int)FileArchivoSAT_CER.Length;

                    byte[] DataArchivoSAT_CER = new byte[iLengthBuffer];
                    iLengthBuffer = FileArchivoSAT_CER.Read(DataArchivoSAT_CER, 0, iLengthBuffer);
                    FileArchivoSAT_CER.Close();

                    DataCer = DataArchivoSAT_CER;
                }

                string oPathArchivoSAT_KEY = GetPathKey();

                using (FileStream FileArchivoSAT_KEY = new FileStream(oPathArchivoSAT_KEY, FileMode.Open, FileAccess.Read))
                {
                    iLengthBuffer = (int)FileArchivoSAT_KEY.Length;

                    byte[] DataArchivoSAT_KEY = new byte[iLengthBuffer];
                    iLengthBuffer = FileArchivoSAT_KEY.Read(DataArchivoSAT_KEY, 0, iLengthBuffer);
                    FileArchivoSAT_KEY.Close();

                    DataKey = DataArchivoSAT_KEY;
                }

                SetCerFilePath(oPathArchivoSAT_CER);
                SetKeyFilePath(oPathArchivoSAT_KEY);

                return true;
            }
            catch
            {
                DataCer = null;
                DataKey = null;
                return false;
            }
        }

        /// <summary>
        /// Tries each delete on its own, swallows errors, then clears both public paths regardless.
        /// It rebuilds the paths from RFC instead of using CerFilePath, so it must run while RFC
        /// still matches the saved files.
        /// </summary>
        public void DeleteFromDisk()
        {
            try
            {
                string oPathArchivoSAT_CER = GetPathCertificado();

                if (!string.IsNullOrWhiteSpace(oPathArchivoSAT_CER))
                {
                    File.Delete(oPathArchivoSAT_CER);
                }
            }
            catch { }

            try
            {
                string oPathArchivoSAT_KEY = GetPathKey();

                if (!string.IsNullOrWhiteSpace(oPathArchivoSAT_KEY))
                {
                    File.Delete(oPathArchivoSAT_KEY);
                }
            }
            catch { }

            SetCerFilePath(string.Empty);
            SetKeyFilePath(string.Empty);
        }

        /// <summary>
        /// Returns null unless certificate bytes, key bytes and a non-blank Password are all
        /// present. It also returns null if any later step throws, for example on key data that
        /// cannot be decrypted. The same Password decrypts the key and protects the output, and the
        /// result carries that Password and this RFC.
        /// </summary>
        public PFX GetPfx()
        {
            try
            {
                if (DataCer == null || DataCer.Length == 0 || DataKey == null || DataKey.Length == 0 || string.IsNullOrWhiteSpace(this.Password))
                {
                    return null;
                }

                byte[] oData = null;

                //Cargar el certificado
                X509Certificate2 cert = new X509Certificate2(DataCer);

                // Cargar la llave pkc8
                var key = PrivateKeyFactory.DecryptKey(Password.ToCharArray(), new System.IO.MemoryStream(DataKey));

                //convert a BouncyCastle format
                Org.BouncyCastle.X509.X509Certificate bouncyCastleCert = new Org.BouncyCastle.X509.X509Certificate(DotNetUtilities.FromX509Certificate(cert).CertificateStructure);


                //create pkcs12 store for cert &key
                X509CertificateEntry[] chainEntry = new X509CertificateEntry[1];
                // The chain holds only this one certificate.
                chainEntry[0] = new X509CertificateEntry(bouncyCastleCert);
                Pkcs12Store store = new Pkcs12Store();
                // The key is stored under an empty alias together with that single-entry chain.
                store.SetKeyEntry("", new AsymmetricKeyEntry(key), chainEntry);


                using (MemoryStream ms = new MemoryStream())
                {
                    // The store is encrypted with the same Password. SecureRandom supplies the
                    // randomness used while saving, so the output bytes can differ between calls.
                    store.Save(ms, Password.ToCharArray(), new SecureRandom());

                    oData = ms.ToArray();
                }

                PFX oPFX = new PFX();

                // ConvertToDefiniteLength rewrites the encoded store using definite lengths and
                // needs the password to do so.
                oPFX.DataPfx = Pkcs12Utilities.ConvertToDefiniteLength(oData, Password.ToCharArray());
                oPFX.Password = Password;
                oPFX.RFC = RFC;

                return oPFX;
            }
            catch { return null; }
        }

        /// <summary>
        /// Deletes the cached files first, because DeleteFromDisk derives their paths from RFC, and
        /// only then clears RFC, the data, the paths and the password. The flag makes repeat calls
        /// do nothing.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!_disposedValue)
            {
                DeleteFromDisk();

                this.DataCer = null;
                this.DataKey = null;
                this.SetCerFilePath(string.Empty);
                this.SetKeyFilePath(string.Empty);
                this.RFC = string.Empty;
                this.Password = string.Empty;

                _disposedValue = true;
            }
        }

        /// <summary>
        /// Holds the PKCS#12 bytes built by GetPfx along with its password and RFC. It mirrors the
        /// outer class's disk caching for one file named with the PFX value in the shared temp
        /// folder.
        /// </summary>
        public class PFX : IDisposable
        {
            private string _rfc;
            private byte[] _dataPfx;
            private string _password;

            private string _PfxFilePath;

            private bool _disposedValue;

            public PFX() { }

            public byte[] DataPfx
            {
                get
                {
                    return this._dataPfx;
                }

                set
                {
                    this._dataPfx = value;
                }
            }

            public string Password
            {
                get
                {
                    return this._password;
                }

                set
                {
                    this._password = value;
                }
            }

            public string RFC
            {
                get
                {
                    if (!string.IsNullOrWhiteSpace(this._rfc))
                    {
                        return this._rfc.Trim().ToUpper();
                    }

                    return string.Empty;
                }
                set
                {
                    this._rfc = string.IsNullOrWhiteSpace(value) ? string.Empty : value.Trim().ToUpper();
                }
            }

            public string PfxFilePath
            {
                get
                {
                    return this._PfxFilePath;
                }
            }

            private void SetPfxFilePath(string value)
            {
                _PfxFilePath = value;
            }

            /// <summary>
            /// With RFC "ABC" this gives &lt;temp folder&gt;\abc.96, beside the .94 and .95 files
            /// of the outer class.
            /// </summary>
            private string GetPathPfx()
            {
                return Path.Combine(
                    CLS_FIEL_Info.GetTempPath(), 
                    string.Format("{0}.{1}", RFC.Trim().ToLower(), (int)eFileType.PFX));
            }

            /// <summary>
            /// Overwrites the file and marks it Temporary. On any failure, including a null
            /// DataPfx, it deletes the partial file, clears PfxFilePath and throws a new Exception
            /// carrying the original message.
            /// </summary>
            public void SaveToDisk()
            {
                string oPath = string.Empty;

                try
                {
                    oPath = GetPathPfx();

                    using (FileStream FileNew = new FileStream(oPath, FileMode.Create, FileAccess.Write))
                    {

                        FileNew.Write(this.DataPfx, 0, this.DataPfx.Length);
                        FileNew.Flush();
                        FileNew.Close();
                    }

                    FileInfo FileInformation = new FileInfo(oPath);
                    FileInformation.Attributes = FileAttributes.Temporary;

                    SetPfxFilePath(oPath);
                }
                catch (Exception eException)
                {
                    if (!string.IsNullOrWhiteSpace(oPath))
                    {
                        try
                        {
                            File.Delete(oPath);
                        }
                        catch { }
                    }

                    SetPfxFilePath(string.Empty);

                    throw new Exception("Ocurrió un error al guardar el Archivo del SAT en disco duro. " + eException.Message);
                }
            }

            /// <summary>
            /// Fills DataPfx from the RFC-derived file and returns true. On failure it returns
            /// false, sets DataPfx to null and leaves PfxFilePath unchanged.
            /// </summary>
            public bool ReadFromDisk()
            {
                try
                {
                    string oPath = GetPathPfx();
                    int iLengthBuffer;

                    using (FileStream FileArchivo = new FileStream(oPath, FileMode.Open, FileAccess.Read))
                    {
                        iLengthBuffer = (int)FileArchivo.Length;

                        byte[] DataArchivo = new byte[iLengthBuffer];
                        iLengthBuffer = FileArchivo.Read(DataArchivo, 0, iLengthBuffer);
                        FileArchivo.Close();

                        DataPfx = DataArchivo;
                    }

                    SetPfxFilePath(oPath);

                    return true;
                }
                catch
                {
                    DataPfx = null;
                    return false;
                }
            }

            public void DeleteFromDisk()
            {
                try
                {
                    string oPath = GetPathPfx();

                    if (!string.IsNullOrWhiteSpace(oPath))
                    {
                        File.Delete(oPath);
                    }
                }
                catch { }

                SetPfxFilePath(string.Empty);
            }

            /// <summary>
            /// Deletes the file before clearing RFC, because the path is built from RFC; the
            /// cleanup runs only once.
            /// </summary>
            protected virtual void Dispose(bool disposing)
            {
                if (!_disposedValue)
                {
                    DeleteFromDisk();

                    this.DataPfx = null;
                    this.SetPfxFilePath(string.Empty);
                    this.RFC = string.Empty;
                    this.Password = string.Empty;
                    _disposedValue = true;
                }
            }

            #region "  IDisposable Support  "
            public void Dispose()
            {
                Dispose(true);
                GC.SuppressFinalize(this);
            }
            #endregion

        }

        #region "  IDisposable Support  "
        /// <summary>
        /// Disposing, for example through a using block, is what removes the cached certificate and
        /// key files from the temp folder.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
        #endregion
    }
}
