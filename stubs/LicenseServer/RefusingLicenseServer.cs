// Stand-in for the licence server that ST.Common.LicenseManager calls (registration state, usage
// logs, versions, limit override requests). It listens on this machine only and refuses every
// request: HTTP 403 with {"result":"NG","message":...}. Run: mono LicenseServer.exe [prefix].
using System;
using System.Net;
using System.Text;
using System.Threading;

namespace LicenseServer
{
    public class RefusingLicenseServer : IDisposable
    {
        public const string DefaultPrefix = "http://localhost:18639/";
        public const string RefusalMessage = "The licence server refused the request.";

        private readonly HttpListener _listener = new HttpListener();
        private readonly Thread _thread;

        public RefusingLicenseServer(string prefix = DefaultPrefix)
        {
            _listener.Prefixes.Add(prefix);
            _listener.Start();
            _thread = new Thread(Serve) { IsBackground = true };
            _thread.Start();
        }

        /// <summary>
        /// Number of requests answered so far.
        /// </summary>
        public int RequestCount { get; private set; }

        /// <summary>
        /// The body of the last request answered.
        /// </summary>
        public string LastRequestBody { get; private set; } = "";

        private void Serve()
        {
            while (_listener.IsListening)
            {
                HttpListenerContext context;
                try
                {
                    context = _listener.GetContext();
                }
                catch (HttpListenerException)
                {
                    return;
                }
                catch (ObjectDisposedException)
                {
                    return;
                }
                using (var reader = new System.IO.StreamReader(context.Request.InputStream, Encoding.UTF8))
                {
                    LastRequestBody = reader.ReadToEnd();
                }
                RequestCount++;
                byte[] body = Encoding.UTF8.GetBytes("{\"result\":\"NG\",\"message\":\"" + RefusalMessage + "\"}");
                context.Response.StatusCode = 403;
                context.Response.ContentType = "application/json; charset=utf-8";
                context.Response.ContentLength64 = body.Length;
                context.Response.OutputStream.Write(body, 0, body.Length);
                context.Response.Close();
            }
        }

        public void Dispose()
        {
            _listener.Close();
        }

        public static void Main(string[] args)
        {
            using (new RefusingLicenseServer(args.Length > 0 ? args[0] : DefaultPrefix))
            {
                Console.WriteLine("Refusing licence server on " + (args.Length > 0 ? args[0] : DefaultPrefix));
                Thread.Sleep(Timeout.Infinite);
            }
        }
    }
}
