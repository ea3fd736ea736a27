using LinqLayer;
using System;
using System.Collections.Generic;
using System.IO;

namespace AlneBex.DMS
{
    /// <summary>
    /// Wrapper around OMX's DocManager
    /// to allow mocking of the methods
    /// </summary>
    public interface IDocManager : IDisposable
    {
        /// <summary>
        /// Wraps the DocManager's AddNew method
        /// </summary>
        /// <returns></returns>
        Document AddNew();

        /// <summary>
        /// Wraps the DocManager's AddNew method
        /// </summary>
        /// <param name="file"></param>
        /// <returns></returns>
        Document AddNew(FileInfo file);

        /// <summary>
        /// Wraps the DocManager's Delete method
        /// </summary>
        /// <param name="doc"></param>
        void Delete(Document doc);

        /// <summary>
        /// Wraps the DocManager's Get method
        /// </summary>
        /// <param name="id"></param>
        /// <returns></returns>
        Document Get(int id);

        /// <summary>
        /// Alternative to the built in DocManager functionality
        /// We do not want to load every single document now, as this makes the import a lot slower
        /// </summary>
        /// <param name="filter"></param>
        /// <returns></returns>
        List<Document> GetDocuments(Func<tblDocument, bool> filter);

        /// <summary>
        /// Wraps the DocManager's GetDocManagementPath method
        /// </summary>
        /// <param name="contactId"></param>
        /// <returns></returns>
        string GetDocManagementPath(int contactId);

        /// <summary>
        /// Wraps the DocManager's GetFileTypeDescription method
        /// </summary>
        /// <param name="fileType"></param>
        /// <returns></returns>
        string GetFileTypeDescription(string fileType);

        /// <summary>
        /// Wraps the DocManager's GetPrivateIDs method
        /// </summary>
        /// <param name="companyId"></param>
        /// <returns></returns>
        List<int> GetPrivateIDs(int companyId);

        /// <summary>
        /// Wraps the DocManager's GetPrivateIDs method
        /// </summary>
        /// <returns></returns>
        List<int> GetPrivateIDs();

        /// <summary>
        /// Wraps the DocManager's Save OOTB method
        /// </summary>
        void Save();

        /// <summary>
        /// Wraps the DocManager's Save method
        /// </summary>
        /// <param name="moveFile"></param>
        void Save(bool moveFile);

        /// <summary>
        /// Wraps the DocManager's Save method
        /// </summary>
        /// <param name="oldName"></param>
        /// <param name="newName"></param>
        void Save(string oldName, string newName);

        /// <summary>
        /// Wraps the DocManager's Save method
        /// </summary>
        /// <param name="doc"></param>
        void Save(Document doc);

        /// <summary>
        /// Wraps the DocManager's Save method
        /// </summary>
        /// <param name="doc"></param>
        /// <param name="docDate"></param>
        void Save(Document doc, DateTime docDate);

        /// <summary>
        /// Wraps the DocManager's Save method
        /// </summary>
        /// <param name="doc"></param>
        /// <param name="moveFile"></param>
        void Save(Document doc, bool moveFile);

        /// <summary>
        /// Wraps the DocManager's SaveDocumentDetails method
        /// </summary>
        /// <param name="document"></param>
        /// <param name="oldName"></param>
        /// <param name="newName"></param>
        void SaveDocumentDetails(Document document, string oldName, string newName);

        /// <summary>
        /// Wrap of the docmanager's SaveUnsave method
        /// </summary>
        /// <param name="doc"></param>
        void SaveUnsafe(Document doc);

        /// <summary>
        /// Wraps the DocManager's UpdateArchivalDate method
        /// </summary>
        /// <param name="categoryId"></param>
        /// <param name="years"></param>
        /// <param name="months"></param>
        void UpdateArchivalDate(int categoryId, int years, int months);
    }
}
