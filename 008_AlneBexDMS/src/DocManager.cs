/*
 * Wraps a LinqLayer DocumentManager behind IDocManager so callers can use it or mock it. Each
 * instance method forwards to the one DocumentManager created in the constructor, so every load,
 * add and save through a DocManager acts on that same object. GetFileTypeDescription instead calls
 * a static method, and Dispose casts the wrapped manager to ManagerBase<Document> before disposing
 * it.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using LinqLayer;

namespace AlneBex.DMS
{
    public class DocManager : IDocManager
    {
        private DocumentManager documentManager;

        public DocManager()
        {
            // The wrapped manager is created once and kept for the life of this DocManager.
            // DocManagerFactory caches one IDocManager per company id, so each cached entry holds
            // its own manager.
            documentManager = new DocumentManager(-1);
        }

        public Document AddNew()
        {
            return documentManager.AddNew();
        }

        public Document AddNew(FileInfo file)
        {
            return documentManager.AddNew(file);
        }

        public void Delete(Document doc)
        {
            documentManager.Delete(doc);
        }

        public Document Get(int id)
        {
            return documentManager.Get(id);
        }

        public List<Document> GetDocuments(Func<tblDocument, bool> filter)
        {
            // Load must run before ToList, because ToList enumerates whatever the wrapped manager
            // holds at that moment. Passing a filter loads only the matching rows rather than
            // every document.
            documentManager.Load(filter);
            return documentManager.ToList();
        }

        public string GetDocManagementPath(int contactId)
        {
            return documentManager.GetDocManagementPath(contactId);
        }

        public string GetFileTypeDescription(string fileType)
        {
            // This calls the static member on the DocumentManager type, so the result does not
            // depend on the wrapped instance.
            return DocumentManager.GetFileTypeDescription(fileType);
        }

        public List<int> GetPrivateIDs(int companyId)
        {
            return documentManager.GetPrivateIDs(companyId);
        }

        public List<int> GetPrivateIDs()
        {
            return documentManager.GetPrivateIDs();
        }

        public void Save()
        {
            documentManager.Save();
        }

        public void Save(bool moveFile)
        {
            documentManager.Save(moveFile);
        }

        public void Save(string oldName, string newName)
        {
            documentManager.Save(oldName, newName);
        }

        public void Save(Document doc)
        {
            documentManager.Save(doc);
        }

        public void Save(Document doc, DateTime docDate)
        {
            documentManager.Save(doc, docDate);
        }

        public void Save(Document doc, bool moveFile)
        {
            documentManager.Save(doc, moveFile);
        }

        public void SaveDocumentDetails(Document document, string oldName, string newName)
        {
            documentManager.SaveDocumentDetails(document, oldName, newName);
        }

        public void SaveUnsafe(Document doc)
        {
            documentManager.SaveUnsafe(doc);
        }

        public void UpdateArchivalDate(int categoryId, int years, int months)
        {
            documentManager.UpdateArchivalDate(categoryId, years, months);
        }

        /// <summary>
        /// Disposes the DocManager.
        /// </summary>
        public void Dispose()
        {
            // Any exception raised by the cast or by Dispose is caught and dropped, so disposing
            // this wrapper never throws.
            try
            {
                ((ManagerBase<Document>)documentManager)?.Dispose();
            }
            catch
            {
                // Nothing to do
            }
        }
    }
}
