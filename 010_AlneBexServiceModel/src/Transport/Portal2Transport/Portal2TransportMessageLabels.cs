/*
 * Label strings for Portal2 payment download and refresh messages. Constant names and values can
 * differ: RefreshOTDocumentsMessagePortal2 holds RefreshOTDocumentsPortal2, and
 * RefreshNewOTPaymentsMessage is the label on the class RefreshNewOTPayments, whose name lacks the
 * suffix.
 */
namespace AlneBex.ServiceModel.Transport.Portal2Transport
{
    public class Portal2TransportMessageLabels
    {
        public Portal2TransportMessageLabels()
        {
        }

        public const string StartUnsyncedPaymentDownload = "StartUnsyncedPaymentDownload";
        public const string StartOldRecurringPaymentDownload = "StartOldRecurringPaymentDownload";
        public const string StartOldPayNowDownload = "StartOldPayNowDownload";

        public const string RefreshOTDocumentsMessagePortal2 = "RefreshOTDocumentsPortal2";
        public const string RefreshOTInvoicesAndPaymentsMessage = "RefreshOTInvoicesAndPayments";

        /// <summary>
        /// Used for the portal2 queued job pool process project
        /// </summary>
        public const string RefreshNewOTPaymentsMessage = "RefreshNewOTPaymentsMessage";
    }
}
