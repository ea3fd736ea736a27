namespace PortalServiceModel.ViewModels
{
    /// <summary>
    /// The portal's answer for one recipient of a remote questionnaire: the address of that
    /// recipient's questionnaire.
    /// </summary>
    public class RemoteQuestionnaireRequestResponseDTO
    {
        public int LocalContactID { get; set; }
        public string Email { get; set; }
        public string URL { get; set; }
    }
}
