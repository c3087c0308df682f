/*
 * Talks to a remote bulk-download web service in three stages: it submits a request, verifies it,
 * and then downloads the request's packages as zip files. It does this through generated WCF proxy
 * clients, and it also has helpers that produce a PFX, get an access token and focus an existing
 * window. Each stage first calls GetOrCreatePFX, which writes the PFX to disk and stores its
 * password in a static property. The stage then opens that file again, both to get a token from
 * GetToken and to build the Signature block of its request. Results come back through the ref
 * CLS_SolicitudInfo argument and returned info objects, while most errors come back as strings,
 * null or appended text instead of exceptions.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.ServiceModel;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using System.ServiceModel.Channels;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.ReferenceData;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using System.Web;
using DevExpress.XtraEditors.Repository;
using System.Security;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
{
    /// <summary>
    /// Mixes static service helpers, which share the static PFX path and password, with instance
    /// members (MssgGral and CreateTagForm), so the static part needs no instance.
    /// </summary>
    public class CLS_SATWSProcess
    {
        private string _MensajeGral  =  String.Empty;
        /// <summary>
        /// Static, so one password is shared by every caller in the process; GetOrCreatePFX
        /// overwrites it on each service call.
        /// </summary>
        private static string _PasswordPfx  =  String.Empty;
        /// <summary>
        /// Reassigned from GetOrCreatePFX's return value at the start of each service method,
        /// before any token or signature is built from it.
        /// </summary>
        private static string _FileNamePfX = String.Empty;

        /// <summary>
        /// Win32 ShowWindow command that restores a minimized or maximized window to its normal
        /// size and position.
        /// </summary>
        private const int SW_RESTORE = 9;

        /// <summary>
        /// Takes the handle as an int so the value returned by FindWindow can be passed straight
        /// in.
        /// </summary>
        [DllImport("User32.dll")]
        private static extern IntPtr SetForegroundWindow(int hwnd);

        [DllImport("user32.dll")]
        private static extern bool ShowWindow(IntPtr hWnd, int nCmdShow);

        /// <summary>
        /// Returns 0 when no top-level window matches; CreateTagForm passes a null class name, so
        /// only the window title is compared.
        /// </summary>
        [DllImport("User32.dll")]
        private static extern int FindWindow(string className, string windowName);

        public string MssgGral
        {
            get
            {
                return _MensajeGral;
            }
            set
            {
                _MensajeGral = value;
            }

        }

        /// <summary>
        /// Must already hold the PFX password before GetToken or any Signature method runs, because
        /// they open the file with it; GetOrCreatePFX sets it.
        /// </summary>
        public static string PasswordPfx
        {
            get
            {
                return _PasswordPfx;
            }
            set
            {
                _PasswordPfx = value;
            }

        }

        public static string FileNamePfX
        {
            get
            {
                return _FileNamePfX;
            }
            set
            {
                _FileNamePfX = value;
            }

        }

        /// <summary>
        /// Submits a new download request and, on success, writes the service's IdSolicitud,
        /// CodEstatus and Mensaje back into SolicitudInfo. It returns an empty string on success or
        /// an error text on any failure, and never throws. Tipo defaults to CFDI.
        /// </summary>
        public static string SendRequestWSSAT(ref CLS_SolicitudInfo SolicitudInfo, global::AuditaNET.Requester.TipoDescargaMasivaTerceros Tipo = global::AuditaNET.Requester.TipoDescargaMasivaTerceros.CFDI)
        {
            global::AuditaNET.Requester.RespuestaSolicitudDescMasTercero Response;
            global::AuditaNET.Requester.SolicitaDescargaServiceClient Client;

            // GetOrCreatePFX has to run before GetToken and SignatureRequester, since it sets
            // PasswordPfx and returns the path both of them open.
            try
            {
                //Get or create PFX file for requester
                FileNamePfX = GetOrCreatePFX();

                //To Request.
                var objToken = GetToken(FileNamePfX, PasswordPfx);

                // The date range and RFC fields are copied from SolicitudInfo as given; no
                // validation happens here, so bad values surface only as a service error or
                // exception.
                var objInfo = new global::AuditaNET.Requester.SolicitudDescargaMasivaTercero()
                {
                    RfcSolicitante = SolicitudInfo.RFCSolicitante,
                    RfcEmisor = SolicitudInfo.RFCEmisor,
                    RfcReceptor = SolicitudInfo.RFCReceptor,
                    FechaInicial = SolicitudInfo.FechaInicial,
                    FechaFinal = SolicitudInfo.FechaFinal,
                    TipoSolicitud = Tipo,
                    Signature = SignatureRequester(FileNamePfX, PasswordPfx)
                };

                // Reset so the null check below also covers a call that never assigns a response.
                Response = null;

                Client = new global::AuditaNET.Requester.SolicitaDescargaServiceClient();
                // The scope makes the HTTP property below apply to calls on this channel only
                // while it is open, so SolicitaDescarga has to be called inside it.
                using (var scope = new OperationContextScope(Client.InnerChannel))
                {
                    var httpRequestProperty = new HttpRequestMessageProperty();
                    // Only this method URL-decodes the token before wrapping it; the verify and
                    // download methods insert it as returned. A token abc gives the header value
                    // WRAP access_token="abc".
                    httpRequestProperty.Headers["Authorization"] = "WRAP access_token=\"" + HttpUtility.UrlDecode(objToken) + "\"";
                    OperationContext.Current.OutgoingMessageProperties[HttpRequestMessageProperty.Name] = httpRequestProperty;

                    Response = Client.SolicitaDescarga(objInfo);
                }

                // Thrown here so the catch below turns a null response into the same error-string
                // path as any other failure.
                if (Response == null)
                {
                    throw new Exception("Error en la solicitud, la respuesta es nula");
                }
                else
                {
                    //Feed
                    SolicitudInfo.IdSolicitud = Response.IdSolicitud;
                    SolicitudInfo.CodEstatus = Response.CodEstatus;
                    SolicitudInfo.Mensaje = Response.Mensaje;
                }

                // An empty string signals success; callers check for non-empty text to detect
                // failure.
                return string.Empty;

            }//Try - General.
            catch (Exception ex)
            {
                // Reached by failures in PFX creation, token retrieval, certificate loading or the
                // service call. SolicitudInfo keeps its earlier values, because its fields are
                // only written after a non-null response.
                return string.Format("Error al solicitar:{0}", ex.Message);
            }//Catch - General.

        }//SendRequestWSSAT

        #region Request methods.

        /// <summary>
        /// Builds the Signature block for the request call from the certificate in the PFX at path.
        /// SignatureVerifier and SignatureDownloader fill the same fields the same way, using their
        /// own proxy namespaces' types.
        /// </summary>
        public static global::AuditaNET.Requester.SignatureType SignatureRequester(string path, string password)
        {
            // Opens the PFX file on every call; a missing file or wrong password makes the
            // constructor throw, and the caller's catch handles it.
            var certificate = new X509Certificate2(path, password, X509KeyStorageFlags.DefaultKeySet);

            var result = new global::AuditaNET.Requester.SignatureType();

            result.SignedInfo = new global::AuditaNET.Requester.SignedInfoType();
            result.SignedInfo.CanonicalizationMethod = new global::AuditaNET.Requester.CanonicalizationMethodType();
            // All three Algorithm fields in this block get the same canonicalization URI.
            result.SignedInfo.CanonicalizationMethod.Algorithm = "http://www.w3.org/TR/2001/REC-xml-c14n-20010315";
            result.SignedInfo.SignatureMethod = new global::AuditaNET.Requester.SignatureMethodType();
            result.SignedInfo.SignatureMethod.Algorithm = "http://www.w3.org/TR/2001/REC-xml-c14n-20010315";

            // DigestValue receives GetCertHash, the hash of the certificate's encoded bytes,
            // rather than a digest computed over request content.
            result.SignedInfo.Reference = new global::AuditaNET.Requester.ReferenceType()
            {
                DigestMethod = new global::AuditaNET.Requester.DigestMethodType()
                {
                    Algorithm = "http://www.w3.org/TR/2001/REC-xml-c14n-20010315"
                },
                DigestValue = certificate.GetCertHash()
            };

            // SignatureValue is filled with the certificate's public key bytes.
            result.SignatureValue = certificate.GetPublicKey();

            // KeyInfo identifies the certificate by issuer name and serial number (a hex string
            // from GetSerialNumberString) and carries its raw DER bytes.
            result.KeyInfo = new global::AuditaNET.Requester.KeyInfoType()
            {
                X509Data = new global::AuditaNET.Requester.X509DataType()
                {
                    X509IssuerSerial = new global::AuditaNET.Requester.X509IssuerSerialType()
                    {
                        X509IssuerName = certificate.IssuerName.Name,
                        X509SerialNumber = certificate.GetSerialNumberString()
                    },
                    X509Certificate = certificate.RawData
                }
            };

            return result;
        }

        #endregion Request methods.

        #region Methods to Verify request throguh WS SAT

        /// <summary>
        /// Asks the service for the status of an existing request, using SolicitudInfo.IdSolicitud,
        /// which a successful SendRequestWSSAT has set. It returns the status together with the
        /// package ids, and also updates the status fields in SolicitudInfo. Any failure returns
        /// null.
        /// </summary>
        public static CLS_VerificacionInfo VerifyRequestWSSAT(ref CLS_SolicitudInfo SolicitudInfo)
        {
            try
            {
                //Get or create PFX file for requester
                FileNamePfX = GetOrCreatePFX();

                //To Request.
                var objToken = GetToken(FileNamePfX, PasswordPfx);

                // Needs only the request id and requester RFC; the date range and counterpart RFCs
                // of the original request are not sent.
                var objInfo = new global::AuditaNET.Verifier.VerificaSolicitudDescargaMasivaTercero
                {
                    IdSolicitud = SolicitudInfo.IdSolicitud,
                    RfcSolicitante = SolicitudInfo.RFCSolicitante,
                    Signature = SignatureVerifier(FileNamePfX, PasswordPfx)
                };

                global::AuditaNET.Verifier.RespuestaVerificaSolicitudDescMasTercero Response;

                global::AuditaNET.Verifier.VerificaSolicitudDescargaServiceClient Client = new global::AuditaNET.Verifier.VerificaSolicitudDescargaServiceClient();

                using (var scope = new OperationContextScope(Client.InnerChannel))
                {
                    var httpRequestProperty = new HttpRequestMessageProperty();
                    // The token goes in exactly as GetToken returned it, with no URL-decoding.
                    httpRequestProperty.Headers["Authorization"] = "WRAP access_token=\"" + objToken + "\"";
                    OperationContext.Current.OutgoingMessageProperties[HttpRequestMessageProperty.Name] = httpRequestProperty;
                    Response = Client.VerificaSolicitudDescarga(objInfo);
                }

                if (Response == null)
                {
                    throw new Exception("Error en la solicitud, la respuesta es nula");
                }

                // A response with no package ids leaves this list empty rather than null, so
                // Paquetes is never null on a returned object.
                List<CLS_PaqueteInfo> oPaquetes = new List<CLS_PaqueteInfo>();
                if (Response.IdsPaquetes != null)
                {
                    foreach (var value in Response.IdsPaquetes)
                    {
                        oPaquetes.Add(new CLS_PaqueteInfo() { IdPaquete = value });
                    }
                }

                CLS_VerificacionInfo oVerificacionInfo;

                // The numeric state is cast to the Verifier enum only to get its name text. The
                // raw number is kept separately in EstatusAuditaNET, and ids A and B become
                // IdsPaquete "A,B".
                oVerificacionInfo = new CLS_VerificacionInfo()
                {
                    EstadoSolicitud = ((global::AuditaNET.Verifier.EnumEstadoSolicitud)Response.EstadoSolicitud).ToString(),
                    CodigoEstadoSolicitud = Response.CodigoEstadoSolicitud,
                    CodEstatus = Response.CodEstatus,
                    Mensaje = Response.Mensaje,
                    NumeroCFDIs = Response.NumeroCFDIs,
                    RFCSolicitante = SolicitudInfo.RFCSolicitante,
                    IdSolicitud = SolicitudInfo.IdSolicitud,
                    IdsPaquete = Response.IdsPaquetes != null ? string.Join(",", Response.IdsPaquetes) : string.Empty,
                    Paquetes = oPaquetes,
                    EstatusAuditaNET = Response.EstadoSolicitud,
                };

                // The same raw number is reinterpreted as CLS_SolicitudInfo.Estatus. Enum.GetName
                // returns null if that value is not defined there, which leaves
                // DescEstatusAuditaNET null.
                SolicitudInfo.EstatusAuditaNET = (CLS_SolicitudInfo.Estatus)oVerificacionInfo.EstatusAuditaNET;
                SolicitudInfo.DescEstatusAuditaNET = Enum.GetName(typeof(CLS_SolicitudInfo.Estatus), (CLS_SolicitudInfo.Estatus)SolicitudInfo.EstatusAuditaNET);

                return oVerificacionInfo;

            }//Try - General.
            catch (Exception Exc)
            {
                // Every exception, including the null-response one, collapses to null;
                // SolicitudInfo is only changed when execution reaches the two lines above.
                return null;
            }//Catch - General.

        }

        /// <summary>
        /// Same construction as SignatureRequester, filled with Verifier proxy types for the
        /// verification call.
        /// </summary>
        public static global::AuditaNET.Verifier.SignatureType SignatureVerifier(string path, string password)
        {
            var certificate = new X509Certificate2(path, password, X509KeyStorageFlags.DefaultKeySet);

            var result = new global::AuditaNET.Verifier.SignatureType();

            result.SignedInfo = new global::AuditaNET.Verifier.SignedInfoType();
            result.SignedInfo.CanonicalizationMethod = new global::AuditaNET.Verifier.CanonicalizationMethodType();
            result.SignedInfo.CanonicalizationMethod.Algorithm = "http://www.w3.org/TR/2001/REC-xml-c14n-20010315";
            result.SignedInfo.SignatureMethod = new global::AuditaNET.Verifier.SignatureMethodType();
            result.SignedInfo.SignatureMethod.Algorithm = "http://www.w3.org/TR/2001/REC-xml-c14n-20010315";

            result.SignedInfo.Reference = new global::AuditaNET.Verifier.ReferenceType()
            {
                DigestMethod = new global::AuditaNET.Verifier.DigestMethodType()
                {
                    Algorithm = "http://www.w3.org/TR/2001/REC-xml-c14n-20010315"
                },
                DigestValue = certificate.GetCertHash()
            };

            result.SignatureValue = certificate.GetPublicKey();

            result.KeyInfo = new global::AuditaNET.Verifier.KeyInfoType()
            {
                X509Data = new global::AuditaNET.Verifier.X509DataType()
                {
                    X509IssuerSerial = new global::AuditaNET.Verifier.X509IssuerSerialType()
                    {
                        X509IssuerName = certificate.IssuerName.Name,
                        X509SerialNumber = certificate.GetSerialNumberString()
                    },
                    X509Certificate = certificate.RawData
                }
            };

            return result;
        }

        #endregion Methods to Verify request throguh WS SAT

        #region Methods to Download files throguh WS SAT

        /// <summary>
        /// Downloads every package of a verification that was saved earlier into
        /// PathDownload\IdSolicitud as &lt;IdPaquete&gt;.zip. It returns one CLS_DescargaInfo per
        /// package that succeeded and appends the text of every failure to ErrorMssgOutput. It
        /// never throws.
        /// </summary>
        public static List<CLS_DescargaInfo> DownloadFromSWSAT(ref CLS_SolicitudInfo SolicitudInfo, string PathDownload, ref string ErrorMssgOutput)
        {
            // Created before the try so the caller always gets a list, which is empty when a
            // general check fails.
            List<CLS_DescargaInfo> oDescargaInfo = new List<CLS_DescargaInfo>();

            try
            {
                CLS_Verificacion_BAL oVerificacion_BAL = new CLS_Verificacion_BAL();
                // Loads the saved verification by request id through a text filter; single quotes
                // are doubled so that id ab'c becomes the literal 'ab''c', and a null id becomes
                // ''.
                CLS_VerificacionInfo oVerificacionInfo = oVerificacion_BAL.GetEntityObjectByFilter(string.Format("{0} = '{1}'", LORVAVEX.MINETRA.Satelites.AuditaNET.Core.ReferenceData.ENUM_Constantes.COL_NAME_IDSOLICITUD, (SolicitudInfo.IdSolicitud ?? string.Empty).Replace("'", "''")));

                // Each of these three checks throws into the general catch, so a missing
                // verification or an empty package list returns an empty list with the message
                // appended.
                if (oVerificacionInfo == null)
                {
                    throw new Exception("La verificación no puede ser nula, no se puede proceder a descargar.");
                }

                if (oVerificacionInfo.Paquetes == null)
                {
                    throw new Exception("No existe ningún paquete, no se puede proceder a descargar.");
                }

                if (oVerificacionInfo.Paquetes.Count == 0)
                {
                    throw new Exception("No existe ningún paquete, no se puede proceder a descargar.");
                }

                //Get or create PFX file for requester
                FileNamePfX = GetOrCreatePFX();

                // Path.Combine throws on a null IdSolicitud; the general catch records that like
                // any other failure.
                string oPathPackage = Path.Combine(PathDownload, SolicitudInfo.IdSolicitud);
                if (Directory.Exists(oPathPackage) == false)
                {
                    Directory.CreateDirectory(oPathPackage);
                }

                global::AuditaNET.Downloader.RespuestaDescargaMasivaTerceros Response;
                // One client serves every package in the loop; each call gets its own header
                // scope.
                global::AuditaNET.Downloader.DescargaMasivaTercerosServiceClient Client = new global::AuditaNET.Downloader.DescargaMasivaTercerosServiceClient();

                // Each package has its own try, so one failing package is recorded and the loop
                // goes on with the next.
                foreach (var value in oVerificacionInfo.Paquetes)
                {//Foreach - For each package.
                    try
                    {

                        // A new token is requested for every package, and the PFX is reopened for
                        // the token and again for the signature.
                        var objToken = GetToken(FileNamePfX, PasswordPfx);

                        var objInfo = new global::AuditaNET.Downloader.PeticionDescargaMasivaTerceros
                        {
                            IdPaquete = value.IdPaquete,
                            RfcSolicitante = SolicitudInfo.RFCSolicitante,
                            Signature = SignatureDownloader(FileNamePfX, PasswordPfx)
                        };

                        using (var scope = new OperationContextScope(Client.InnerChannel))
                        {
                            var httpRequestProperty = new HttpRequestMessageProperty();
                            httpRequestProperty.Headers["Authorization"] = "WRAP access_token=\"" + objToken + "\"";
                            OperationContext.Current.OutgoingMessageProperties[HttpRequestMessageProperty.Name] = httpRequestProperty;

                            System.IO.Stream oStream;
                            // The zip content comes back through the out stream, separately from
                            // the status response.
                            Response = Client.Descargar(objInfo, out oStream);

                            if (Response == null)
                            {//Validate response.
                                throw new Exception(String.Format("El paquete {0} generó un error con respuesta nula." + Environment.NewLine, objInfo.IdPaquete));
                            }

                            if (oStream == null)
                            {//Validate if file is valid.
                                throw new Exception(String.Format("El paquete {0} generó un error con archivo de paquete nulo." + Environment.NewLine, objInfo.IdPaquete));
                            }
                            else
                            {
                                // Any status code other than "5000" counts as a failed package;
                                // nothing is written for it.
                                if (Response.CodEstatus != "5000")
                                {//Validate end code status to confirm if the package is valid to be downloaded.
                                    throw new Exception(String.Format("El paquete {0} generó un error: {1} - {2}." + Environment.NewLine, new object[] { objInfo.IdPaquete, Response.CodEstatus, Response.Mensaje }));
                                }

                                string oZipFileName = String.Format("{0}.zip", objInfo.IdPaquete);
                                // Built with a literal backslash separator instead of
                                // Path.Combine.
                                string oZipFilePackage = String.Format(@"{0}\{1}", oPathPackage, oZipFileName);

                                // File.Create overwrites an existing zip with the same package id,
                                // so downloading again replaces earlier files.
                                FileStream filezip = System.IO.File.Create(oZipFilePackage);
                                oStream.CopyTo(filezip);
                                filezip.Close();

                                // Added only after the file is fully copied and closed, so every
                                // entry points to a written zip.
                                oDescargaInfo.Add(new CLS_DescargaInfo() { CodEstatus = Response.CodEstatus, Mensaje = Response.Mensaje, IdPaquete = value.IdPaquete, IdSolicitud = SolicitudInfo.IdSolicitud, RFCSolicitante = SolicitudInfo.RFCSolicitante, NombreZip = oZipFileName, RutaZip = oZipFilePackage });
                            }
                        }

                        // Processes pending Windows messages between packages so a calling form
                        // stays responsive.
                        Application.DoEvents();

                    }//Try - Foreach - For each package.
                    catch (Exception exFe4)
                    {//Catch - Foreach - For each package.
                        // Per-package messages end with Environment.NewLine, so appended failures
                        // each start on a new line.
                        ErrorMssgOutput = ErrorMssgOutput + exFe4.Message;
                    }//Catch - Foreach - For each package.
                }//Foreach - For each package.

            }//Try - General.
            catch (Exception ex)
            {//Catch - error.
                // General failure messages carry no trailing newline, so they join straight onto
                // any text already in ErrorMssgOutput.
                ErrorMssgOutput = ErrorMssgOutput + ex.Message;
            }//Catch - error.

            return oDescargaInfo;

        }

        /// <summary>
        /// Downloads a single package, iPaquete, into the same folder layout as DownloadFromSWSAT.
        /// Unlike that method, it does not look up a saved verification first. Errors are appended
        /// to ErrorMssgOutput rather than thrown.
        /// </summary>
        public static CLS_DescargaInfo DownloadFromSWSATOneByOne(ref CLS_SolicitudInfo SolicitudInfo, string PathDownload, ref string ErrorMssgOutput, CLS_PaqueteInfo iPaquete)
        {
            // On any failure this default instance is returned unchanged, so callers get a
            // non-null object with no zip information set.
            CLS_DescargaInfo oDescargaInfo = new CLS_DescargaInfo();
            try
            {
                //Get or create PFX file for requester
                FileNamePfX = GetOrCreatePFX();

                string oPathPackage = Path.Combine(PathDownload, SolicitudInfo.IdSolicitud);
                if (Directory.Exists(oPathPackage) == false)
                {
                    Directory.CreateDirectory(oPathPackage);
                }

                global::AuditaNET.Downloader.RespuestaDescargaMasivaTerceros Response;
                global::AuditaNET.Downloader.DescargaMasivaTercerosServiceClient Client = new global::AuditaNET.Downloader.DescargaMasivaTercerosServiceClient();

                // The inner and outer catches both only append the message, so the result is the
                // same wherever the failure happens.
                try
                {
                    var objToken = GetToken(FileNamePfX, PasswordPfx);

                    var objInfo = new global::AuditaNET.Downloader.PeticionDescargaMasivaTerceros
                    {
                        IdPaquete = iPaquete.IdPaquete,
                        RfcSolicitante = SolicitudInfo.RFCSolicitante,
                        Signature = SignatureDownloader(FileNamePfX, PasswordPfx)
                    };

                    using (var scope = new OperationContextScope(Client.InnerChannel))
                    {
                        var httpRequestProperty = new HttpRequestMessageProperty();
                        httpRequestProperty.Headers["Authorization"] = "WRAP access_token=\"" + objToken + "\"";
                        OperationContext.Current.OutgoingMessageProperties[HttpRequestMessageProperty.Name] = httpRequestProperty;

                        System.IO.Stream oStream;
                        Response = Client.Descargar(objInfo, out oStream);

                        if (Response == null)
                        {//Validate response.
                            throw new Exception(String.Format("El paquete {0} generó un error con respuesta nula." + Environment.NewLine, objInfo.IdPaquete));
                        }

                        if (oStream == null)
                        {//Validate if file is valid.
                            throw new Exception(String.Format("El paquete {0} generó un error con archivo de paquete nulo." + Environment.NewLine, objInfo.IdPaquete));
                        }
                        else
                        {
                            if (Response.CodEstatus != "5000")
                            {//Validate end code status to confirm if the package is valid to be downloaded.
                                throw new Exception(String.Format("El paquete {0} generó un error: {1} - {2}." + Environment.NewLine, new object[] { objInfo.IdPaquete, Response.CodEstatus, Response.Mensaje }));
                            }

                            string oZipFileName = String.Format("{0}.zip", objInfo.IdPaquete);
                            string oZipFilePackage = String.Format(@"{0}\{1}", oPathPackage, oZipFileName);

                            FileStream filezip = System.IO.File.Create(oZipFilePackage);
                            oStream.CopyTo(filezip);
                            filezip.Close();

                            // Replaces the default instance only after the zip has been written
                            // and closed.
                            oDescargaInfo = new CLS_DescargaInfo() { CodEstatus = Response.CodEstatus, Mensaje = Response.Mensaje, IdPaquete = iPaquete.IdPaquete, IdSolicitud = SolicitudInfo.IdSolicitud, RFCSolicitante = SolicitudInfo.RFCSolicitante, NombreZip = oZipFileName, RutaZip = oZipFilePackage };
                        }
                    }

                    Application.DoEvents();
                }//Try - Package.
                catch (Exception exFe4)
                {//Catch - Package.
                    ErrorMssgOutput = ErrorMssgOutput + exFe4.Message;
                }//Catch - Package.


            }//Try - General.
            catch (Exception ex)
            {//Catch - error.
                ErrorMssgOutput = ErrorMssgOutput + ex.Message;
            }//Catch - error.

            return oDescargaInfo;

        }

        /// <summary>
        /// Same construction as SignatureRequester, filled with Downloader proxy types for the
        /// package download call.
        /// </summary>
        public static global::AuditaNET.Downloader.SignatureType SignatureDownloader(string path, string password)
        {
            var certificate = new X509Certificate2(path, password, X509KeyStorageFlags.DefaultKeySet);

            var result = new global::AuditaNET.Downloader.SignatureType();

            result.SignedInfo = new global::AuditaNET.Downloader.SignedInfoType();
            result.SignedInfo.CanonicalizationMethod = new global::AuditaNET.Downloader.CanonicalizationMethodType();
            result.SignedInfo.CanonicalizationMethod.Algorithm = "http://www.w3.org/TR/2001/REC-xml-c14n-20010315";
            result.SignedInfo.SignatureMethod = new global::AuditaNET.Downloader.SignatureMethodType();
            result.SignedInfo.SignatureMethod.Algorithm = "http://www.w3.org/TR/2001/REC-xml-c14n-20010315";

            result.SignedInfo.Reference = new global::AuditaNET.Downloader.ReferenceType()
            {
                DigestMethod = new global::AuditaNET.Downloader.DigestMethodType()
                {
                    Algorithm = "http://www.w3.org/TR/2001/REC-xml-c14n-20010315"
                },
                DigestValue = certificate.GetCertHash()
            };

            result.SignatureValue = certificate.GetPublicKey();

            result.KeyInfo = new global::AuditaNET.Downloader.KeyInfoType()
            {
                X509Data = new global::AuditaNET.Downloader.X509DataType()
                {
                    X509IssuerSerial = new global::AuditaNET.Downloader.X509IssuerSerialType()
                    {
                        X509IssuerName = certificate.IssuerName.Name,
                        X509SerialNumber = certificate.GetSerialNumberString()
                    },
                    X509Certificate = certificate.RawData
                }
            };

            return result;
        }

        #endregion Methods to Download files throguh WS SAT

        #region Methods for API Auditanet

        /// <summary>
        /// Authenticates with the PFX certificate as the TLS client certificate and returns the
        /// service's token string unchanged. Each caller puts it into a WRAP Authorization header.
        /// </summary>
        public static String GetToken(String FileName, String Pass)
        {

            global::AuditaNET.Authenticator.AutenticacionClient objAuditanetAuth = new global::AuditaNET.Authenticator.AutenticacionClient();
            // ServicePointManager is process-wide, so this callback replaces any earlier one for
            // every HTTPS connection in the process. It accepts a server certificate only when
            // there are no SSL policy errors.
            ServicePointManager.ServerCertificateValidationCallback = (sender, certificate, chain, sslPolicyErrors) =>
            {
                return sslPolicyErrors == System.Net.Security.SslPolicyErrors.None;
            };

            // Reopens the PFX from disk on each token request; it fails if GetOrCreatePFX has not
            // written the file or set the matching password.
            X509Certificate2 Certificado = new X509Certificate2(FileName, Pass, X509KeyStorageFlags.DefaultKeySet);
            objAuditanetAuth.ClientCredentials.ClientCertificate.Certificate = Certificado;
            var tokena = objAuditanetAuth.Autentica();

            return tokena;

        }


        #endregion Methods for API Auditanet




        #region "PFX management"   
        //Gets the PFX from the database and writes it to disk

        public static string GetOrCreatePFX()
        {
            // Fetches the PFX through CLS_FIEL_BAL, writes it to disk, stores its password in
            // PasswordPfx and returns the file path. Callers depend on both side effects, since
            // they open the file by path with that password.
            try
            {
                CLS_FIEL_BAL ofiel = new CLS_FIEL_BAL();
                CLS_FIEL_Info.PFX oPfx = ofiel.GetPfx();

                if (oPfx == null)
                {
                    throw new Exception("El archivo PFX es nulo o inválido o incompleto");
                }

                // Has to happen before the path is returned, because every later certificate load
                // opens the file on disk.
                oPfx.SaveToDisk();

                PasswordPfx = oPfx.Password;

                return oPfx.PfxFilePath;
            }
            catch (Exception ex)
            {
                // Any failure, including the null check above, is rethrown with only the message
                // kept under this prefix; the original exception and its stack trace are not
                // attached.
                throw new Exception(string.Format("Error al generar el PFX: {0}", ex.Message));
            }

        }


        /// <summary>
        /// Combines a certificate (DataCer) and an encrypted private key (DataKey) into PKCS#12
        /// bytes protected by keyPass. It returns null on any failure, such as a wrong keyPass or
        /// unreadable input.
        /// </summary>
        public static byte[] CerKey2Pfx(byte[] DataCer, byte[] DataKey, string keyPass)
        {
            try
            {
                byte[] oFinalData = null;

                var certificado = new X509Certificate2(DataCer);

                // Decrypts the encrypted private key with keyPass; the same password is later used
                // to protect the PKCS#12 output.
                var keyParameter = Org.BouncyCastle.Security.PrivateKeyFactory.DecryptKey(keyPass.ToCharArray(), new MemoryStream(DataKey));
                // Converts the .NET certificate into a BouncyCastle certificate so it can go into
                // the BouncyCastle store.
                var x509Cert = new Org.BouncyCastle.X509.X509Certificate(Org.BouncyCastle.Security.DotNetUtilities.FromX509Certificate(certificado).CertificateStructure);

                var certificateEntries = new[] { new Org.BouncyCastle.Pkcs.X509CertificateEntry(x509Cert) };

                var store = new Org.BouncyCastle.Pkcs.Pkcs12Store();
                // The key and its one-certificate chain go in under an empty alias, so the output
                // holds a single key entry.
                store.SetKeyEntry(String.Empty, new Org.BouncyCastle.Pkcs.AsymmetricKeyEntry(keyParameter), certificateEntries);

                using (var outputStream = new MemoryStream())
                {
                    store.Save(outputStream, keyPass.ToCharArray(), new Org.BouncyCastle.Security.SecureRandom());
                    oFinalData = outputStream.ToArray();
                }

                // Re-encodes the saved PKCS#12 bytes with definite-length encoding, checked with
                // the same password.
                return Org.BouncyCastle.Pkcs.Pkcs12Utilities.ConvertToDefiniteLength(oFinalData, keyPass.ToCharArray());
            }
            catch (Exception ex)
            {
                // The exception is dropped; callers see only null and must check for it.
                return null;                
            }


        }
        #endregion "PFX management"



        #region " Window methods "
        //Create the Tag of the form and bring an already open window to the front
        public string CreateTagForm(string _TextForm, string code)
        {
            // Builds the window title, for example "Contenedor_Ventas_7" for _TextForm "Ventas"
            // and code "7". If a window with that title already exists, the method brings it to
            // the front and returns an empty string; otherwise it returns the title as a tag for a
            // new form.
            string _TagF = string.Format("Contenedor_{0}_{1}", _TextForm, code);
            // The title search only runs when at least one process named VentanaSE exists; with
            // none, the tag is returned without searching.
            Process[] processList = Process.GetProcessesByName("VentanaSE");
            foreach (Process p in processList)
            {
                int windowHandle = 0;

                // FindWindow searches top-level windows by title only, so the loop's process p
                // plays no part in the search and each pass looks for the same title.
                windowHandle = FindWindow(null, _TagF);
                if (windowHandle != 0)
                {
                    try
                    {
                        // Bringing the window forward and restoring it are best effort; any
                        // exception is ignored and the empty result is still returned.
                        SetForegroundWindow(windowHandle);

                        ShowWindow((IntPtr)windowHandle, SW_RESTORE);
                    }
                    catch
                    {
                        //Do nothing
                    }

                    // An empty string tells the caller that an existing window was focused and no
                    // new form should be opened.
                    return string.Empty;
                }
            }
            return _TagF;
        }
        #endregion

    }
}
