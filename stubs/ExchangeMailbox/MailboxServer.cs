// Stand-in for an Exchange server (a small working mailbox store, on this machine only). It answers
// the JSON requests of the EWS stand-in: each request signs in with the credentials of one seeded
// mailbox (user name or e-mail address with password and, if seeded, domain; or a seeded OAuth
// token) and works on that mailbox's folders and items. Changes are recorded as events that pull
// subscriptions read from a watermark. Nothing is kept on disk.
// Seed: {"Mailboxes":[{"Email":..,"UserName":..,"Password":..,"Domain":..,"Tokens":[..],
//        "Folders":[{"DisplayName":..,"FolderClass":"IPF.Contact","Parent":"Contacts","Hidden":false}]}]}
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading.Tasks;
using Newtonsoft.Json.Linq;

namespace ExchangeMailbox
{
    public class MailboxServer : IDisposable
    {
        private const string HiddenKey = "ext:0x10F4";
        private readonly HttpListener listener = new HttpListener();
        private readonly List<Mailbox> mailboxes = new List<Mailbox>();
        private readonly string prefix;

        public MailboxServer(string prefix, JObject seed)
        {
            this.prefix = prefix.EndsWith("/") ? prefix : prefix + "/";
            listener.Prefixes.Add(this.prefix);
            foreach (JObject mailbox in (JArray)seed["Mailboxes"] ?? new JArray())
            {
                AddMailbox(mailbox);
            }
        }

        /// <summary>The mailboxes' EWS address as an Exchange server gives it (https; this stand-in itself serves plain http).</summary>
        public string EwsUrl => new UriBuilder(prefix + "EWS/Exchange.asmx") { Scheme = Uri.UriSchemeHttps }.Uri.ToString();

        public string AutodiscoverUrl => prefix + "autodiscover/";

        public void AddMailbox(JObject seed)
        {
            var mailbox = new Mailbox
            {
                Email = (string)seed["Email"],
                UserName = (string)seed["UserName"],
                Password = (string)seed["Password"],
                Domain = (string)seed["Domain"],
                Tokens = ((JArray)seed["Tokens"] ?? new JArray()).Select(x => (string)x).ToList(),
            };
            var root = mailbox.AddFolder(null, "Top of Information Store", "", "MsgFolderRoot", false);
            foreach (var folder in new[] { ("Inbox", "IPF.Note", "Inbox"), ("Sent Items", "IPF.Note", "SentItems"), ("Deleted Items", "IPF.Note", "DeletedItems"),
                ("Calendar", "IPF.Appointment", "Calendar"), ("Contacts", "IPF.Contact", "Contacts"), ("Tasks", "IPF.Task", "Tasks"), ("Sync Issues", "IPF.Note", "SyncIssues") })
            {
                mailbox.AddFolder((string)root["Id"], folder.Item1, folder.Item2, folder.Item3, false);
            }
            mailbox.AddFolder(mailbox.WellKnown("SyncIssues"), "Conflicts", "IPF.Note", null, false);
            mailbox.AddFolder(mailbox.WellKnown("Contacts"), "Recipient Cache", "IPF.Contact", null, true);
            foreach (JObject folder in (JArray)seed["Folders"] ?? new JArray())
            {
                var parent = mailbox.Folders.FirstOrDefault(f => (string)f["WellKnown"] == (string)folder["Parent"] || (string)f["DisplayName"] == (string)folder["Parent"]) ?? root;
                mailbox.AddFolder((string)parent["Id"], (string)folder["DisplayName"], (string)folder["FolderClass"], null, (bool?)folder["Hidden"] ?? false);
            }
            lock (mailboxes)
            {
                mailboxes.Add(mailbox);
            }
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
                    catch (Exception)
                    {
                        return;
                    }
                    _ = Task.Run(() => Serve(context));
                }
            });
        }

        public void Dispose()
        {
            if (listener.IsListening)
            {
                listener.Stop();
            }
            listener.Close();
        }

        private void Serve(HttpListenerContext context)
        {
            var response = context.Response;
            try
            {
                response.Headers["X-Server-Version"] = "15.1";
                var path = context.Request.Url.AbsolutePath.ToLowerInvariant();
                var isEws = path.EndsWith("/ews/exchange.asmx");
                if (context.Request.HttpMethod != "POST" || (!isEws && !path.Contains("/autodiscover")))
                {
                    Answer(response, 404, new JObject { ["Message"] = "Not found." });
                    return;
                }
                var mailbox = SignIn(context.Request.Headers["Authorization"]);
                if (mailbox == null)
                {
                    Answer(response, 401, new JObject { ["Message"] = "Unauthorized." });
                    return;
                }
                JObject request;
                using (var reader = new StreamReader(context.Request.InputStream, Encoding.UTF8))
                {
                    request = JObject.Parse(reader.ReadToEnd());
                }
                JToken result;
                lock (mailbox)
                {
                    result = isEws ? Run(mailbox, request) : Autodiscover(mailbox, request);
                }
                Answer(response, 200, new JObject { ["Result"] = result });
            }
            catch (MailboxError e)
            {
                Answer(response, 500, new JObject { ["ErrorCode"] = e.Code, ["Message"] = e.Message });
            }
            catch (Exception e)
            {
                Answer(response, 500, new JObject { ["ErrorCode"] = "ErrorInvalidRequest", ["Message"] = e.Message });
            }
        }

        private static void Answer(HttpListenerResponse response, int status, JObject body)
        {
            try
            {
                var bytes = Encoding.UTF8.GetBytes(body.ToString(Newtonsoft.Json.Formatting.None));
                response.StatusCode = status;
                response.ContentType = "application/json";
                response.ContentLength64 = bytes.Length;
                response.OutputStream.Write(bytes, 0, bytes.Length);
                response.Close();
            }
            catch (Exception)
            {
            }
        }

        private Mailbox SignIn(string authorization)
        {
            if (string.IsNullOrEmpty(authorization))
            {
                return null;
            }
            lock (mailboxes)
            {
                if (authorization.StartsWith("Bearer "))
                {
                    var token = authorization.Substring(7);
                    return mailboxes.FirstOrDefault(m => m.Tokens.Contains(token));
                }
                if (!authorization.StartsWith("Basic "))
                {
                    return null;
                }
                var pair = Encoding.UTF8.GetString(Convert.FromBase64String(authorization.Substring(6)));
                var colon = pair.IndexOf(':');
                if (colon < 0)
                {
                    return null;
                }
                var user = pair.Substring(0, colon);
                var password = pair.Substring(colon + 1);
                string domain = null;
                if (user.Contains("\\"))
                {
                    domain = user.Substring(0, user.IndexOf('\\'));
                    user = user.Substring(user.IndexOf('\\') + 1);
                }
                return mailboxes.FirstOrDefault(m => (Same(user, m.UserName) || Same(user, m.Email)) && m.Password == password
                    && (domain == null || string.IsNullOrEmpty(m.Domain) || Same(domain, m.Domain)));
            }
        }

        private static bool Same(string a, string b) => a != null && b != null && string.Equals(a, b, StringComparison.OrdinalIgnoreCase);

        private JToken Autodiscover(Mailbox mailbox, JObject request)
        {
            if (!Same((string)request["Email"], mailbox.Email))
            {
                throw new MailboxError("ErrorNameResolutionNoResults", "No mailbox has the address " + request["Email"] + ".");
            }
            return new JObject { ["Url"] = EwsUrl, ["Redirected"] = false };
        }

        private static JToken Run(Mailbox mailbox, JObject request)
        {
            switch ((string)request["Op"])
            {
                case "GetFolder":
                    return mailbox.Output(mailbox.Folder(request["FolderId"]));
                case "FindFolders":
                {
                    var parent = (string)mailbox.Folder(request["ParentFolderId"])["Id"];
                    var found = mailbox.Folders.Where(f => (bool)request["Deep"] ? mailbox.IsBelow(f, parent) : (string)f["ParentFolderId"] == parent)
                        .Where(f => Matches(f, request["Filter"] as JObject));
                    return Page(found.Select(mailbox.Output), request, "Folders");
                }
                case "FindItems":
                {
                    var folder = (string)mailbox.Folder(request["ParentFolderId"])["Id"];
                    var found = mailbox.Items.Where(i => (string)i["ParentFolderId"] == folder && ((bool?)request["IncludeExceptions"] == true || i["MasterId"] == null))
                        .Where(i => Matches(i, request["Filter"] as JObject));
                    return Page(found.Select(mailbox.Decorate), request, "Items");
                }
                case "GetItem":
                    return mailbox.Decorate(mailbox.Item((string)request["Id"]));
                case "CreateItem":
                    return mailbox.Decorate(mailbox.Create((string)mailbox.Folder(request["ParentFolderId"])["Id"], (JObject)request["Item"]));
                case "UpdateItem":
                    return mailbox.Decorate(mailbox.Update((JObject)request["Item"]));
                case "DeleteItem":
                    mailbox.Delete((string)request["Id"], (string)request["Mode"]);
                    return null;
                case "Subscribe":
                    return mailbox.Subscribe(request["FolderIds"].Select(f => (string)mailbox.Folder(f)["Id"]).ToList(), (string)request["Watermark"],
                        request["EventTypes"].Select(e => (string)e).ToList());
                case "GetEvents":
                    return mailbox.GetEvents((string)request["SubscriptionId"]);
                default:
                    throw new MailboxError("ErrorInvalidRequest", "Unknown operation " + request["Op"] + ".");
            }
        }

        private static JObject Page(IEnumerable<JObject> all, JObject request, string name)
        {
            var list = all.ToList();
            int offset = (int)request["Offset"], size = (int)request["PageSize"];
            return new JObject { [name] = new JArray(list.Skip(offset).Take(size)), ["MoreAvailable"] = (long)offset + size < list.Count };
        }

        internal static bool Matches(JObject target, JObject filter)
        {
            if (filter == null)
            {
                return true;
            }
            var type = (string)filter["Type"];
            if (type == "And")
            {
                return filter["Filters"].All(f => Matches(target, (JObject)f));
            }
            if (type == "Or")
            {
                return filter["Filters"].Any(f => Matches(target, (JObject)f));
            }
            var property = (string)filter["Property"];
            var value = property.StartsWith("ext:") ? target["ExtendedProperties"]?[property] : target[property];
            if (value == null || value.Type == JTokenType.Null)
            {
                return false;
            }
            var order = Compare(value, filter["Value"]);
            return type == "IsEqualTo" ? order == 0 : type == "IsGreaterThanOrEqualTo" && order >= 0;
        }

        private static int Compare(JToken a, JToken b)
        {
            if (a.Type == JTokenType.Date || b.Type == JTokenType.Date)
            {
                return a.ToObject<DateTime>().ToUniversalTime().CompareTo(b.ToObject<DateTime>().ToUniversalTime());
            }
            if ((a.Type == JTokenType.Integer || a.Type == JTokenType.Float) && (b.Type == JTokenType.Integer || b.Type == JTokenType.Float))
            {
                return ((double)a).CompareTo((double)b);
            }
            if (a.Type == JTokenType.Boolean && b.Type == JTokenType.Boolean)
            {
                return ((bool)a).CompareTo((bool)b);
            }
            return string.Compare(a.ToString(), b.ToString(), StringComparison.OrdinalIgnoreCase);
        }

        private class MailboxError : Exception
        {
            public MailboxError(string code, string message) : base(message)
            {
                Code = code;
            }

            public string Code { get; }
        }

        private class Subscription
        {
            public List<string> Folders;
            public List<string> EventTypes;
            public long Position;
        }

        private class Mailbox
        {
            public string Email, UserName, Password, Domain;
            public List<string> Tokens;
            public readonly List<JObject> Folders = new List<JObject>();
            public readonly List<JObject> Items = new List<JObject>();
            public readonly List<JObject> Events = new List<JObject>();
            public readonly Dictionary<string, Subscription> Subscriptions = new Dictionary<string, Subscription>();
            private long sequence;

            private static string NewId(string kind) => "AAMk" + kind + Guid.NewGuid().ToString("N");

            public JObject AddFolder(string parentId, string name, string folderClass, string wellKnown, bool hidden)
            {
                var folder = new JObject
                {
                    ["Id"] = NewId("F"), ["ParentFolderId"] = parentId, ["DisplayName"] = name, ["FolderClass"] = folderClass, ["WellKnown"] = wellKnown,
                    ["ExtendedProperties"] = new JObject { [HiddenKey] = hidden },
                };
                Folders.Add(folder);
                return folder;
            }

            public string WellKnown(string name) => (string)Folders.First(f => (string)f["WellKnown"] == name)["Id"];

            public JObject Folder(JToken id)
            {
                var folder = id["Id"] != null ? Folders.FirstOrDefault(f => (string)f["Id"] == (string)id["Id"]) : Folders.FirstOrDefault(f => (string)f["WellKnown"] == (string)id["WellKnown"]);
                return folder ?? throw new MailboxError("ErrorFolderNotFound", "The specified folder could not be found in the store.");
            }

            public bool IsBelow(JObject folder, string ancestorId)
            {
                for (var parent = (string)folder["ParentFolderId"]; parent != null; parent = (string)Folders.FirstOrDefault(f => (string)f["Id"] == parent)?["ParentFolderId"])
                {
                    if (parent == ancestorId)
                    {
                        return true;
                    }
                }
                return false;
            }

            public JObject Output(JObject folder)
            {
                var copy = (JObject)folder.DeepClone();
                copy["TotalCount"] = Items.Count(i => (string)i["ParentFolderId"] == (string)folder["Id"] && i["MasterId"] == null);
                return copy;
            }

            public JObject Item(string id) => Items.FirstOrDefault(i => (string)i["Id"] == id)
                ?? throw new MailboxError("ErrorItemNotFound", "The specified object was not found in the store.");

            /// <summary>A series master goes out with its changed occurrences.</summary>
            public JObject Decorate(JObject item)
            {
                var copy = (JObject)item.DeepClone();
                if (item["Recurrence"] is JObject)
                {
                    copy["ModifiedOccurrences"] = new JArray(Items.Where(i => (string)i["MasterId"] == (string)item["Id"])
                        .Select(i => new JObject { ["Id"] = i["Id"], ["Start"] = i["Start"], ["End"] = i["End"], ["OriginalStart"] = i["OriginalStart"] }));
                }
                return copy;
            }

            public JObject Create(string folderId, JObject item)
            {
                item.Remove("ModifiedOccurrences");
                if (item["MasterId"] != null)
                {
                    Item((string)item["MasterId"]);
                    var existing = Items.FirstOrDefault(i => (string)i["MasterId"] == (string)item["MasterId"] && JToken.DeepEquals(i["OriginalStart"], item["OriginalStart"]));
                    if (existing != null)
                    {
                        item["Id"] = existing["Id"];
                        return Update(item);
                    }
                }
                var now = DateTime.UtcNow;
                item["Id"] = NewId("I");
                item["ParentFolderId"] = folderId;
                item["DateTimeCreated"] = now;
                item["LastModifiedTime"] = now;
                if (item["DateTimeReceived"] == null)
                {
                    item["DateTimeReceived"] = now;
                }
                Items.Add(item);
                // A changed occurrence shows as a change of that occurrence, not as a new item.
                Record(item["MasterId"] != null ? "Modified" : "Created", item, null);
                return item;
            }

            public JObject Update(JObject changed)
            {
                var item = Item((string)changed["Id"]);
                // A new pattern starts the series afresh: its deleted and changed occurrences go.
                if (item["Recurrence"] is JObject && !JToken.DeepEquals(item["Recurrence"], changed["Recurrence"]))
                {
                    item.Remove("DeletedOccurrences");
                    Items.RemoveAll(i => (string)i["MasterId"] == (string)item["Id"]);
                }
                foreach (var name in new[] { "ParentFolderId", "DateTimeCreated", "DateTimeReceived", "MasterId", "OriginalStart", "DeletedOccurrences" })
                {
                    if (item[name] != null)
                    {
                        changed[name] = item[name].DeepClone();
                    }
                    else
                    {
                        changed.Remove(name);
                    }
                }
                changed.Remove("ModifiedOccurrences");
                changed["LastModifiedTime"] = DateTime.UtcNow;
                Items[Items.IndexOf(item)] = changed;
                Record("Modified", changed, null);
                return changed;
            }

            public void Delete(string id, string mode)
            {
                if (id.StartsWith("OCC|"))
                {
                    var parts = id.Split('|');
                    DeleteOccurrence(Item(parts[1]), new DateTime(long.Parse(parts[2]), DateTimeKind.Utc));
                    return;
                }
                var item = Item(id);
                if (item["MasterId"] != null)
                {
                    Items.Remove(item);
                    Record("Deleted", item, null);
                    DeleteOccurrence(Item((string)item["MasterId"]), item["OriginalStart"].ToObject<DateTime>().ToUniversalTime());
                    return;
                }
                foreach (var exception in Items.Where(i => (string)i["MasterId"] == id).ToList())
                {
                    Items.Remove(exception);
                }
                var deletedItems = WellKnown("DeletedItems");
                if (mode == "MoveToDeletedItems" && (string)item["ParentFolderId"] != deletedItems)
                {
                    var oldFolder = (string)item["ParentFolderId"];
                    item["ParentFolderId"] = deletedItems;
                    item["LastModifiedTime"] = DateTime.UtcNow;
                    Record("Moved", item, oldFolder);
                    return;
                }
                Items.Remove(item);
                Record("Deleted", item, null);
            }

            private void DeleteOccurrence(JObject master, DateTime originalStart)
            {
                if (!(master["DeletedOccurrences"] is JArray deleted))
                {
                    master["DeletedOccurrences"] = deleted = new JArray();
                }
                if (!deleted.Any(x => x.ToObject<DateTime>().ToUniversalTime() == originalStart))
                {
                    deleted.Add(originalStart);
                }
                master["LastModifiedTime"] = DateTime.UtcNow;
                Record("Modified", master, null);
            }

            private void Record(string type, JObject item, string oldFolder)
            {
                Events.Add(new JObject
                {
                    ["Sequence"] = ++sequence, ["EventType"] = type, ["TimeStamp"] = DateTime.UtcNow, ["ItemId"] = item["Id"], ["OldItemId"] = oldFolder == null ? null : item["Id"],
                    ["ParentFolderId"] = item["ParentFolderId"], ["OldParentFolderId"] = oldFolder,
                });
            }

            private string Watermark(long position) => Convert.ToBase64String(Encoding.UTF8.GetBytes(Email + "|" + position));

            public JObject Subscribe(List<string> folders, string watermark, List<string> eventTypes)
            {
                long position = sequence;
                if (!string.IsNullOrEmpty(watermark))
                {
                    string text;
                    try
                    {
                        text = Encoding.UTF8.GetString(Convert.FromBase64String(watermark));
                    }
                    catch (FormatException)
                    {
                        text = string.Empty;
                    }
                    var parts = text.Split('|');
                    if (parts.Length != 2 || !Same(parts[0], Email) || !long.TryParse(parts[1], out position) || position > sequence)
                    {
                        throw new MailboxError("ErrorInvalidWatermark", "The watermark used for creating this subscription was not found.");
                    }
                }
                var id = NewId("S");
                Subscriptions[id] = new Subscription { Folders = folders, EventTypes = eventTypes, Position = position };
                return new JObject { ["Id"] = id, ["Watermark"] = Watermark(position) };
            }

            public JObject GetEvents(string subscriptionId)
            {
                if (!Subscriptions.TryGetValue(subscriptionId, out var subscription))
                {
                    throw new MailboxError("ErrorSubscriptionNotFound", "The specified subscription was not found.");
                }
                var events = Events.Where(e => (long)e["Sequence"] > subscription.Position && subscription.EventTypes.Contains((string)e["EventType"])
                    && (subscription.Folders.Contains((string)e["ParentFolderId"]) || subscription.Folders.Contains((string)e["OldParentFolderId"]))).ToList();
                subscription.Position = sequence;
                return new JObject { ["Events"] = new JArray(events), ["Watermark"] = Watermark(sequence), ["MoreEvents"] = false };
            }
        }
    }
}
