/*
 * Request naming one employee by EmployeeID; its label lacks the Message suffix.
 */
using System;

namespace AlneBex.ServiceModel.Transport.OMX.ToService
{
    [Serializable]
    [MessageLabel("GetAllContactFolders")]
    public class GetAllContactFoldersMessage
    {
        public int EmployeeID { get; set; }
    }
}
