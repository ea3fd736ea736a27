using System;

namespace AlroLor.Module.Services
{
    /// <summary>Documents filed under a contact in the document store (the mail sync's imports).</summary>
    public interface IDocumentService
    {
        /// <summary>Files the message as an .eml document of the contact and returns the document's ID.</summary>
        int SaveEmail(int contactID, int employeeID, string subject, DateTime received, byte[] mimeContent, int? categoryID);
    }
}
