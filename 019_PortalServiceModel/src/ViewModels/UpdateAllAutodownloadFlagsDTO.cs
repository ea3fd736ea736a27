using System.Collections.Generic;

namespace PortalServiceModel.ViewModels
{
    /// <summary>
    /// The portal ids of the documents whose auto-download flag is to be cleared.
    /// </summary>
    public class UpdateAllAutodownloadFlagsDTO
    {
        public List<int> IDs { get; set; }
    }
}
