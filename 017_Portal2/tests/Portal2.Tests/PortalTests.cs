using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Threading;
using LinqLayer;
using Portal2.Services;
using PortalApi;
using PortalServiceModel.ViewModels;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Portal2.Tests
{
    /// <summary>
    /// The portal client as the programs reach it (Manager.Instance, built through Portal2Bootstrapper
    /// with the registry's Portal2Endpoint + "/api") against the portal stand-in, started here on a
    /// free port, and the SQL Server stand-in (127.0.0.1, port STANDIN_PORT or 14330) holding
    /// LinqLayer's schema. Each test has a new portal, on which the firm signs up first.
    /// </summary>
    public class PortalTests : IDisposable
    {
        private readonly PortalServer portal;
        private readonly IManager manager;

        static PortalTests()
        {
            RegistrySettings.UseFakeReg = true;
            Utility.ForceOverrideSQLConnectionString($"Data Source=127.0.0.1,{Environment.GetEnvironmentVariable("STANDIN_PORT") ?? "14330"};Initial Catalog=PelriNorPro;User ID=sa;Password=secret");
            // The database as the program installs it.
            Utility.SetupLogger();
            Utility.DisableUI = true;
            SilentDatabaseUpdate.DoUpdates();
            if (Scalar("SELECT COUNT(*) FROM tblMyCompanyInfo2 WHERE fldCompanyID = 0").Equals(0))
            {
                Scalar("INSERT INTO tblMyCompanyInfo (fldCompanyID, fldCompanyName) VALUES (0, 'Smith CPA')");
                Scalar("INSERT INTO tblMyCompanyInfo2 (fldCompanyID) VALUES (0)");
            }
            // The firm's account number, and the tax region a contact's first save gives it.
            Scalar("UPDATE tblMyCompanyInfo2 SET prodCode = ISNULL(prodCode, '40417'), DefaultTaxRegionID = ISNULL(DefaultTaxRegionID, 1) WHERE fldCompanyID = 0");
        }

        public PortalTests()
        {
            var free = new TcpListener(IPAddress.Loopback, 0);
            free.Start();
            portal = new PortalServer(((IPEndPoint)free.LocalEndpoint).Port);
            free.Stop();
            portal.Start();
            RegistrySettings.SetRegistryValue("Portal2Endpoint", portal.Address);
            typeof(Manager).GetField("_instance", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, null);
            manager = Manager.Instance;

            MyCompany company = MyCompany.get_Cache(0);
            company.MyCompany2.Portal2SubDomain = "smithcpa";
            manager.CreateFirm(company);
        }

        public void Dispose()
        {
            portal.Dispose();
        }

        [Fact]
        public void FirmSignsInWithTheApiKeySavedToSql()
        {
            Assert.Equal(portal.Firms.Single().APIKey, Scalar("SELECT Portal2APIKey FROM tblMyCompanyInfo2 WHERE fldCompanyID = 0"));
            Assert.True(manager.IsPortal2Authenticated().Result);
            Assert.Equal("smithcpa", manager.GetFirmSubDomain());
        }

        [Fact]
        public void ClientAndPortalUserAreCreatedAndUpdated()
        {
            int contactID = NewContact();
            using (var contacts = new ContactManager(contactID, ContactManager.ID_Type.ContactID, -1))
            {
                Contact contact = contacts.First();
                Assert.True(manager.CreateTaxEntity(contact));
                var client = portal.Firms.Single().TaxEntities.Single();
                Assert.Equal(client.ID, Scalar("SELECT TaxEntityID FROM tblContacts WHERE fldContactID = @p0", contactID));
                Assert.Equal("5551234567", client.WorkPhone);

                contact.WorkPhone = "+1 (555) 765-4321";
                Assert.True(manager.UpdateTaxEntity(contact));
                Assert.Equal("+15557654321", portal.Firms.Single().TaxEntities.Single().WorkPhone);

                Assert.True(manager.CreateUser("ann@example.com", "Ann", "Lee"));
                Assert.True(manager.LinkUserToTaxEntity(client.ID, "ann@example.com"));
                Assert.True(manager.CreateUser("ann@example.com", "Ann", "Grey"));
                Assert.Equal("Grey", manager.GetAllUsers(client.ID).Single().LastName);
                Assert.Equal(client.ID, manager.GetTaxEntityUsersForUser("ann@example.com").Single().TaxEntity_ID);
            }
        }

        [Fact]
        public void DocumentIsUploadedListedDownloadedAndDeleted()
        {
            int taxEntityID = TaxEntityOf(NewClient());
            string file = NewFile("return.pdf", "%PDF-1.4 tax return");

            DocumentDTO sent = manager.CreateDocument(new FileInfo(file), taxEntityID, 0, "return.pdf", ".pdf", false, 2023, 0);
            DocumentDTO listed = manager.GetAllDocuments(taxEntityID).Single();
            Assert.Equal(sent.ID, listed.ID);
            Assert.Equal(2023, listed.Year);
            Assert.Null(listed.Project_ID);
            using (var download = new MemoryStream())
            {
                using (Stream stream = manager.DownloadDocument(listed.DownloadURL))
                    stream.CopyTo(download);
                Assert.Equal(File.ReadAllBytes(file), download.ToArray());
            }

            Assert.True(manager.DeleteDocument(taxEntityID, sent.ID));
            Assert.Empty(manager.GetAllDocuments(taxEntityID));
        }

        [Fact]
        public void InvoiceAndPdfUploadWritesThePortalIdBackToTheInvoice()
        {
            int contactID = NewClient();
            int invoiceID = NewInvoice(contactID);
            string pdf = NewFile("invoice.pdf", "%PDF-1.4 invoice 1001");
            int portalID = UploadInvoice(contactID, invoiceID, pdf);
            PortalInvoice stored = portal.Firms.Single().Invoices.Single();
            Assert.Equal(stored.Details.ID, portalID);
            Assert.Equal(1001, stored.Details.InvoiceNumber);
            Assert.Equal(File.ReadAllBytes(pdf), stored.PDF);

            // Gone from the portal: the update creates it again, with the whole PDF.
            Assert.True(manager.DeleteInvoice(TaxEntityOf(contactID), portalID));
            using (var invoices = new InvoiceManager(contactID, invoiceID))
            using (FileStream stream = File.OpenRead(pdf))
                Assert.True(manager.UpdateInvoiceAndPDF(invoices.First(), stream));
            stored = portal.Firms.Single().Invoices.Single();
            Assert.Equal(stored.Details.ID, Scalar("SELECT Portal2ID FROM tblInvoice WHERE fldInvoiceID = @p0", invoiceID));
            Assert.Equal(File.ReadAllBytes(pdf), stored.PDF);
        }

        [Fact]
        public void PaymentsMadeOnThePortalAreReadBackUnlessAlreadyRecorded()
        {
            int contactID = NewClient();
            int invoiceID = NewInvoice(contactID);
            int portalInvoiceID = UploadInvoice(contactID, invoiceID, NewFile("invoice.pdf", "%PDF-1.4"));
            var applications = portal.Firms.Single().PaymentApplications;
            applications.Add(new PaymentApplicationDTO { ID = portalInvoiceID + 1000, InvoiceID = portalInvoiceID, PaymentAmount = 125.50m, APXPaymentInfo = "{\"confirmation_number\":\"C-1\"}", AppliedDate = new DateTime(2024, 3, 6) });
            applications.Add(new PaymentApplicationDTO { ID = portalInvoiceID + 1001, InvoiceID = portalInvoiceID, PaymentAmount = 10m, AppliedDate = new DateTime(2024, 3, 7) });
            Insert("INSERT INTO tblPaymentInvoice (fldPIInvoiceID, fldPIAmount, Portal2ID) VALUES (@p0, 10, @p1)", invoiceID, portalInvoiceID + 1001);

            var payment = manager.GetNewPaymentApplications().Single();
            Assert.Equal(portalInvoiceID + 1000, payment.Id);
            Assert.Equal(125.50m, payment.Amount);
            Assert.Equal("APX", payment.Source);
            Assert.Equal("{\"confirmation_number\":\"C-1\"}", payment.Info);
            Assert.Equal(TaxEntityOf(contactID), payment.UserId);
            Assert.Equal(portalInvoiceID, payment.Applications.Single().InvoiceId);
        }

        [Fact]
        public void PaymentUploadRetriedAfterAFailedInvoiceCreatesNoApplicationTwice()
        {
            int contactID = NewClient();
            int sentInvoiceID = NewInvoice(contactID);
            UploadInvoice(contactID, sentInvoiceID, NewFile("invoice.pdf", "%PDF-1.4"));
            int newInvoiceID = NewInvoice(contactID);
            int paymentID = Insert("INSERT INTO tblPayment (fldPaymentContactID, fldPaymentAmount, fldPaymentDate) VALUES (@p0, 300, @p1)", contactID, new DateTime(2024, 3, 6));
            foreach (int invoiceID in new[] { sentInvoiceID, newInvoiceID })
                Insert("INSERT INTO tblPaymentInvoice (fldPIInvoiceID, fldPIPaymentID, fldPIAmount, fldPIDate) VALUES (@p0, @p1, 150, @p2)", invoiceID, paymentID, new DateTime(2024, 3, 6));
            // The second invoice's PDF is not written yet at the first try.
            string pdf = Path.Combine(Path.GetDirectoryName(NewFile("a.txt", "")), "invoice2.pdf");

            using (var payments = new PaymentManager(contactID, paymentID))
            {
                Assert.False(manager.UploadPayment(payments.First(), invoice => File.OpenRead(pdf), contact => { }, invoice => { }));
                File.WriteAllText(pdf, "%PDF-1.4");
                Assert.True(manager.UploadPayment(payments.First(), invoice => File.OpenRead(pdf), contact => { }, invoice => { }));
            }
            Assert.Equal(2, portal.Firms.Single().PaymentApplications.Count);
        }

        [Fact]
        public void RemoteQuestionnaireIsSentAndDownloaded()
        {
            int choiceID = Insert("INSERT INTO PortalQuestionnaireChoices (Xml) VALUES (@p0)", OtpXMLSerializer.ToXMLString(new ChoiceObject { Display = "Yes" }));
            int questionID = Insert("INSERT INTO PortalQuestionnaireQuestions (Xml) VALUES (@p0)",
                OtpXMLSerializer.ToXMLString(new QuestionObject { Display = "Did you marry this year?", Choices = { new ChoiceDetails { ID = choiceID } } }));
            int questionnaireID = Insert("INSERT INTO PortalQuestionnaires (Xml) VALUES (@p0)",
                OtpXMLSerializer.ToXMLString(new QuestionnaireObject { Title = "Tax organizer", Questions = { new QuestionDetails { ID = questionID } } }));

            var sent = manager.CreateRemoteQuestionnaire(questionnaireID, new List<CreateRemoteQuestionnaireRecipientDTO>
            {
                new CreateRemoteQuestionnaireRecipientDTO { LocalContactID = 12, Email = "ann@example.com" }
            }).Single();
            Assert.Equal(12, sent.LocalContactID);
            using (var reader = new StreamReader(manager.DownloadDocument(sent.URL)))
            {
                string questionnaire = reader.ReadToEnd();
                Assert.Contains("Tax organizer", questionnaire);
                Assert.Contains("Did you marry this year?", questionnaire);
                Assert.Contains("\"Yes\"", questionnaire);
                Assert.Contains("ann@example.com", questionnaire);
            }
            Assert.Throws<QuestionnaireNotFoundException>(() => manager.CreateQuestionnairePreview(-1));
        }

        [Fact]
        public void TokenIsRenewedBeforeThePortalLetsItLapse()
        {
            portal.TokenLifetime = TimeSpan.FromSeconds(1);
            Assert.True(manager.CreateUser("ann@example.com", "Ann", "Lee"));
            Thread.Sleep(1500);
            Assert.Equal("ann@example.com", manager.GetAllUsersByFirm().Single().Email);
        }

        [Fact]
        public void RefusedSignInLeavesTheInvoiceUnsent()
        {
            int contactID = NewClient();
            int invoiceID = NewInvoice(contactID);
            Scalar("UPDATE tblMyCompanyInfo2 SET Portal2APIKey = 'revoked' WHERE fldCompanyID = 0");
            typeof(Manager).GetField("_instance", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, null);
            IManager restarted = Manager.Instance;

            Assert.False(restarted.IsPortal2Authenticated().Result);
            using (var invoices = new InvoiceManager(contactID, invoiceID))
            using (FileStream stream = File.OpenRead(NewFile("invoice.pdf", "%PDF-1.4")))
                Assert.False(restarted.CreateInvoice(invoices.First(), stream));
            Assert.Null(Scalar("SELECT Portal2ID FROM tblInvoice WHERE fldInvoiceID = @p0", invoiceID));
            Assert.Empty(portal.Firms.Single().Invoices);
        }

        private static int NewContact()
        {
            return Insert("INSERT INTO tblContacts (fldCompanyName, fldFirstName, fldLastName, fldCompanyID, fldCurrent, fldWorkPhone) VALUES ('Lee, Ann', 'Ann', 'Lee', 0, 1, '(555) 123-4567')");
        }

        /// <summary>A contact that is also a client (tax entity) on the portal.</summary>
        private int NewClient()
        {
            int contactID = NewContact();
            using (var contacts = new ContactManager(contactID, ContactManager.ID_Type.ContactID, -1))
                Assert.True(manager.CreateTaxEntity(contacts.First()));
            return contactID;
        }

        private static int TaxEntityOf(int contactID)
        {
            return Convert.ToInt32(Scalar("SELECT TaxEntityID FROM tblContacts WHERE fldContactID = @p0", contactID));
        }

        private static int NewInvoice(int contactID)
        {
            return Insert("INSERT INTO tblInvoice (fldInvoiceContactID, fldInvoiceNumber, fldInvoiceDate, fldInvoiceAmount) VALUES (@p0, 1001, @p1, 250)", contactID, new DateTime(2024, 3, 5));
        }

        /// <summary>Uploads the invoice with its PDF and returns the portal ID written back to it.</summary>
        private int UploadInvoice(int contactID, int invoiceID, string pdf)
        {
            using (var invoices = new InvoiceManager(contactID, invoiceID))
            using (FileStream stream = File.OpenRead(pdf))
                Assert.True(manager.CreateInvoice(invoices.First(), stream));
            return Convert.ToInt32(Scalar("SELECT Portal2ID FROM tblInvoice WHERE fldInvoiceID = @p0", invoiceID));
        }

        private static string NewFile(string name, string content)
        {
            string folder = Path.Combine(Path.GetTempPath(), "Portal2Tests", Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            File.WriteAllText(Path.Combine(folder, name), content);
            return Path.Combine(folder, name);
        }

        /// <summary>Runs one statement with @p0, @p1 ... and returns its first value (null for none or NULL).</summary>
        private static object Scalar(string sql, params object[] values)
        {
            using (var connection = new SqlConnection(Utility.GetSQLConnectionString(30)))
            using (var command = new SqlCommand(sql, connection))
            {
                for (int i = 0; i < values.Length; i++)
                    command.Parameters.AddWithValue("@p" + i, values[i]);
                connection.Open();
                object value = command.ExecuteScalar();
                return value is DBNull ? null : value;
            }
        }

        private static int Insert(string sql, params object[] values)
        {
            return Convert.ToInt32(Scalar(sql + " SELECT CONVERT(int, SCOPE_IDENTITY())", values));
        }
    }
}
