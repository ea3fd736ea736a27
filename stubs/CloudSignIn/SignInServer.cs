// Stand-in for the vendor's cloud sign-in service (a plain stand-in, on this machine only).
// POST signin {CId, CompanyName} opens a session for any company with a CId and answers a bearer
// token; GET resources (with that token) answers the company's relay namespace (this machine's
// relay endpoint, from the command line), its queue namespace, and three resources - the HTTP
// relay, the transport hybrid connection and the job queue - each with a shared access signature
// valid for an hour. ListenerCount is the number of the company's other live sessions.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Security.Cryptography;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using AlneBex.ServiceModel.Azure;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace CloudSignIn
{
    public class SignInServer : IDisposable
    {
        private static readonly TimeSpan Lifetime = TimeSpan.FromHours(1);
        private readonly HttpListener listener = new HttpListener();
        private readonly string relayNamespace;
        private readonly byte[] signingKey = Guid.NewGuid().ToByteArray();
        private readonly Dictionary<string, Session> sessions = new Dictionary<string, Session>();

        public SignInServer(string prefix, string relayNamespace)
        {
            listener.Prefixes.Add(prefix.EndsWith("/") ? prefix : prefix + "/");
            this.relayNamespace = relayNamespace;
        }

        public void Start()
        {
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
                    Handle(context);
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
            var path = request.Url.AbsolutePath.TrimEnd('/');
            object answer;
            if (request.HttpMethod == "POST" && path.EndsWith("/signin"))
            {
                answer = SignIn(JObject.Parse(new StreamReader(request.InputStream).ReadToEnd()));
            }
            else if (request.HttpMethod == "GET" && path.EndsWith("/resources"))
            {
                answer = Resources((request.Headers["Authorization"] ?? string.Empty).Replace("Bearer ", string.Empty));
            }
            else
            {
                context.Response.StatusCode = 404;
                context.Response.Close();
                return;
            }

            if (answer == null)
            {
                context.Response.StatusCode = 401;
                context.Response.Close();
                return;
            }
            var bytes = Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(answer));
            context.Response.ContentType = "application/json";
            context.Response.Close(bytes, false);
        }

        private object SignIn(JObject body)
        {
            var cid = (string)body["CId"];
            if (string.IsNullOrEmpty(cid))
            {
                return null;
            }
            var session = new Session { CId = cid, ExpiresOn = DateTime.UtcNow + Lifetime };
            var token = Guid.NewGuid().ToString("N");
            lock (sessions)
            {
                sessions[token] = session;
            }
            return new { AccessToken = token, ExpiresIn = (int)Lifetime.TotalSeconds };
        }

        private object Resources(string token)
        {
            Session session;
            int others;
            lock (sessions)
            {
                if (!sessions.TryGetValue(token, out session) || session.ExpiresOn < DateTime.UtcNow)
                {
                    return null;
                }
                others = sessions.Values.Count(s => s != session && s.CId == session.CId && s.ExpiresOn >= DateTime.UtcNow);
            }

            var serviceBusNamespace = "alnebex-" + Regex.Replace(session.CId.ToLowerInvariant(), "[^a-z0-9]", "-");
            return new
            {
                RelayNamespace = relayNamespace,
                ServiceBusNamespace = serviceBusNamespace,
                Resources = new[]
                {
                    Resource(relayNamespace, "http", ResourceType.HttpRelay, others),
                    Resource(relayNamespace, "transport", ResourceType.HybridConnection, others),
                    Resource(serviceBusNamespace, "job-requests", ResourceType.Queue, 0),
                },
            };
        }

        private object Resource(string serviceNamespace, string name, ResourceType type, int listenerCount)
        {
            var resource = Uri.EscapeDataString($"sb://{serviceNamespace}/{name}");
            var expiry = ((long)(DateTime.UtcNow + Lifetime - new DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)).TotalSeconds).ToString();
            string signature;
            using (var hmac = new HMACSHA256(signingKey))
            {
                signature = Convert.ToBase64String(hmac.ComputeHash(Encoding.UTF8.GetBytes(resource + "\n" + expiry)));
            }
            return new
            {
                ResourceName = name,
                Type = type,
                ListenerCount = listenerCount,
                Token = new { TokenString = $"SharedAccessSignature sr={resource}&sig={Uri.EscapeDataString(signature)}&se={expiry}&skn=listen" },
            };
        }

        private class Session
        {
            public string CId { get; set; }

            public DateTime ExpiresOn { get; set; }
        }
    }
}
