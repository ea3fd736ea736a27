// Stand-in for the vendor's notification hub (a server not to be had): a WCF service over basic HTTP
// with the two operations the auto reminder engine calls. It sends nothing on: every email and text
// message it receives is kept in memory (Emails, Texts) and, when a record file is set, appended to
// it as one JSON line per message.
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Json;
using System.ServiceModel;
using System.Text;
using System.Threading;

namespace NotificationHub
{
    [DataContract(Namespace = "http://schemas.datacontract.org/2004/07/NotificationHub")]
    public class TextMessage
    {
        [DataMember] public string ID { get; set; }
        [DataMember] public string SendTo { get; set; }
        [DataMember] public string TextData { get; set; }
        [DataMember] public string CompanyName { get; set; }
        [DataMember] public string CompanyID { get; set; }
    }

    [DataContract(Namespace = "http://schemas.datacontract.org/2004/07/NotificationHub")]
    public class EmailMessage
    {
        [DataMember] public string ID { get; set; }
        [DataMember] public string From { get; set; }
        [DataMember] public string FromDisplay { get; set; }
        [DataMember] public string To { get; set; }
        [DataMember] public string Subject { get; set; }
        [DataMember] public string TextBody { get; set; }
        [DataMember] public string HtmlBody { get; set; }
        [DataMember] public bool UseHtmlBody { get; set; }
        [DataMember] public string CompanyName { get; set; }
        [DataMember] public string CompanyID { get; set; }
    }

    [ServiceContract(Name = "INotificationService", Namespace = "http://tempuri.org/")]
    public interface INotificationService
    {
        [OperationContract]
        bool SendTextMessage(TextMessage[] messages, string companyName, string companyID, bool isAutoReminder);

        [OperationContract]
        bool SendEmail(EmailMessage[] messages, string companyName, string companyID);
    }

    [ServiceBehavior(InstanceContextMode = InstanceContextMode.Single, ConcurrencyMode = ConcurrencyMode.Multiple)]
    public class NotificationService : INotificationService
    {
        public static readonly List<EmailMessage> Emails = new List<EmailMessage>();
        public static readonly List<TextMessage> Texts = new List<TextMessage>();
        private readonly string recordFile;

        public NotificationService(string recordFile = null)
        {
            this.recordFile = recordFile;
        }

        public bool SendTextMessage(TextMessage[] messages, string companyName, string companyID, bool isAutoReminder)
        {
            foreach (TextMessage message in messages ?? new TextMessage[0])
            {
                message.CompanyName = companyName;
                message.CompanyID = companyID;
                Record(Texts, message, "text to " + message.SendTo);
            }
            return true;
        }

        public bool SendEmail(EmailMessage[] messages, string companyName, string companyID)
        {
            foreach (EmailMessage message in messages ?? new EmailMessage[0])
            {
                message.CompanyName = companyName;
                message.CompanyID = companyID;
                Record(Emails, message, "email to " + message.To + ": " + message.Subject);
            }
            return true;
        }

        private void Record<T>(List<T> received, T message, string summary)
        {
            lock (received)
            {
                received.Add(message);
            }
            Console.WriteLine(DateTime.Now.ToString("s") + " " + summary);
            if (recordFile == null) return;
            using (var json = new MemoryStream())
            {
                new DataContractJsonSerializer(typeof(T)).WriteObject(json, message);
                lock (this)
                {
                    File.AppendAllText(recordFile, Encoding.UTF8.GetString(json.ToArray()) + Environment.NewLine);
                }
            }
        }

        /// <summary>Opens the hub at address (http://127.0.0.1:port/...) over basic HTTP.</summary>
        public static ServiceHost Open(string address, string recordFile = null)
        {
            var host = new ServiceHost(new NotificationService(recordFile), new Uri(address));
            host.AddServiceEndpoint(typeof(INotificationService), new BasicHttpBinding(), "");
            // Mono's ServiceHost.Open leaves a transaction as the ambient transaction of the thread that
            // opens it: opened on a thread of its own, so the caller's later database work is not enlisted.
            Exception failure = null;
            var opener = new Thread(() => { try { host.Open(); } catch (Exception e) { failure = e; } });
            opener.Start();
            opener.Join();
            if (failure != null) throw failure;
            return host;
        }
    }
}
