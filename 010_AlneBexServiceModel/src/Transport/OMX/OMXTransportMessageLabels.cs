/*
 * Constant label strings for the OMX message classes, grouped as requests to the service, replies
 * to clients, and refresh messages for a queued job process. Each value repeats the string in the
 * corresponding class's MessageLabel attribute, the text TransportMessage<TMessage> copies into
 * MessageLabel. Constant names do not reliably predict values, so check each one before reuse.
 */
using System.Linq;

namespace AlneBex.ServiceModel.Transport.OMX
{
    public class OMXTransportMessageLabels
    {
        #region -- To Service --

        public OMXTransportMessageLabels()
        {
        }

        /// <summary>
        /// These three values are the full class names, Message suffix included.
        /// </summary>
        public const string GetEmployeesStatusConnectionToExchangeMessage = "GetEmployeesStatusConnectionToExchangeMessage";
        public const string TestEmployeeConnectionToExchangeMessage = "TestEmployeeConnectionToExchangeMessage";
        public const string GetSpecficEmployeeStatusConnectionToExchangeForHomeLoadMessage = "GetSpecficEmployeeStatusConnectionToExchangeForHomeLoadMessage";

        /// <summary>
        /// These drop the suffix: GetAllContactFoldersMessage holds GetAllContactFolders, the
        /// attribute string on that class.
        /// </summary>
        public const string GetAllContactFoldersMessage = "GetAllContactFolders";
        public const string GetAllCalendarFoldersMessage = "GetAllCalendarFolders";
        public const string GetAllMailFoldersMessage = "GetAllMailFolders";
        public const string GetAllTaskFoldersMessage = "GetAllTaskFolders";
        #endregion

        #region -- To Client --

        /// <summary>
        /// ReturnSpecificEmployeeStatusConnectionForHomeLoadMessage labels the class
        /// ReturnSpecificEmployeeStatusConnectionMessageForHomeLoad, whose name puts Message in a
        /// different place.
        /// </summary>
        public const string ReturnEmployeesStatusConnectionToExchangeMessage = "ReturnEmployeesStatusConnectionToExchangeMessage";
        public const string ReturnTestEmployeeConnectionToExchangeMessage = "ReturnTestEmployeeConnectionToExchangeMessage";
        public const string ReturnSpecificEmployeeStatusConnectionForHomeLoadMessage = "ReturnSpecificEmployeeStatusConnectionForHomeLoadMessage";

        /// <summary>
        /// Each pairs with a ReturnAll...FoldersMessage holding a string-to-string folder
        /// dictionary and an authentication status.
        /// </summary>
        public const string ReturnAllContactFoldersMessage = "ReturnAllContactFolders";
        public const string ReturnAllCalendarFoldersMessage = "ReturnAllCalendarFolders";
        public const string ReturnAllMailFoldersMessage = "ReturnAllMailFolders";
        public const string ReturnAllTaskFoldersMessage = "ReturnAllTaskFolders";

        /// <summary>
        /// These and the next label match ToService classes, each carrying an EmployeeID.
        /// </summary>
        public const string ToggleContactSyncMessage = "ToggleContactSyncMessage";
        public const string ToggleCalendarSyncMessage = "ToggleCalendarSyncMessage";
        public const string ToggleMailSyncMessage = "ToggleMailSyncMessage";
        public const string ToggleTaskSyncMessage = "ToggleTaskSyncMessage";

        public const string StopAllJobsForCertainEmployeeMessage = "StopAllJobsForCertainEmployeeMessage";
        #endregion

        #region -- Refresh messages for the queued job project --

        /// <summary>
        /// Used for to refresh the contact list for a given pool of msgs from a client
        /// </summary>
        public const string RefreshOTContactListMessage = "RefreshOTContactList";

        /// <summary>
        /// Used for the queued job pool process project
        /// </summary>
        public const string RefreshOTContactsMessage = "RefreshOTContacts";

        /// <summary>
        /// Names and values diverge: RefreshOTCalendarMessage holds RefreshOTCalendarList, and
        /// RefreshOTTasksMessage holds RefreshOTTaksList, which must stay identical to the
        /// attribute on RefreshOTTasksMessage.
        /// </summary>
        public const string RefreshOTCalendarMessage = "RefreshOTCalendarList";
        public const string RefreshOTDocumentsMessage = "RefreshOTDocumentsList";
        public const string RefreshOTTasksMessage = "RefreshOTTaksList";

        public const string RefreshAuthenticationStatus = "RefreshAuthenticationStatus";
        #endregion

    }
}
