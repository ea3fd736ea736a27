/*
 * Sends a report email with one attachment, or an error notice.
 */
namespace CustomReportsAutomation.Module.Services
{
    public interface IEmailService
    {
        void SendEmail(string toAddress, System.Net.Mail.Attachment attachment);
        void SendErrorEmail(string toAddress);
    }
}
