/*
 * Request naming one employee by EmployeeID; label drops the Message suffix.
 */
using System;

namespace AlneBex.ServiceModel.Transport.OMX.ToService
{
    [Serializable]
    [MessageLabel("GetAllTaskFolders")]
    public class GetAllTaskFoldersMessage
    {
        public int EmployeeID { get; set; }
    }
}
