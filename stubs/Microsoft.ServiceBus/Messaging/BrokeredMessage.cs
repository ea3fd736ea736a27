// Stand-in for WindowsAzure.ServiceBus (not served here): a queue message. The body is kept as
// DataContract XML, read once with GetBody<T>; the first line of the stored file is the label.
using System;
using System.IO;
using System.Runtime.Serialization;
using System.Xml;

namespace Microsoft.ServiceBus.Messaging
{
    public class BrokeredMessage
    {
        private string bodyXml;
        private string lockFile;

        public BrokeredMessage()
        {
        }

        public BrokeredMessage(object serializableObject)
        {
            var serializer = new DataContractSerializer(serializableObject.GetType());
            using (var writer = new StringWriter())
            {
                using (var xml = XmlWriter.Create(writer))
                {
                    serializer.WriteObject(xml, serializableObject);
                }
                bodyXml = writer.ToString();
            }
        }

        public string Label { get; set; }

        public bool IsBodyConsumed { get; private set; }

        public T GetBody<T>()
        {
            if (IsBodyConsumed)
            {
                throw new InvalidOperationException("The message body has already been read.");
            }
            IsBodyConsumed = true;
            if (bodyXml == null)
            {
                return default(T);
            }
            using (var reader = XmlReader.Create(new StringReader(bodyXml)))
            {
                return (T)new DataContractSerializer(typeof(T)).ReadObject(reader);
            }
        }

        /// <summary>Removes the received message from its queue; fails when its lock has lapsed.</summary>
        public void Complete()
        {
            if (lockFile == null || !File.Exists(lockFile))
            {
                throw new MessagingException("The message lock was lost; the message was not received or was delivered again.", false, null);
            }
            File.Delete(lockFile);
        }

        internal string Serialize()
        {
            return Uri.EscapeDataString(Label ?? string.Empty) + "\n" + bodyXml;
        }

        internal static BrokeredMessage Deserialize(string text, string lockFile)
        {
            var newline = text.IndexOf('\n');
            var body = text.Substring(newline + 1);
            return new BrokeredMessage
            {
                Label = Uri.UnescapeDataString(text.Substring(0, newline)),
                bodyXml = body.Length == 0 ? null : body,
                lockFile = lockFile,
            };
        }
    }
}
