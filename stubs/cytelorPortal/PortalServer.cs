// Stand-in for the vendor's hosted portal service (a server not to be had) that 014's PortalManager
// calls. It listens on 127.0.0.1 only and holds one firm in memory for the life of the process:
// - POST /signin {email, password}: a staff member's portal account signs in and gets the firm's API key
//   and its own portal user id (its employees record); POST /token {api_key} gives a bearer token that every other route
//   needs (401 without one); POST /signout revokes the caller's token.
// - A record store: collections of JSON records (employees, contacts, users, projects, folders, files,
//   messages, schedules, invoices, payments, apx_payment_methods, esignatures ...).
//     POST /<collection>                adds a record; the reply is the record with its new "id"
//     GET /<collection>?field=value&... the records whose fields have these values (a comma list
//                                       matches any of its values)
//     GET | PUT | DELETE /<collection>/<id>   one record (PUT replaces the fields sent)
//     PUT | GET /<collection>/<id>/content    the record's file; reading a file clears its "is_new"
//     GET | PUT /firm                   the firm's settings
//   A new project gets its root folder. Records made through the API are the firm's ("is_new"
//   false); what a firm's clients do on the portal site (upload a file, pay) is added with Add.
// - PUT /client/files/<name>: a client's upload on the portal site, signed in as its portal user
//   (e-mail address and password in Basic authentication): the body is the file, new to the firm.
// - POST /questionnaires/preview and /questionnaires/requests keep the questionnaire sent and answer
//   its address (one per recipient with an e-mail address); GET /q/<id> shows it without a token.
// Nothing is forwarded anywhere.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using Loopback;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace cytelorPortal
{
    public class PortalServer : LoopbackHttpServer
    {
        private readonly object sync = new object();
        private readonly Dictionary<string, List<JObject>> collections = new Dictionary<string, List<JObject>>(StringComparer.OrdinalIgnoreCase);
        private readonly Dictionary<string, byte[]> contents = new Dictionary<string, byte[]>();
        private readonly Dictionary<string, Tuple<string, int>> accounts = new Dictionary<string, Tuple<string, int>>(StringComparer.OrdinalIgnoreCase);
        private readonly HashSet<string> tokens = new HashSet<string>();
        private static readonly JsonMergeSettings Replace = new JsonMergeSettings { MergeArrayHandling = MergeArrayHandling.Replace };
        private int lastID;

        public PortalServer(int port) : base(port)
        {
        }

        public string ApiKey { get; } = Guid.NewGuid().ToString("N");

        public JObject Firm { get; } = new JObject();

        /// <summary>A portal account of the firm's staff (its employees record); returns its portal user id.</summary>
        public int AddAccount(string email, string password)
        {
            lock (sync)
            {
                int id = (int)Create("employees", new JObject { ["email"] = email })["id"];
                accounts[email] = Tuple.Create(password, id);
                return id;
            }
        }

        /// <summary>One of the firm's clients with a portal user that signs in with this e-mail address and password.</summary>
        public void AddClient(string email, string password)
        {
            lock (sync)
                Create("users", new JObject { ["contact_id"] = Create("contacts", new JObject { ["name"] = email, ["email"] = email })["id"], ["email"] = email, ["password"] = password });
        }

        /// <summary>A record made on the portal site by one of the firm's clients (new to the firm).</summary>
        public JObject Add(string collection, object record, byte[] content = null)
        {
            lock (sync)
            {
                JObject added = Create(collection, JObject.FromObject(record));
                added["is_new"] = true;
                if (content != null)
                    SetContent(collection, added, content);
                return added;
            }
        }

        /// <summary>The collection's records themselves (a change to one is the portal's change).</summary>
        public List<JObject> Records(string collection)
        {
            lock (sync)
                return Collection(collection).ToList();
        }

        public byte[] Content(string collection, int id)
        {
            lock (sync)
                return contents.TryGetValue(collection + "/" + id, out byte[] content) ? content : null;
        }

        private class PortalError : Exception
        {
            public PortalError(HttpStatusCode status, string message) : base(message)
            {
                Status = status;
            }

            public HttpStatusCode Status { get; }
        }

        protected override void Serve(HttpListenerContext context)
        {
            var status = HttpStatusCode.OK;
            string type = "application/json";
            byte[] body = null;
            try
            {
                byte[] input;
                using (var memory = new MemoryStream())
                {
                    context.Request.InputStream.CopyTo(memory);
                    input = memory.ToArray();
                }
                object reply;
                lock (sync)
                    reply = Route(context.Request, input);
                if (reply is byte[] bytes)
                {
                    body = bytes;
                    type = "application/octet-stream";
                }
                else if (reply != null)
                    body = Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(reply));
                else
                    status = HttpStatusCode.NoContent;
            }
            catch (PortalError e)
            {
                status = e.Status;
                body = Encoding.UTF8.GetBytes(e.Message);
                type = "text/plain";
            }
            catch (Exception e)
            {
                status = HttpStatusCode.BadRequest;
                body = Encoding.UTF8.GetBytes(e.Message);
                type = "text/plain";
            }
            context.Response.StatusCode = (int)status;
            if (body != null)
            {
                context.Response.ContentType = type;
                context.Response.ContentLength64 = body.Length;
                context.Response.OutputStream.Write(body, 0, body.Length);
            }
            context.Response.Close();
        }

        private object Route(HttpListenerRequest request, byte[] input)
        {
            string method = request.HttpMethod;
            string[] path = request.Url.AbsolutePath.Trim('/').ToLowerInvariant().Split('/');
            JObject json = method == "POST" || (method == "PUT" && path.Length < 3) ? JObject.Parse(Encoding.UTF8.GetString(input)) : null;

            if (method == "POST" && path[0] == "signin")
            {
                if (!accounts.TryGetValue((string)json["email"] ?? "", out var account) || account.Item1 != (string)json["password"])
                    throw new PortalError(HttpStatusCode.Unauthorized, "Unknown e-mail address or wrong password.");
                return new JObject { ["api_key"] = ApiKey, ["user_id"] = account.Item2 };
            }
            if (method == "POST" && path[0] == "token")
            {
                if ((string)json["api_key"] != ApiKey)
                    throw new PortalError(HttpStatusCode.Unauthorized, "Unknown API key.");
                string token = Guid.NewGuid().ToString("N");
                tokens.Add(token);
                return new JObject { ["token"] = token, ["expires_in"] = 3600 };
            }
            if (method == "GET" && path[0] == "q" && path.Length == 2)
                return Find("questionnaires", path[1])["questionnaire"];
            if (method == "PUT" && path.Length == 3 && path[0] == "client" && path[1] == "files")
            {
                string[] login = Encoding.UTF8.GetString(Convert.FromBase64String((request.Headers["Authorization"] ?? "").Replace("Basic ", ""))).Split(new[] { ':' }, 2);
                JObject user = Collection("users").FirstOrDefault(x => login.Length == 2 && string.Equals((string)x["email"], login[0], StringComparison.OrdinalIgnoreCase) && (string)x["password"] == login[1])
                    ?? throw new PortalError(HttpStatusCode.Unauthorized, "Unknown e-mail address or wrong password.");
                return Add("files", new { name = Uri.UnescapeDataString(request.Url.Segments.Last()), contact_id = user["contact_id"], folder_id = 0, user_id = user["id"] }, input);
            }

            string bearer = (request.Headers["Authorization"] ?? "").Replace("Bearer ", "");
            if (!tokens.Contains(bearer))
                throw new PortalError(HttpStatusCode.Unauthorized, "A valid token is required.");

            if (method == "POST" && path[0] == "signout")
            {
                tokens.Remove(bearer);
                return null;
            }
            if (path[0] == "firm")
            {
                if (method == "PUT")
                    Firm.Merge(json, Replace);
                return Firm;
            }
            if (method == "POST" && path[0] == "questionnaires" && path.Length == 2)
                return Questionnaire(path[1], json);

            List<JObject> collection = Collection(path[0]);
            if (path.Length == 1)
            {
                if (method == "POST")
                    return Create(path[0], json);
                if (method == "GET")
                    return collection.Where(x => request.QueryString.AllKeys.All(key => Matches(x[key], request.QueryString[key]))).ToList();
            }
            else
            {
                JObject record = Find(path[0], path[1]);
                string key = path[0] + "/" + record["id"];
                if (path.Length == 2 && method == "GET")
                    return record;
                if (path.Length == 2 && method == "PUT")
                {
                    record.Merge(json, Replace);
                    return record;
                }
                if (path.Length == 2 && method == "DELETE")
                {
                    collection.Remove(record);
                    contents.Remove(key);
                    return null;
                }
                if (path.Length == 3 && path[2] == "content" && method == "PUT")
                {
                    SetContent(path[0], record, input);
                    return null;
                }
                if (path.Length == 3 && path[2] == "content" && method == "GET")
                {
                    if (!contents.TryGetValue(key, out byte[] content))
                        throw new PortalError(HttpStatusCode.NotFound, "The record has no file.");
                    if (path[0] == "files")
                        record["is_new"] = false;
                    return content;
                }
            }
            throw new PortalError(HttpStatusCode.NotFound, "No such route.");
        }

        private List<JObject> Collection(string name)
        {
            if (!collections.TryGetValue(name, out var list))
                collections[name] = list = new List<JObject>();
            return list;
        }

        private JObject Create(string collection, JObject record)
        {
            record["id"] = ++lastID;
            record["is_new"] = false;
            record["created_at"] = DateTime.Now;
            Collection(collection).Add(record);
            if (collection == "projects")
                record["root_folder_id"] = Create("folders", new JObject { ["project_id"] = lastID, ["parent_id"] = 0, ["name"] = record["name"] })["id"];
            return record;
        }

        private JObject Find(string collection, string id)
        {
            return Collection(collection).FirstOrDefault(x => (string)x["id"] == id)
                ?? throw new PortalError(HttpStatusCode.NotFound, "No " + collection + " record " + id + ".");
        }

        private void SetContent(string collection, JObject record, byte[] content)
        {
            contents[collection + "/" + record["id"]] = content;
            record["size"] = content.Length;
        }

        private static bool Matches(JToken field, string values)
        {
            string text = field is JValue value ? Convert.ToString(value.Value, CultureInfo.InvariantCulture) : null;
            return values.Split(',').Any(x => string.Equals(x, text ?? "", StringComparison.OrdinalIgnoreCase));
        }

        /// <summary>
        /// "preview": the questionnaire's address; "requests": one address per recipient, each kept with the
        /// recipient's contact, or an error for a recipient without an e-mail address.
        /// </summary>
        private object Questionnaire(string action, JObject json)
        {
            if (action == "preview")
                return new JObject { ["url"] = Address + "/q/" + Create("questionnaires", new JObject { ["questionnaire"] = json["questionnaire"] })["id"] };
            if (action != "requests")
                throw new PortalError(HttpStatusCode.NotFound, "No such route.");
            var results = new JArray();
            foreach (JObject recipient in json["recipients"])
            {
                var result = new JObject { ["contact_id"] = recipient["contact_id"], ["email"] = recipient["email"] };
                if (string.IsNullOrWhiteSpace((string)recipient["email"]))
                    result["error"] = "An e-mail address is required.";
                else
                    result["url"] = Address + "/q/" + Create("questionnaires", new JObject { ["questionnaire"] = json["questionnaire"], ["contact_id"] = recipient["contact_id"], ["email"] = recipient["email"] })["id"];
                results.Add(result);
            }
            return results;
        }
    }
}
