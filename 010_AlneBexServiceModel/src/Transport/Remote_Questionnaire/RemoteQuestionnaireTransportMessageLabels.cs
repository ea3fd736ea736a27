namespace AlneBex.ServiceModel.Transport.Remote_Questionnaire
{
    /// <summary>
    /// The constant's value must equal the attribute label on
    /// RefreshOTDocumentsForRemoteQuestionnaireMessage.
    /// </summary>
    public class RemoteQuestionnaireTransportMessageLabels
    {
        public RemoteQuestionnaireTransportMessageLabels()
        {
        }

        /// <summary>
        /// Used for the remote questionnaire queued job pool process project
        /// </summary>
        public const string RefreshOTDocumentsMessageRemoteQuestionnaire = "RefreshOTDocumentsRemoteQuestionnaire";
    }
}
