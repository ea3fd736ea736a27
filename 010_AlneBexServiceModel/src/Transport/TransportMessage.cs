/*
 * Envelope holding a label, target client type and reply Guid, with a generic subclass adding a
 * typed payload whose attribute supplies the label.
 */
using System;
using System.Reflection;

namespace AlneBex.ServiceModel.Transport
{
    [Serializable]
    public class TransportMessage
    {
        public string MessageLabel { get; set; }
        public TransportClientType To { get; set; }
        public Guid RespondBackTo { get; set; }
    }

    [Serializable]
    public class TransportMessage<TMessage> : TransportMessage
    {
        TMessage message;
        public TMessage Message 
        {
            get 
            {
                return message;
            }
            set 
            {
                this.message = value;
                // Reads the runtime type's attribute; a null value throws on GetType, and a type
                // lacking the attribute keeps the old label.
                var messageLabelAttr = 
                    message.GetType().GetCustomAttribute(typeof(MessageLabelAttribute)) as MessageLabelAttribute;
                if ( messageLabelAttr != null) 
                {
                    this.MessageLabel = messageLabelAttr.MessageLabel;
                }
            }
        }
    }
}
