using System;

namespace AlneBex.ServiceModel.Transport.OMX.ToService
{
    [Serializable]
    [MessageLabel("GetAllMailFolders")]
    public class GetAllMailFoldersMessage
    {
        /// <summary>
        /// used to identify the msgs pool
        /// </summary>
        public int EmployeeID { get; set; }
    }
}
