/*
 * Message listing document ids for the remote questionnaire refresh flow under the
 * RefreshOTDocumentsRemoteQuestionnaire label; DocumentIDs stays null until assigned.
 */
using System;
using System.Collections.Generic;

namespace AlneBex.ServiceModel.Transport.Remote_Questionnaire.To_Client
{
    /// <summary>
    /// Refresh flow for remote questionnaire documents
    /// </summary>
    [Serializable]
    [MessageLabel("RefreshOTDocumentsRemoteQuestionnaire")]

    public class RefreshOTDocumentsForRemoteQuestionnaireMessage
    {
        public RefreshOTDocumentsForRemoteQuestionnaireMessage() { }

        public List<int> DocumentIDs { get; set; }
    }
}
