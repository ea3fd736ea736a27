// Stand-in for the Exchange Web Services managed API: the service object. Every call is one JSON
// request posted to Url (an https address is reached as plain http on the same host and port: there
// is no TLS here) with the credentials' Authorization header; the mailbox stand-in
// (stubs/ExchangeMailbox) answers. Autodiscover asks the address in the EWS_AUTODISCOVER_URL setting.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using Newtonsoft.Json.Linq;

namespace Microsoft.Exchange.WebServices.Data
{
    public enum ExchangeVersion
    {
        Exchange2007_SP1,
        Exchange2010,
        Exchange2010_SP1,
        Exchange2010_SP2,
        Exchange2013,
        Exchange2013_SP1,
    }

    [Flags]
    public enum TraceFlags : long
    {
        None = 0,
        EwsRequest = 1,
        EwsResponse = 2,
        All = long.MaxValue,
    }

    public interface ITraceListener
    {
        void Trace(string traceType, string traceMessage);
    }

    public delegate bool AutodiscoverRedirectionUrlValidationCallback(string redirectionUrl);

    public sealed class ExchangeServerInfo
    {
        public int MajorVersion { get; internal set; }

        public int MinorVersion { get; internal set; }
    }

    public class ExchangeService
    {
        /// <summary>The setting naming where Autodiscover asks (the mailbox stand-in's address).</summary>
        public const string AutodiscoverSetting = "EWS_AUTODISCOVER_URL";

        public ExchangeService() : this(ExchangeVersion.Exchange2013_SP1)
        {
        }

        public ExchangeService(ExchangeVersion requestedServerVersion) : this(requestedServerVersion, TimeZoneInfo.Local)
        {
        }

        /// <summary>The stand-in speaks one protocol version and gives times in local time.</summary>
        public ExchangeService(ExchangeVersion requestedServerVersion, TimeZoneInfo timeZone)
        {
        }

        public Uri Url { get; set; }

        public ExchangeCredentials Credentials { get; set; }

        public ExchangeServerInfo ServerInfo { get; private set; }

        public ITraceListener TraceListener { get; set; }

        public bool TraceEnabled { get; set; }

        public TraceFlags TraceFlags { get; set; } = TraceFlags.All;

        public void AutodiscoverUrl(string emailAddress, AutodiscoverRedirectionUrlValidationCallback validateRedirectionUrlCallback)
        {
            string endpoint = Environment.GetEnvironmentVariable(AutodiscoverSetting);
            if (string.IsNullOrWhiteSpace(endpoint))
            {
                throw new AutodiscoverLocalException("The Autodiscover service couldn't be located.");
            }
            JToken result;
            try
            {
                result = Post(new Uri(endpoint), new JObject { ["Op"] = "Autodiscover", ["Email"] = emailAddress });
            }
            catch (ServiceRequestException e)
            {
                throw new AutodiscoverLocalException("The Autodiscover service couldn't be located.", e);
            }
            catch (ServiceResponseException e)
            {
                throw new AutodiscoverLocalException("The Autodiscover service couldn't be located.", e);
            }
            var url = (string)result["Url"];
            if ((bool?)result["Redirected"] == true && (validateRedirectionUrlCallback == null || !validateRedirectionUrlCallback(url)))
            {
                throw new AutodiscoverLocalException("Autodiscover blocked a potentially insecure redirection to " + url + ".");
            }
            Url = new Uri(url);
        }

        public FindFoldersResults FindFolders(FolderId parentFolderId, SearchFilter searchFilter, FolderView view)
        {
            var result = Call("FindFolders", new JObject
            {
                ["ParentFolderId"] = parentFolderId.ToJson(),
                ["Deep"] = view.Traversal == FolderTraversal.Deep,
                ["Filter"] = searchFilter?.ToJson(),
                ["Offset"] = view.Offset,
                ["PageSize"] = view.PageSize,
            });
            return new FindFoldersResults(result["Folders"].Select(f => new Folder(this, (JObject)f)).ToList(), (bool)result["MoreAvailable"]);
        }

        public FindItemsResults<Item> FindItems(FolderId parentFolderId, SearchFilter searchFilter, ItemView view)
        {
            var result = Call("FindItems", new JObject
            {
                ["ParentFolderId"] = parentFolderId.ToJson(),
                ["Filter"] = searchFilter?.ToJson(),
                ["Offset"] = view.Offset,
                ["PageSize"] = view.PageSize,
            });
            return new FindItemsResults<Item>(result["Items"].Select(i => Item.FromJson(this, (JObject)i)).ToList(), (bool)result["MoreAvailable"]);
        }

        public FindItemsResults<Item> FindItems(FolderId parentFolderId, ItemView view)
        {
            return FindItems(parentFolderId, null, view);
        }

        /// <summary>
        /// Singles, occurrences and exceptions that start in the view's window: recurring masters
        /// are expanded here, deleted occurrences left out and modified ones taken from their
        /// exception items.
        /// </summary>
        public FindItemsResults<Appointment> FindAppointments(FolderId parentFolderId, CalendarView calendarView)
        {
            var result = Call("FindItems", new JObject { ["ParentFolderId"] = parentFolderId.ToJson(), ["IncludeExceptions"] = true, ["Offset"] = 0, ["PageSize"] = int.MaxValue });
            var all = result["Items"].Select(i => Item.FromJson(this, (JObject)i)).OfType<Appointment>().ToList();
            var found = new List<Appointment>();
            foreach (var appointment in all)
            {
                if (appointment.AppointmentType == AppointmentType.Single)
                {
                    found.Add(appointment);
                }
                else if (appointment.AppointmentType == AppointmentType.RecurringMaster)
                {
                    found.AddRange(appointment.ExpandOccurrences(all, calendarView.StartDate, calendarView.EndDate));
                }
            }
            var inWindow = found.Where(a => a.Start < calendarView.EndDate && a.End > calendarView.StartDate).OrderBy(a => a.Start).ToList();
            return new FindItemsResults<Appointment>(inWindow, false);
        }

        public PullSubscription SubscribeToPullNotifications(IEnumerable<FolderId> folderIds, int timeout, string watermark, params EventType[] eventTypes)
        {
            var result = Call("Subscribe", new JObject
            {
                ["FolderIds"] = new JArray(folderIds.Select(f => f.ToJson())),
                ["Watermark"] = watermark ?? string.Empty,
                ["EventTypes"] = new JArray(eventTypes.Select(e => e.ToString())),
            });
            return new PullSubscription(this, (string)result["Id"], (string)result["Watermark"]);
        }

        internal JToken Call(string op, JObject arguments)
        {
            if (Url == null)
            {
                throw new ServiceLocalException("The Url property on the ExchangeService object must be set.");
            }
            arguments["Op"] = op;
            return Post(Url, arguments);
        }

        private JToken Post(Uri address, JObject body)
        {
            var text = body.ToString(Newtonsoft.Json.Formatting.None);
            if (TraceEnabled && TraceListener != null && TraceFlags.HasFlag(TraceFlags.EwsRequest))
            {
                TraceListener.Trace("EwsRequest", text);
            }
            var plain = new UriBuilder(address) { Scheme = Uri.UriSchemeHttp, Port = address.Port }.Uri;
            var request = (HttpWebRequest)WebRequest.Create(plain);
            request.Method = "POST";
            request.ContentType = "application/json";
            request.Proxy = null;
            request.Timeout = 100000;
            Credentials?.Apply(request);
            var bytes = Encoding.UTF8.GetBytes(text);
            try
            {
                using (var stream = request.GetRequestStream())
                {
                    stream.Write(bytes, 0, bytes.Length);
                }
                using (var response = (HttpWebResponse)request.GetResponse())
                {
                    var answer = Read(response);
                    ReadServerInfo(response);
                    if (TraceEnabled && TraceListener != null && TraceFlags.HasFlag(TraceFlags.EwsResponse))
                    {
                        TraceListener.Trace("EwsResponse", answer);
                    }
                    return JObject.Parse(answer)["Result"];
                }
            }
            catch (WebException e) when (e.Response is HttpWebResponse failed)
            {
                var answer = Read(failed);
                JObject error = null;
                try
                {
                    error = JObject.Parse(answer);
                }
                catch (Exception)
                {
                }
                if (failed.StatusCode == HttpStatusCode.InternalServerError && error?["ErrorCode"] != null)
                {
                    ReadServerInfo(failed);
                    throw new ServiceResponseException((ServiceError)Enum.Parse(typeof(ServiceError), (string)error["ErrorCode"]), (string)error["Message"]);
                }
                if (failed.StatusCode == HttpStatusCode.ServiceUnavailable && error?["BackOffMilliseconds"] != null)
                {
                    throw new ServerBusyException((string)error["Message"], (int)error["BackOffMilliseconds"]);
                }
                throw new ServiceRequestException("The request failed. " + e.Message, e);
            }
            catch (WebException e)
            {
                throw new ServiceRequestException("The request failed. " + e.Message, e);
            }
        }

        private static string Read(HttpWebResponse response)
        {
            using (var reader = new StreamReader(response.GetResponseStream(), Encoding.UTF8))
            {
                return reader.ReadToEnd();
            }
        }

        private void ReadServerInfo(HttpWebResponse response)
        {
            var version = response.Headers["X-Server-Version"];
            if (!string.IsNullOrEmpty(version))
            {
                var parts = version.Split('.');
                ServerInfo = new ExchangeServerInfo { MajorVersion = int.Parse(parts[0]), MinorVersion = parts.Length > 1 ? int.Parse(parts[1]) : 0 };
            }
        }
    }

    public abstract class ExchangeCredentials
    {
        internal abstract void Apply(HttpWebRequest request);
    }

    public sealed class WebCredentials : ExchangeCredentials
    {
        private readonly string user;
        private readonly string password;
        private readonly string domain;

        public WebCredentials(string username, string password) : this(username, password, null)
        {
        }

        public WebCredentials(string username, string password, string domain)
        {
            user = username;
            this.password = password;
            this.domain = domain;
        }

        internal override void Apply(HttpWebRequest request)
        {
            var name = string.IsNullOrEmpty(domain) ? user : domain + "\\" + user;
            request.Headers[HttpRequestHeader.Authorization] = "Basic " + Convert.ToBase64String(Encoding.UTF8.GetBytes(name + ":" + password));
        }
    }

    public sealed class OAuthCredentials : ExchangeCredentials
    {
        private readonly string token;

        public OAuthCredentials(string token)
        {
            this.token = token;
        }

        internal override void Apply(HttpWebRequest request)
        {
            request.Headers[HttpRequestHeader.Authorization] = "Bearer " + token;
        }
    }
}
