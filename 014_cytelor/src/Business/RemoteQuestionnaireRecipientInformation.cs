namespace cytelor.Business
{
	/// <summary>
	/// Someone a questionnaire is sent to; ContactID (local) comes back with the result.
	/// </summary>
	public class RemoteQuestionnaireRecipientInformation
	{
		public int ContactID { get; set; }
		public string Email { get; set; }
		public string Name { get; set; }
	}
}
