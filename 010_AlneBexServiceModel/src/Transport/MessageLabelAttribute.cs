/*
 * Tags a message class with the label TransportMessage<TMessage> copies into its MessageLabel.
 */
using System;

namespace AlneBex.ServiceModel.Transport
{
    public class MessageLabelAttribute : Attribute  
    {
        public string MessageLabel { get; private set; }
        public MessageLabelAttribute( string label )
        {
            this.MessageLabel = label;
        }
    }
}
