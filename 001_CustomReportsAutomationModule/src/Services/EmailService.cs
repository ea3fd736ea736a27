/*
 * Sends report emails over SMTP. The mail server, port and login come from registry values with
 * fallbacks and are read once, when the instance is built; the module binds the service as a
 * singleton, so this happens once per kernel. The constructor also fetches the customer identifier
 * and builds the report automation template, whose HTML body and subject every SendEmail call
 * reuses. SendEmail mails a given attachment, and SendErrorEmail mails fixed text plus the
 * module's log file when it exists. Both methods catch every exception and only log it, so callers
 * never see a failure.
 */
using Common.Logging;
using System;
using System.IO;
using System.Net;
using System.Net.Mail;
using LinqLayer;
using Microsoft.Win32;

namespace CustomReportsAutomation.Module.Services
{
    public class EmailService : IEmailService
    {
        private const string applicationID = @"<APPLICATION_ID>";
        // The mail relay and its login: the values SmtpServer, SmtpPort, SmtpUser and SmtpPassword
        // under Software\Dormetro\SecAttr (current user, then local machine) where set.
        private readonly string smtpServer = MailSetting("SmtpServer", @"smtp.sendgrid.net");
        private const string senderAddress = @"No-Reply@pelrinor.com";
        /// <summary>
        /// A SmtpPort value that is not a number makes int.Parse throw during construction, so the
        /// service cannot be created.
        /// </summary>
        private readonly int smptPort = int.Parse(MailSetting("SmtpPort", "587"));
        private readonly string userName = MailSetting("SmtpUser", @"apikey");
        private readonly string password = MailSetting("SmtpPassword", "<SENDGRID_API_KEY>");
        private readonly ILog _logger;
        private ITemplate template;
        private string customerIdentifier = string.Empty;
        private string logsLocation = string.Empty;

        public EmailService(ILoggerFactoryAdapter loggerFactory)
        {
            _logger = loggerFactory.GetLogger(GetType());
            customerIdentifier = ReportUtility.GetCustomerIdentifier();
            var replaceData = new TemplateData();
            replaceData.Add("company_id", ReportUtility.GetMainCompanyOfficeID());
            template = TemplateGeneratorManager.CreateEmail(-1, string.Empty, TemplateTypes.ReportAutomation, replaceData, false);
            // The log path lies under the user's temp folder, and SendErrorEmail attaches the file
            // only if it exists at send time.
            logsLocation = Path.Combine(Path.GetTempPath(), "PelriNor\\OTX_Logs\\CustomReportsAutomation.Module.txt");
        }

        /// <summary>
        /// Creates and sends an email messange using the given attachment
        /// </summary>
        /// <param name="toAddress">The email message recipient email</param>
        /// <param name="attachment">The attachment to include in the email message</param>
        public void SendEmail(string toAddress, Attachment attachment)
        {
            try
            {
                _logger.Trace("[Email Service] Creating email message.");

                AlternateView htmlView = AlternateView.CreateAlternateViewFromString(template.HTMLBody, null, "text/html");
                var message = new MailMessage();
                message.AlternateViews.Add(htmlView);
                message.From = new MailAddress(senderAddress);
                // Recipients are separated by ';', so two entries give two To addresses. An empty
                // entry, such as one left by a trailing ';', makes MailAddress throw, and the
                // catch below abandons the whole send.
                foreach (var email in toAddress.Split(';'))
                {
                    message.To.Add(new MailAddress(email));
                }

                message.Subject = template.Subject;
                // The caller's attachment is added as is; apart from the template's HTML view, it
                // is the only content of the message.
                message.Attachments.Add(attachment);

                _logger.Trace($"[Email Service] Sending email message to the following emails: {string.Join(", ", toAddress.Split(';'))}");

                // A new client is built for each send, using the settings read at construction, so
                // registry changes apply only to a new service instance.
                var mailClient =
                    new SmtpClient(smtpServer, smptPort)
                    {
                        Credentials = new NetworkCredential(userName, password)
                    };
                mailClient.Send(message);

                _logger.Trace($"[Email Service] Email message successfully sent.");
            }
            catch (Exception error)
            {
                // Failures are logged at Debug level and swallowed; the method returns normally
                // whether or not the mail went out.
                _logger.Debug("[Email Service] Error when creating or sending email.", error);
            }
        }

        /// <summary>
        /// Sends an email message indicating an error was encountered when generating the requested report.
        /// This email also contains a log of the error encountered. 
        /// </summary>
        /// <param name="toAddress">The email message recipient email.</param>
        public void SendErrorEmail(string toAddress)
        {
            try
            {
                _logger.Trace("[Email Service] Creating email message.");

                var message = new MailMessage();
                message.From = new MailAddress(senderAddress);

                foreach (var email in toAddress.Split(';'))
                {
                    message.To.Add(new MailAddress(email));
                }

                message.Subject = "Error Encountered When Generating Requested Report.";
                message.Body = "There was an error encountered when trying to generate your requested report. Please forward this email to PelriNor support for assistance.";
                message.IsBodyHtml = false;
                // When no log file exists, the error email still goes out, just without an
                // attachment.
                if (File.Exists(logsLocation))
                {
                    message.Attachments.Add(new Attachment(logsLocation));
                }

                _logger.Trace($"[Email Service] Sending error email message to the following emails: {string.Join(", ", toAddress.Split(';'))}");

                var mailClient =
                    new SmtpClient(smtpServer, smptPort)
                    {
                        Credentials = new NetworkCredential(userName, password)
                    };
                mailClient.Send(message);

                _logger.Trace($"[Email Service] Error email message successfully sent.");
            }
            catch (Exception error)
            {
                _logger.Debug("[Email Service] Error when creating or sending error email.", error);
            }
        }

        private static string MailSetting(string name, string defaultValue)
        {
            // One reader at a time: Mono's registry loses values read while another thread opens
            // and closes the same key.
            lock (typeof(Registry))
            {
                using (var user = Registry.CurrentUser.OpenSubKey(@"Software\Dormetro\SecAttr"))
                using (var machine = Registry.LocalMachine.OpenSubKey(@"Software\Dormetro\SecAttr"))
                {
                    // The current user's value wins over the local machine's. A missing key gives
                    // null through ?., and a value that is not a string, such as a DWORD, becomes
                    // null through as, so the default is used.
                    return (user?.GetValue(name) ?? machine?.GetValue(name)) as string ?? defaultValue;
                }
            }
        }
    }
}
