using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects
{
    /// <summary>
    /// Certificado (e.firma) con su llave privada.
    /// </summary>
    public class CLS_CertificadoInfo
    {
        #region Propiedades
        public string SerialNumber { get; set; }
        public DateTime ValidFrom { get; set; }
        public DateTime ValidTo { get; set; }
        public string Data { get; set; }
        public bool Active { get; set; }
        public string ResultKeyFile { get; set; }
        public string PfxFile { get; set; }
        public string PfxPassword { get; set; }
        public string CetificateFile { get; set; }
        public string KeyFile { get; set; }
        public string Password { get; set; }
        public byte[] CetificateFileBytes { get; set; }
        public byte[] KeyFileBytes { get; set; }
        public int PrivateKeyLength { get; set; }
        #endregion
    }
}
