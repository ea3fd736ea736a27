using System;
using System.IO;
using AlneBex.DAL.Tests;
using AlneBex.DMS.Factory;
using Common.Logging.Simple;
using Ninject;
using Xunit;
using static AlneBex.DAL.Tests.TestEnvironment;

namespace AlneBex.DMS.Tests
{
    /// <summary>
    /// The document store as the portal and queue modules use it: a company whose DMS folder is set
    /// in tblMyCompanyInfo, a file stored for one of its contacts, and the access check made first.
    /// </summary>
    public class DocumentTests
    {
        private static readonly IKernel dms = new StandardKernel(new Composition.MainModule());
        private int companyID = new Random().Next(10000, 1000000);
        private readonly string dmsFolder = Path.Combine(Root, "dms" + Guid.NewGuid().ToString("N"));

        private void NewCompany(string dmsPath)
        {
            Insert("INSERT INTO tblMyCompanyInfo (fldCompanyID, fldCompanyName, fldDocumentManageFoldersPath) VALUES (@p0, @p1, @p2)", companyID, "DMS Co " + companyID, dmsPath);
            Insert("INSERT INTO tblMyCompanyInfo2 (fldCompanyID) VALUES (@p0)", companyID);
        }

        [Fact]
        public void DocumentIsStoredInTheContactsFolderAndReadBack()
        {
            Directory.CreateDirectory(dmsFolder);
            NewCompany(dmsFolder);
            int contactID = Insert("INSERT INTO tblContacts (fldCompanyName, fldCompanyID) VALUES (@p0, @p1)", "Filing Co", companyID);
            var download = Path.Combine(Root, "Return " + companyID + ".pdf");
            File.WriteAllText(download, "signed return");

            var docManager = dms.Get<IDocManagerFactory>().GetOrCreate(companyID);
            var document = docManager.AddNew(new FileInfo(download));
            document.DocumentPath = download;
            document.DocumentDate = DateTime.Now;
            document.FileName = Path.GetFileName(download);
            document.FileExtension = ".pdf";
            document.FileType = docManager.GetFileTypeDescription(".pdf");
            document.ContactID = contactID;
            document.EmployeeID = 0;
            document.NeedsMoved = true;
            docManager.Save(document);

            Assert.NotEqual(0, document.DocumentID);
            var stored = Path.Combine(dmsFolder, "Filing Co", Path.GetFileName(download));
            Assert.Equal("signed return", File.ReadAllText(stored));
            Assert.False(File.Exists(download));
            var read = dms.Get<IDocManager>().Get(document.DocumentID);
            Assert.Equal(contactID, read.ContactID);
            Assert.Equal(stored, read.PhysicalLocation.Replace('\\', '/'));
            // moved into the company's document folder, the file is found there and its path mended
            var moved = Path.Combine(dmsFolder, Path.GetFileName(download));
            File.Move(stored, moved);
            Assert.Equal(moved, dms.Get<IDocManager>().Get(document.DocumentID).DocumentPath.Split('#')[1].Replace('\\', '/'));
        }

        [Fact]
        public void DmsAccessNeedsAWritableFolderFromTheSettings()
        {
            var logger = new NoOpLogger();
            string message = null;
            Directory.CreateDirectory(dmsFolder);
            NewCompany(dmsFolder);
            Assert.True(DMSCheck.CheckDMSAccess(companyID, logger, ref message));
            Assert.Null(message);
            Assert.Empty(Directory.GetFiles(dmsFolder));
        }

        [Fact]
        public void DmsAccessFailsWithoutAPathOrFolder()
        {
            var logger = new NoOpLogger();
            string message = null;
            NewCompany(null);
            Assert.False(DMSCheck.CheckDMSAccess(companyID, logger, ref message));
            Assert.StartsWith("The DMS path is not set.", message);

            companyID += 1;
            NewCompany(dmsFolder);
            Assert.False(DMSCheck.CheckDMSAccess(companyID, logger, ref message));
            Assert.StartsWith("Failed to check if OTX has write access to the DMS.", message);
        }
    }
}
