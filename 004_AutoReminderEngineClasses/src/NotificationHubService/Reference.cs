// The engine's WCF client of the notification hub (the service reference NotificationHubService):
// the two operations and two data contracts the engine calls. The endpoint (basicHttpBinding) is
// the program's configuration entry "BasicHttpBinding_INotificationService". Its contract name is
// the contract's assembly-qualified type name: Mono looks a configured contract up by that name
// first, and otherwise scans every loaded assembly's types, which fails on assemblies built
// against WPF.
using System.Runtime.Serialization;
using System.ServiceModel;

namespace AutoReminderEngine.NotificationHubService
{
    [DataContract(Name = "TextMessage", Namespace = "http://schemas.datacontract.org/2004/07/NotificationHub")]
    public class TextMessage
    {
        [DataMember]
        public string ID { get; set; }
        [DataMember]
        public string SendTo { get; set; }
        [DataMember]
        public string TextData { get; set; }
    }

    [DataContract(Name = "EmailMessage", Namespace = "http://schemas.datacontract.org/2004/07/NotificationHub")]
    public class EmailMessage
    {
        [DataMember]
        public string ID { get; set; }
        [DataMember]
        public string From { get; set; }
        [DataMember]
        public string FromDisplay { get; set; }
        [DataMember]
        public string To { get; set; }
        [DataMember]
        public string Subject { get; set; }
        [DataMember]
        public string TextBody { get; set; }
        [DataMember]
        public string HtmlBody { get; set; }
        [DataMember]
        public bool UseHtmlBody { get; set; }
    }

    [ServiceContract(ConfigurationName = "AutoReminderEngine.NotificationHubService.INotificationService, AutoReminderEngine")]
    public interface INotificationService
    {
        [OperationContract]
        bool SendTextMessage(TextMessage[] messages, string companyName, string companyID, bool isAutoReminder);

        [OperationContract]
        bool SendEmail(EmailMessage[] messages, string companyName, string companyID);
    }

    public class NotificationServiceClient : ClientBase<INotificationService>, INotificationService
    {
        public NotificationServiceClient()
        {
        }

        public bool SendTextMessage(TextMessage[] messages, string companyName, string companyID, bool isAutoReminder)
        {
            return Channel.SendTextMessage(messages, companyName, companyID, isAutoReminder);
        }

        public bool SendEmail(EmailMessage[] messages, string companyName, string companyID)
        {
            return Channel.SendEmail(messages, companyName, companyID);
        }
    }
}
