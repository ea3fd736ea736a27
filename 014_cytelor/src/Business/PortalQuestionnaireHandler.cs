using System;
using System.Collections.Generic;
using System.Linq;
using cytelor.Http;
using LinqLayer;
using Newtonsoft.Json.Linq;

namespace cytelor.Business
{
	public interface IPortalQuestionnaireHandler
	{
		/// <summary>The address where the questionnaire can be seen as its recipients will see it.</summary>
		string GetPreviewURL(int questionnaireID);
		List<RemoteQuestionnaireRecipientCreationResult> SendRemoteQuestionnaireRequest(int questionnaireID, List<RemoteQuestionnaireRecipientInformation> contactInfo);
	}

	/// <summary>
	/// Sends a local questionnaire (PortalQuestionnaires) to the portal, for a preview or for recipients to fill in.
	/// </summary>
	public class PortalQuestionnaireHandler : IPortalQuestionnaireHandler
	{
		private readonly IHttpClient http;

		public PortalQuestionnaireHandler(IHttpClient http)
		{
			this.http = http;
		}

		public string GetPreviewURL(int questionnaireID)
		{
			return (string)http.Send<JObject>("POST", "questionnaires/preview", new { questionnaire = Load(questionnaireID) })["url"];
		}

		public List<RemoteQuestionnaireRecipientCreationResult> SendRemoteQuestionnaireRequest(int questionnaireID, List<RemoteQuestionnaireRecipientInformation> contactInfo)
		{
			var recipients = contactInfo.Select(x => new { contact_id = x.ContactID, email = x.Email, name = x.Name });
			return http.Send<JArray>("POST", "questionnaires/requests", new { questionnaire = Load(questionnaireID), recipients })
				.Select(x => new RemoteQuestionnaireRecipientCreationResult { ContactID = (int)x["contact_id"], Email = (string)x["email"], Url = (string)x["url"], Error = (string)x["error"] })
				.ToList();
		}

		private static QuestionnaireObject Load(int questionnaireID)
		{
			using(var questionnaires = new QuestionnaireManager(questionnaireID))
			{
				Questionnaire questionnaire = questionnaires.FirstOrDefault();
				if(questionnaire == null) throw new ArgumentException("Questionnaire " + questionnaireID + " does not exist.", "questionnaireID");
				return questionnaire.Deserialized;
			}
		}
	}
}
