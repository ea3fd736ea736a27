// Stand-in for the vendor's licence, update and error-report web services (plain SOAP 1.1 over HTTP
// on this machine only; each answer is written in the XML namespaces the request used).
// - Licence services: ALWAYS refuse. GetRegistrationInfo answers a registration with no add-in
//   (Addin6 false); GetLicense/GetLicenseForSku answer a licence with no keys (no purchase or
//   expiration date).
// - Update service: GetLatest(application) answers the highest version among the installers
//   <data folder>/updates/<application>/<version>.msi (none: no update), with a download address
//   on this server, which serves the file.
// - Message proxy: PostErrorReport appends the report to <data folder>/error-reports.log.
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading.Tasks;
using System.Xml.Linq;

namespace LicenseServer
{
    public class VendorServer : IDisposable
    {
        private static readonly XNamespace Soap = "http://schemas.xmlsoap.org/soap/envelope/";
        private readonly HttpListener listener = new HttpListener();
        private readonly string prefix;
        private readonly string dataFolder;
        private readonly TextWriter log;

        public VendorServer(string prefix, string dataFolder, TextWriter log = null)
        {
            this.prefix = prefix.EndsWith("/") ? prefix : prefix + "/";
            this.dataFolder = dataFolder;
            this.log = log ?? TextWriter.Null;
            listener.Prefixes.Add(this.prefix);
        }

        public string ErrorReportLog
        {
            get { return Path.Combine(dataFolder, "error-reports.log"); }
        }

        public void Start()
        {
            Directory.CreateDirectory(dataFolder);
            listener.Start();
            Task.Run(async () =>
            {
                while (listener.IsListening)
                {
                    HttpListenerContext context;
                    try
                    {
                        context = await listener.GetContextAsync();
                    }
                    catch (Exception e) when (e is HttpListenerException || e is ObjectDisposedException || e is InvalidOperationException)
                    {
                        return;
                    }
                    try
                    {
                        Handle(context);
                    }
                    catch (Exception e)
                    {
                        log.WriteLine("error: {0}", e.Message);
                        Answer(context, 500, "text/plain", Encoding.UTF8.GetBytes(e.Message));
                    }
                }
            });
        }

        public void Dispose()
        {
            listener.Close();
        }

        private void Handle(HttpListenerContext context)
        {
            var request = context.Request;
            if (request.HttpMethod == "GET")
            {
                var parts = request.Url.AbsolutePath.Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries);
                var file = parts.Length == 3 && parts[0] == "updates" ? Path.Combine(dataFolder, "updates", Path.GetFileName(parts[1]), Path.GetFileName(parts[2])) : null;
                if (file == null || !File.Exists(file))
                    Answer(context, 404, "text/plain", new byte[0]);
                else
                    Answer(context, 200, "application/octet-stream", File.ReadAllBytes(file));
                return;
            }

            var operation = XDocument.Load(request.InputStream).Root.Element(Soap + "Body").Elements().First();
            XNamespace ns = operation.Elements().Select(e => e.Name.Namespace).FirstOrDefault() ?? operation.Name.Namespace;
            Func<string, XElement> field = name => operation.Element(ns + name);
            var response = new XElement(operation.Name.Namespace + (operation.Name.LocalName + "Response"));
            var result = new XElement(ns + (operation.Name.LocalName + "Result"));
            switch (operation.Name.LocalName)
            {
                case "GetRegistrationInfo":
                    result.Add(new XElement(ns + "Addin6", false));
                    response.Add(result);
                    log.WriteLine("GetRegistrationInfo: refused (no add-in registered).");
                    break;
                case "GetLicense":
                case "GetLicenseForSku":
                    result.Add(new XElement(ns + "Keys"), new XElement(ns + "Values"));
                    response.Add(result);
                    log.WriteLine("{0} for '{1}': refused (no licence).", operation.Name.LocalName, (string)field("name"));
                    break;
                case "GetLatest":
                    var latest = LatestUpdate((string)field("application"));
                    if (latest != null)
                    {
                        result.Add(new XElement(ns + "Version", latest.Item1), new XElement(ns + "DownloadUrl", latest.Item2));
                        response.Add(result);
                    }
                    log.WriteLine("GetLatest '{0}': {1}.", (string)field("application"), latest == null ? "no update" : latest.Item1);
                    break;
                case "PostErrorReport":
                    File.AppendAllText(ErrorReportLog, string.Format("{0} {1} {2} {3} {4} {5}: {6}: {7}{8}{9}{8}", (string)field("date"),
                        (string)field("company"), (string)field("workstation"), (string)field("user"), (string)field("assembly"),
                        (string)field("version"), (string)field("type"), (string)field("description"), Environment.NewLine, (string)field("stack")));
                    log.WriteLine("PostErrorReport from '{0}': {1}: {2}", (string)field("company"), (string)field("type"), (string)field("description"));
                    break;
                default:
                    throw new NotSupportedException("Unknown operation " + operation.Name.LocalName);
            }
            var envelope = new XElement(Soap + "Envelope", new XAttribute(XNamespace.Xmlns + "s", Soap), new XElement(Soap + "Body", response));
            Answer(context, 200, "text/xml; charset=utf-8", Encoding.UTF8.GetBytes(envelope.ToString(SaveOptions.DisableFormatting)));
        }

        /// <summary>The highest version among updates/&lt;application&gt;/&lt;version&gt;.msi, with its address here.</summary>
        private Tuple<string, string> LatestUpdate(string application)
        {
            var folder = Path.Combine(dataFolder, "updates", Path.GetFileName(application ?? ""));
            if (string.IsNullOrEmpty(application) || !Directory.Exists(folder))
                return null;
            Version version;
            var latest = Directory.GetFiles(folder, "*.msi")
                .Select(f => Path.GetFileNameWithoutExtension(f))
                .Where(v => Version.TryParse(v, out version))
                .OrderByDescending(v => Version.Parse(v))
                .FirstOrDefault();
            return latest == null ? null : Tuple.Create(latest, string.Format("{0}updates/{1}/{2}.msi", prefix, Uri.EscapeDataString(application), latest));
        }

        private static void Answer(HttpListenerContext context, int status, string contentType, byte[] body)
        {
            context.Response.StatusCode = status;
            context.Response.ContentType = contentType;
            context.Response.ContentLength64 = body.Length;
            context.Response.OutputStream.Write(body, 0, body.Length);
            context.Response.Close();
        }
    }
}
