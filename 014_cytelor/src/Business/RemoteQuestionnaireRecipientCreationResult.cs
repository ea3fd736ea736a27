namespace cytelor.Business
{
	/// <summary>
	/// The portal's answer for one recipient: the address of the recipient's questionnaire, or why none was made.
	/// </summary>
	public class RemoteQuestionnaireRecipientCreationResult
	{
		public int ContactID { get; set; }
		public string Email { get; set; }
		public string Url { get; set; }
		public string Error { get; set; }
	}
}
