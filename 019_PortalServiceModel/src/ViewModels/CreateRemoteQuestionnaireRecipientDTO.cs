namespace PortalServiceModel.ViewModels
{
    /// <summary>
    /// One person a questionnaire is sent to; LocalContactID comes back with the answers.
    /// </summary>
    public class CreateRemoteQuestionnaireRecipientDTO
    {
        public int LocalContactID { get; set; }
        public string Email { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
    }
}
