// Stand-in for the outside "Cryptography" library (Cryptography.Components.FirebirdCryptography,
// Cryptography.Entities.CertificateInfo) that CLS_FielTemporal_DAL uses to check an e.firma (.cer/.key pair).
// Written from its caller, over BouncyCastle: it reads the certificate and the password-protected private key,
// checks that they belong together, that the issuer is the SAT and that the date falls in the validity period,
// and writes the key (PEM, encrypted with the same password) and a PFX into the temporary folder.
// Compiled into the AuditaNET satellite (001) through a linked file.
using System;
using System.IO;
using System.Linq;
using System.Text;
using Org.BouncyCastle.Crypto;
using Org.BouncyCastle.Crypto.Parameters;
using Org.BouncyCastle.OpenSsl;
using Org.BouncyCastle.Pkcs;
using Org.BouncyCastle.Security;
using Org.BouncyCastle.X509;

namespace Cryptography.Entities
{
    /// <summary>Result of checking a certificate and its private key. State 0 = valid.</summary>
    public class CertificateInfo
    {
        public int State { get; set; }
        public string SerialNumber { get; set; }
        public DateTime ValidFrom { get; set; }
        public DateTime ValidTo { get; set; }
        public string Data { get; set; }
        public bool Active { get; set; }
        public string ResultKeyFile { get; set; }
        public string PfxFile { get; set; }
        public int PrivateKeyLength { get; set; }
    }
}

namespace Cryptography.Components
{
    using Cryptography.Entities;

    public class FirebirdCryptography
    {
        private const string SatIssuer = "Servicio de Administraci";

        /// <summary>
        /// Checks the key file (PKCS#8, encrypted with the password) against the certificate file (DER) on the given date.
        /// State: 1 issuer is not the SAT, 2 the key can't be read, 4 the key does not belong to the certificate,
        /// 5 the certificate can't be read, 8 the date is outside the validity period.
        /// </summary>
        public CertificateInfo ExtractAndEncryptPrivateKeyEx(string keyFile, string password, string certificateFile, DateTime? evaluationDate)
        {
            var result = new CertificateInfo();

            X509Certificate certificate;
            try
            {
                certificate = new X509CertificateParser().ReadCertificate(File.ReadAllBytes(certificateFile));
                if (certificate == null) throw new InvalidDataException();
            }
            catch (Exception)
            {
                result.State = 5;
                return result;
            }

            AsymmetricKeyParameter privateKey;
            try
            {
                privateKey = PrivateKeyFactory.DecryptKey(password.ToCharArray(), File.ReadAllBytes(keyFile));
            }
            catch (Exception)
            {
                result.State = 2;
                return result;
            }

            var publicKey = certificate.GetPublicKey() as RsaKeyParameters;
            var rsaKey = privateKey as RsaKeyParameters;
            if (publicKey == null || rsaKey == null || !publicKey.Modulus.Equals(rsaKey.Modulus))
            {
                result.State = 4;
                return result;
            }

            if (!certificate.IssuerDN.ToString().Contains(SatIssuer))
            {
                result.State = 1;
                return result;
            }

            DateTime date = evaluationDate ?? DateTime.Today;
            result.ValidFrom = certificate.NotBefore.ToLocalTime();
            result.ValidTo = certificate.NotAfter.ToLocalTime();
            if (date < result.ValidFrom.Date || date > result.ValidTo)
            {
                result.State = 8;
                return result;
            }

            // The SAT writes the certificate number as the ASCII digits of the serial number.
            byte[] serial = certificate.SerialNumber.ToByteArrayUnsigned();
            result.SerialNumber = serial.All(b => b >= '0' && b <= '9') ? Encoding.ASCII.GetString(serial) : certificate.SerialNumber.ToString(16);
            result.Data = Convert.ToBase64String(certificate.GetEncoded());
            result.Active = true;
            result.PrivateKeyLength = rsaKey.Modulus.BitLength;

            string name = Path.Combine(Path.GetTempPath(), Path.GetFileNameWithoutExtension(certificateFile) + "_" + result.SerialNumber);

            result.ResultKeyFile = name + ".pem";
            using (var writer = new StreamWriter(result.ResultKeyFile))
            {
                new PemWriter(writer).WriteObject(new Pkcs8Generator(privateKey, Pkcs8Generator.PbeSha1_3DES) { Password = password.ToCharArray() });
            }

            var store = new Pkcs12StoreBuilder().Build();
            var entry = new X509CertificateEntry(certificate);
            store.SetCertificateEntry(result.SerialNumber, entry);
            store.SetKeyEntry(result.SerialNumber, new AsymmetricKeyEntry(privateKey), new[] { entry });
            result.PfxFile = name + ".pfx";
            using (var stream = File.Create(result.PfxFile))
            {
                store.Save(stream, password.ToCharArray(), new SecureRandom());
            }

            return result;
        }
    }
}
