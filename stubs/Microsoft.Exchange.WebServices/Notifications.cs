// Stand-in for the Exchange Web Services managed API: pull subscriptions and their item events, and
// the exceptions the calls throw.
using System;
using System.Collections.Generic;
using System.Linq;
using Newtonsoft.Json.Linq;

namespace Microsoft.Exchange.WebServices.Data
{
    public enum EventType
    {
        Status,
        NewMail,
        Deleted,
        Modified,
        Moved,
        Copied,
        Created,
        FreeBusyChanged,
    }

    public sealed class ItemEvent
    {
        internal ItemEvent(JObject data)
        {
            EventType = (EventType)Enum.Parse(typeof(EventType), (string)data["EventType"]);
            TimeStamp = data["TimeStamp"].ToObject<DateTime>().ToLocalTime();
            ItemId = Id(data["ItemId"]);
            OldItemId = Id(data["OldItemId"]);
            ParentFolderId = data["ParentFolderId"]?.Type == JTokenType.String ? new FolderId((string)data["ParentFolderId"]) : null;
            OldParentFolderId = data["OldParentFolderId"]?.Type == JTokenType.String ? new FolderId((string)data["OldParentFolderId"]) : null;
        }

        public EventType EventType { get; }

        public DateTime TimeStamp { get; }

        public ItemId ItemId { get; }

        public ItemId OldItemId { get; }

        public FolderId ParentFolderId { get; }

        public FolderId OldParentFolderId { get; }

        private static ItemId Id(JToken token) => token?.Type == JTokenType.String ? new ItemId((string)token) : null;
    }

    public sealed class GetEventsResults
    {
        internal GetEventsResults(List<ItemEvent> itemEvents)
        {
            ItemEvents = itemEvents;
        }

        public IEnumerable<ItemEvent> ItemEvents { get; }
    }

    /// <summary>The mailbox's events in the subscribed folders after the watermark; each GetEvents moves it on.</summary>
    public sealed class PullSubscription
    {
        private readonly ExchangeService service;

        internal PullSubscription(ExchangeService service, string id, string watermark)
        {
            this.service = service;
            Id = id;
            Watermark = watermark;
        }

        public string Id { get; }

        public string Watermark { get; private set; }

        public bool MoreEventsAvailable { get; private set; }

        public GetEventsResults GetEvents()
        {
            var result = service.Call("GetEvents", new JObject { ["SubscriptionId"] = Id });
            Watermark = (string)result["Watermark"];
            MoreEventsAvailable = (bool)result["MoreEvents"];
            return new GetEventsResults(result["Events"].Select(e => new ItemEvent((JObject)e)).ToList());
        }
    }

    public enum ServiceError
    {
        NoError,
        ErrorAccessDenied,
        ErrorFolderNotFound,
        ErrorImpersonationFailed,
        ErrorInvalidOperation,
        ErrorInvalidRequest,
        ErrorInvalidWatermark,
        ErrorItemNotFound,
        ErrorNameResolutionNoResults,
        ErrorServerBusy,
        ErrorSubscriptionNotFound,
    }

    public class ServiceLocalException : Exception
    {
        public ServiceLocalException(string message) : base(message)
        {
        }

        public ServiceLocalException(string message, Exception innerException) : base(message, innerException)
        {
        }
    }

    public class ServiceVersionException : ServiceLocalException
    {
        public ServiceVersionException(string message) : base(message)
        {
        }
    }

    public class AutodiscoverLocalException : ServiceLocalException
    {
        public AutodiscoverLocalException(string message) : base(message)
        {
        }

        public AutodiscoverLocalException(string message, Exception innerException) : base(message, innerException)
        {
        }
    }

    public class ServiceRemoteException : Exception
    {
        public ServiceRemoteException(string message) : base(message)
        {
        }

        public ServiceRemoteException(string message, Exception innerException) : base(message, innerException)
        {
        }
    }

    public class ServiceRequestException : ServiceRemoteException
    {
        public ServiceRequestException(string message, Exception innerException) : base(message, innerException)
        {
        }
    }

    public class ServiceResponseException : ServiceRemoteException
    {
        public ServiceResponseException(ServiceError errorCode, string message) : base(message)
        {
            ErrorCode = errorCode;
        }

        public ServiceError ErrorCode { get; }
    }

    public class ServerBusyException : ServiceResponseException
    {
        public ServerBusyException(string message, int backOffMilliseconds) : base(ServiceError.ErrorServerBusy, message)
        {
            BackOffMilliseconds = backOffMilliseconds;
        }

        public int BackOffMilliseconds { get; }
    }
}

// The Autodiscover namespace the code imports; the stand-in's Autodiscover is ExchangeService.AutodiscoverUrl.
namespace Microsoft.Exchange.WebServices.Autodiscover
{
    public enum AutodiscoverErrorCode
    {
        NoError,
        InvalidUser,
    }
}
