/*
 * Kinds of queued work, each pinned to an explicit integer so its stored value stays the same.
 */
namespace QueueHandler.Module.Enums
{
    public enum QueueJobType
    {
        QuestionnaireImport = 0,
        ESignDocumentImport = 1,
        RemoteQuestionnaireImport = 2,
        PortalPaymentConflict = 3,
        ClientWalkIn = 4,
        ContactUpdated = 5,
        UpdateAPXPayerID = 6
    }
}
