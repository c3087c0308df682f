// Host of the stand-in servers in stubs/Servers. It is no part of the product: each class here that
// implements IStandInService replaces one outside server on this machine, bound to 127.0.0.1 only.
// Usage: StandInServers.exe [ServiceClassName ...]   (no names: every service)
using System;
using System.Linq;
using System.Net;
using System.Security.Cryptography;
using System.Text;
using System.Threading;

namespace StandInServers
{
    public interface IStandInService
    {
        /// <summary>The HttpListener prefix, always on http://127.0.0.1:PORT/...</summary>
        string Prefix { get; }
        void Handle(HttpListenerContext context);
    }

    public static class Program
    {
        public static int Main(string[] args)
        {
            var services = typeof(Program).Assembly.GetTypes()
                .Where(t => typeof(IStandInService).IsAssignableFrom(t) && !t.IsInterface && !t.IsAbstract)
                .Where(t => args.Length == 0 || args.Contains(t.Name))
                .Select(t => (IStandInService)Activator.CreateInstance(t))
                .ToList();
            foreach (var service in services)
            {
                Listen(service, service.Prefix);
                Console.WriteLine("{0} listening on {1}", service.GetType().Name, service.Prefix);
            }
            Thread.Sleep(Timeout.Infinite);
            return 0;
        }

        /// <summary>Serves the service on the prefix from a background thread (the tests use other ports).</summary>
        public static HttpListener Listen(IStandInService service, string prefix)
        {
            var listener = new HttpListener();
            listener.Prefixes.Add(prefix);
            listener.Start();
            new Thread(() => Serve(listener, service)) { IsBackground = true }.Start();
            return listener;
        }

        private static void Serve(HttpListener listener, IStandInService service)
        {
            while (listener.IsListening)
            {
                var context = listener.GetContext();
                try { service.Handle(context); }
                catch (Exception ex)
                {
                    Console.Error.WriteLine("{0}: {1}", service.GetType().Name, ex.Message);
                    try { context.Response.StatusCode = 500; } catch { }
                }
                finally { try { context.Response.Close(); } catch { } }
            }
        }

        /// <summary>
        /// The services' encryption, the one PROCNASA's CLS_Encryption uses on the client: AES-256 (CBC, PKCS7) with the
        /// key and IV derived from the shared passphrase, as Base64.
        /// </summary>
        public static string Crypt(string value, bool encrypt)
        {
            if (string.IsNullOrEmpty(value)) return string.Empty;
            using (var key = new Rfc2898DeriveBytes("LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption", Encoding.ASCII.GetBytes("PROCNASA-Config99"), 1000))
            using (Aes aes = Aes.Create())
            {
                aes.KeySize = 256;
                aes.Key = key.GetBytes(32);
                aes.IV = key.GetBytes(16);
                byte[] bytes = encrypt ? Encoding.UTF8.GetBytes(value) : Convert.FromBase64String(value);
                using (ICryptoTransform transform = encrypt ? aes.CreateEncryptor() : aes.CreateDecryptor())
                {
                    byte[] result = transform.TransformFinalBlock(bytes, 0, bytes.Length);
                    return encrypt ? Convert.ToBase64String(result) : Encoding.UTF8.GetString(result);
                }
            }
        }
    }
}
