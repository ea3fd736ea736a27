using Microsoft.ServiceBus.Messaging;

namespace AlneBex.Client.Queue
{
    /// <summary>
    /// Caches the body because a BrokeredMessage body can be read only once.
    /// </summary>
    public class BrokeredWrapper
    {
        public BrokeredWrapper(BrokeredMessage message)
        {
            Message = message;
        }

        private string body;

        public string Body
        {
            get
            {
                // After the first read IsBodyConsumed is true and the cached string is returned;
                // if the body was consumed elsewhere first, this returns null.
                if (!Message.IsBodyConsumed)
                {
                    body = Message.GetBody<string>();
                }
                return this.body;
            }
        }

        public string Label => Message.Label;

        public BrokeredMessage Message { get; private set; }

        public void Complete()
        {
            Message.Complete();
        }
    }
}
