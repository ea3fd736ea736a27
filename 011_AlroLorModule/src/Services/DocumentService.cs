using System;
using System.IO;
using System.Linq;
using Common.Logging;
using AlneBex.DMS;

namespace AlroLor.Module.Services
{
    public class DocumentService : IDocumentService
    {
        private readonly ILog _logger;
        private readonly IDocManager _docManager;

        public DocumentService(ILoggerFactoryAdapter loggerFactory, IDocManager docManager)
        {
            _logger = loggerFactory.GetLogger(GetType());
            _docManager = docManager;
        }

        /// <summary>
        /// The file goes in the contact's document folder, named after the subject (characters not
        /// allowed in file names removed) with "(1)", "(2)" ... added when the name is taken.
        /// </summary>
        public int SaveEmail(int contactID, int employeeID, string subject, DateTime received, byte[] mimeContent, int? categoryID)
        {
            string folder = LinqLayer.Utility.GetDocumentFolderPath(contactID, 0, 0, 0, 0, false);
            Directory.CreateDirectory(folder);
            string name = string.Concat((string.IsNullOrWhiteSpace(subject) ? "(no subject)" : subject.Trim()).Split(Path.GetInvalidFileNameChars()));
            string path = Path.Combine(folder, name + ".eml");
            for (int n = 1; File.Exists(path); n++)
            {
                path = Path.Combine(folder, string.Format("{0}({1}).eml", name, n));
            }
            File.WriteAllBytes(path, mimeContent);

            var document = _docManager.AddNew();
            var file = new FileInfo(path);
            document.FileName = file.Name;
            document.FileExtension = file.Extension;
            document.DocumentPath = path;
            document.ContactID = contactID;
            document.EmployeeID = employeeID;
            document.Year = received.Year;
            if (categoryID.HasValue && categoryID.Value != 0)
            {
                document.FileTypeID = categoryID;
            }
            _docManager.Save(document);
            _logger.Trace($"[OMX] [Document Service] Filed e-mail \"{subject}\" as document {document.DocumentID} of contact {contactID}.");
            return document.DocumentID;
        }
    }
}
