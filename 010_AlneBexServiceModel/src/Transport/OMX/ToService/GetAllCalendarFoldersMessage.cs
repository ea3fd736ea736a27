/*
 * Request naming one employee by EmployeeID; its label lacks the Message suffix.
 */
using System;

namespace AlneBex.ServiceModel.Transport.OMX.ToService
{
    [Serializable]
    [MessageLabel("GetAllCalendarFolders")]
    public class GetAllCalendarFoldersMessage
    {
        public int EmployeeID { get; set; }
    }
}
