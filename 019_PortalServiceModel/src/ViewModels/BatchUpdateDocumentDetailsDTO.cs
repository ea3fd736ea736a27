using System.Collections.Generic;

namespace PortalServiceModel.ViewModels
{
    /// <summary>
    /// Several document detail updates for one firm, sent in one request.
    /// </summary>
    public class BatchUpdateDocumentDetailsDTO
    {
        public List<UpdateDocumentDetailsDTO> docDetailsList { get; set; }
        public long FirmAccountNumber { get; set; }
    }
}
