using System.Collections.Generic;
using System.IO;
using System.Linq;
using Newtonsoft.Json;
using PortalServiceModel.ViewModels;
using QueueHandler.Module.Classes;
using QueueHandler.Module.Enums;
using QueueHandler.Module.Ioc;
using Xunit;
using static QueueHandler.Module.Tests.TestEnvironment;

namespace QueueHandler.Module.Tests
{
    public class QueueFileTests
    {
        private static List<QueueJob> JobsInFile(string marker) =>
            JsonConvert.DeserializeObject<List<QueueJob>>(File.ReadAllText(QueueFile())).Where(x => x.JSONParams.Contains(marker)).ToList();

        [Fact]
        public void JobStoredWhileStoppedIsWorkedThroughAfterARestart()
        {
            var (contactID, taxEntityID) = NewContact(Unique("Restart Co"));

            // Taken off the cloud queue while the processors are not running: it waits in the file.
            Assert.True(Send(NewKernel(), "contact_updated", new Dictionary<string, string>
            {
                ["tax_entity_dto"] = JsonConvert.SerializeObject(new UpdateTaxEntityDTO { ID = taxEntityID, FileAs = "Restart Co Ltd" }),
            }));
            var stored = JobsInFile(taxEntityID.ToString()).Single();
            Assert.Equal(new object[] { QueueJobType.ContactUpdated, QueueJobStatus.Issued }, new object[] { stored.JobType, stored.JobStatus });

            // The service started again builds a new kernel and module.
            var module = NewKernel().Get<QueueHandlersStartUpModule>();
            module.Initialize();
            try
            {
                Assert.True(WaitFor(() => "Restart Co Ltd" == (string)Scalar("SELECT fldCompanyName FROM tblContactUpdateQueue WHERE ContactID = @p0", contactID)));
                Assert.True(WaitFor(() => JobsInFile(taxEntityID.ToString()).Count == 0));
            }
            finally
            {
                module.Uninitialize();
            }
        }

        [Fact]
        public void AQueueFileThatCannotBeReadIsNotOverwritten()
        {
            string file = QueueFile(), unreadable = "[{\"ID\":45000.5,\"JobType\":2,\"JSONParams\":\"{\\\"tax_entity_dto\\\":";
            Directory.CreateDirectory(Path.GetDirectoryName(file));
            string before = File.Exists(file) ? File.ReadAllText(file) : "[]";
            // Left cut short, as by a write that did not finish.
            File.WriteAllText(file, unreadable);
            try
            {
                bool handled = false;
                try { handled = Send(NewKernel(), "contact_updated", new Dictionary<string, string> { ["tax_entity_dto"] = "{}" }); } catch (JsonException) { }

                Assert.False(handled);
                Assert.Equal(unreadable, File.ReadAllText(file));
            }
            finally
            {
                File.WriteAllText(file, before);
            }
        }
    }
}
