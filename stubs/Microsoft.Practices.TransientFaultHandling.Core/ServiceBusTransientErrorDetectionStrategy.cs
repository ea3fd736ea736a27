// Stand-in for the transient fault handling application block (not served here): which Service
// Bus errors are worth another try.
using System;
using Microsoft.Practices.TransientFaultHandling;
using Microsoft.ServiceBus.Messaging;

namespace Microsoft.Practices.EnterpriseLibrary.WindowsAzure.TransientFaultHandling.ServiceBus
{
    public class ServiceBusTransientErrorDetectionStrategy : ITransientErrorDetectionStrategy
    {
        public bool IsTransient(Exception ex)
        {
            return (ex is MessagingException messaging && messaging.IsTransient) || ex is TimeoutException;
        }
    }
}
