using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using AlneBex.DMS;
using Newtonsoft.Json;
using PortalServiceModel.ViewModels;
using QueueHandler.Module.Classes;
using QueueHandler.Module.Enums;
using QueueHandler.Module.Ioc;
using QueueHandler.Module.Modules.Queue_Jobs_Module;
using Xunit;
using static QueueHandler.Module.Tests.TestEnvironment;

namespace QueueHandler.Module.Tests
{
    /// <summary>The module started as the service starts it, its first pass over the queue done.</summary>
    public sealed class RunningModule : IDisposable
    {
        private readonly QueueHandlersStartUpModule module = Get<QueueHandlersStartUpModule>();

        public RunningModule()
        {
            module.Initialize();
            Thread.Sleep(5000);
        }

        public void Dispose() => module.Uninitialize();
    }

    /// <summary>
    /// Job requests off the cloud queue through the module's handler, each worked through by its
    /// processor while the module runs, against the SQL Server stand-in.
    /// </summary>
    public class JobRequestTests : IClassFixture<RunningModule>
    {
        private static bool Queued(QueueJobType type) => Get<IQueueJobsModule>().GetQueueJobs(type).Count > 0;

        [Fact]
        public void SignedDocumentIsFiledFromCloudStorage()
        {
            var (contactID, _) = NewContact(Unique("Signer Co"));
            int esignID = Insert("INSERT INTO ESignatureInfo (ContactID, DocumentName, SignedDocumentID) VALUES (@p0, 'Engagement.pdf', 0)", contactID);
            if (Convert.ToInt32(Scalar("SELECT COUNT(*) FROM ESignatureSettings WHERE CompanyID = 0")) == 0)
                Insert("INSERT INTO ESignatureSettings (CompanyID, Download, TemplateDownload) VALUES (0, 1, 0)");
            Scalar("UPDATE ESignatureSettings SET Download = 1 WHERE CompanyID = 0");
            // The signed file as the e-signature service leaves it in the account's container.
            var objectName = "signed/" + Guid.NewGuid().ToString("N") + ".pdf";
            var stored = Path.Combine(Path.GetTempPath(), "CloudFiles", "queue-tests", "eSignatureFileContainer", "signed", Path.GetFileName(objectName));
            Directory.CreateDirectory(Path.GetDirectoryName(stored));
            File.WriteAllText(stored, "signed letter");
            var fileName = Unique("Engagement") + ".pdf";
            var signer = new { FullName = "Ann Client", Email = "ann@client.test", Date = DateTime.UtcNow };

            // The type is matched in lower case.
            Assert.True(Send(TestEnvironment.Kernel, "ESIGNATURE_COMPLETE", new Dictionary<string, string>
            {
                ["esignature_object"] = JsonConvert.SerializeObject(new ESignatureObject { id = 77, reference_id = esignID, file_name = fileName, file_path = objectName }),
                ["esignature_status"] = "5",
                ["notification_time"] = DateTime.UtcNow.Ticks.ToString(),
                ["viewed_by"] = "[]",
                ["consented"] = "[]",
                ["signed_by"] = JsonConvert.SerializeObject(new[] { signer }),
                ["declined_by"] = "",
                ["emailed_to"] = "",
                ["signer_count"] = "1",
            }));

            Assert.True(WaitFor(() => Convert.ToInt32(Scalar("SELECT SignedDocumentID FROM ESignatureInfo WHERE ID = @p0", esignID)) != 0));
            var document = Get<IDocManager>().Get(Convert.ToInt32(Scalar("SELECT SignedDocumentID FROM ESignatureInfo WHERE ID = @p0", esignID)));
            Assert.Equal(contactID, document.ContactID);
            Assert.Equal(Path.GetFileNameWithoutExtension(fileName) + " (Signed).pdf", document.FileName);
            Assert.Equal("signed letter", File.ReadAllText(document.PhysicalLocation));
            Assert.Equal(new object[] { true, 77 }, new[] { Scalar("SELECT Completed FROM ESignatureInfo WHERE ID = @p0", esignID), Scalar("SELECT ESignatureID FROM ESignatureInfo WHERE ID = @p0", esignID) });
            Assert.True(WaitFor(() => !Queued(QueueJobType.ESignDocumentImport)));
        }

        [Fact]
        public void RemoteQuestionnaireIsDownloadedIntoTheDocumentStore()
        {
            var (contactID, _) = NewContact(Unique("Questioned Co"));
            var download = Path.Combine(Root, Unique("answers") + ".pdf");
            File.WriteAllText(download, "questionnaire answers");
            var fileName = Unique("Intake") + ".pdf";

            Assert.True(Send(TestEnvironment.Kernel, "remote_questionnaire_import", new Dictionary<string, string>
            {
                ["file_name"] = fileName,
                ["file_url"] = new Uri(download).AbsoluteUri,
                ["local_contact_ID"] = contactID.ToString(),
            }));

            Assert.True(WaitFor(() => Scalar("SELECT fldDocumentID FROM tblDocuments WHERE fldDocumentFileName = @p0", fileName) != null));
            var document = Get<IDocManager>().Get(Convert.ToInt32(Scalar("SELECT fldDocumentID FROM tblDocuments WHERE fldDocumentFileName = @p0", fileName)));
            Assert.Equal(contactID, document.ContactID);
            Assert.Equal("questionnaire answers", File.ReadAllText(document.PhysicalLocation));
            Assert.True(WaitFor(() => !Queued(QueueJobType.RemoteQuestionnaireImport)));
        }

        [Fact]
        public void ContactUpdateFromThePortalIsQueuedForReview()
        {
            var (contactID, taxEntityID) = NewContact(Unique("Moved Co"), officeID: 3);

            Assert.True(Send(TestEnvironment.Kernel, "contact_updated", new Dictionary<string, string>
            {
                ["tax_entity_dto"] = JsonConvert.SerializeObject(new UpdateTaxEntityDTO { ID = taxEntityID, FileAs = "Moved Co Ltd", City = "Springfield", Email = "office@moved.test" }),
            }));

            Assert.True(WaitFor(() => Scalar("SELECT fldCompanyName FROM tblContactUpdateQueue WHERE ContactID = @p0", contactID) != null));
            Assert.Equal(new object[] { "Moved Co Ltd", "Springfield", "office@moved.test", 3 },
                new[] { "fldCompanyName", "fldCity", "fldEmailAddress", "fldOfficeID" }.Select(column => Scalar($"SELECT {column} FROM tblContactUpdateQueue WHERE ContactID = @p0", contactID)));
            Assert.True(WaitFor(() => !Queued(QueueJobType.ContactUpdated)));
        }

        [Fact]
        public void PayerIDIsSavedOnTheContactOfTheTaxEntity()
        {
            var (contactID, taxEntityID) = NewContact(Unique("Payer Co"));

            Assert.True(Send(TestEnvironment.Kernel, "update_apx_payer_id", new Dictionary<string, string>
            {
                ["update_apx_payer_id_dto"] = JsonConvert.SerializeObject(new UpdateAPXPayerIDDTO { PayerID = "PAYER-" + taxEntityID, TaxEntityID = taxEntityID }),
            }));

            Assert.True(WaitFor(() => "PAYER-" + taxEntityID == (string)Scalar("SELECT APXPayerID FROM tblContacts WHERE fldContactID = @p0", contactID)));
            Assert.True(WaitFor(() => !Queued(QueueJobType.UpdateAPXPayerID)));
        }

        [Fact]
        public void WhatIsNoJobRequestIsLeftOnTheCloudQueue()
        {
            var before = File.Exists(QueueFile()) ? File.ReadAllText(QueueFile()) : null;
            var parameters = new Dictionary<string, string> { ["tax_entity_dto"] = "{}" };

            // A job type the module has no processor for, a request without parameters and another label.
            Assert.False(Send(TestEnvironment.Kernel, "client_walk_in", parameters));
            Assert.False(Send(TestEnvironment.Kernel, "contact_updated", new Dictionary<string, string>()));
            Assert.False(Send(TestEnvironment.Kernel, "contact_updated", parameters, "/portal_payment/"));

            Assert.Equal(before, File.Exists(QueueFile()) ? File.ReadAllText(QueueFile()) : null);
        }
    }
}
