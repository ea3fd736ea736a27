using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using Common.Logging;
using LinqLayer;
using Newtonsoft.Json;
using PortalServiceModel.ViewModels;
using RestSharp;

namespace Portal2.Services
{
    /// <summary>
    /// Sends a questionnaire from the local database to the portal under the questionnaire route,
    /// with the questionnaires its answers link to and the questions and choices they use. Throws
    /// QuestionnaireNotFoundException for an unknown questionnaire and an exception when the portal
    /// refuses the request.
    /// </summary>
    public class QuestionnaireService : IQuestionnaireService
    {
        private readonly ILog logger = null;
        private readonly IRestClientService restClientService;
        private readonly ILinqlayerDBService linqlayerDBService;
        private const string questionnaireURLPrefix = "/questionnaire";

        public QuestionnaireService(ILoggerFactoryAdapter loggerFactory, IRestClientService restClientService, ILinqlayerDBService linqlayerDBService)
        {
            this.logger = loggerFactory.GetLogger(GetType().Name);
            this.restClientService = restClientService;
            this.linqlayerDBService = linqlayerDBService;
        }

        /// <summary>
        /// Returns the address where the questionnaire can be previewed.
        /// </summary>
        public string CreateQuestionnairePreview(int questionnaireID)
        {
            IRestResponse response = Send("createquestionnairepreview", GetQuestionnaireRequest(questionnaireID, null));
            return JsonConvert.DeserializeObject<string>(response.Content);
        }

        /// <summary>
        /// Sends the questionnaire to each recipient; the answer holds each recipient's address.
        /// </summary>
        public List<RemoteQuestionnaireRequestResponseDTO> CreateRemoteQuestionnaire(int questionnaireID, List<CreateRemoteQuestionnaireRecipientDTO> recipientsInfo)
        {
            IRestResponse response = Send("createremotequestionnaire", GetQuestionnaireRequest(questionnaireID, recipientsInfo));
            return JsonConvert.DeserializeObject<List<RemoteQuestionnaireRequestResponseDTO>>(response.Content);
        }

        private IRestResponse Send(string action, object request)
        {
            IRestResponse response = this.restClientService.SendRequestWithAPIAuthorization($"{questionnaireURLPrefix}/{action}", Method.POST, request);
            if (response.StatusCode != HttpStatusCode.OK)
            {
                logger.Debug($"{action} request failed with status {response.StatusCode}: {response.StatusDescription}");
                throw new Exception($"{action} request failed with status {response.StatusCode}: {response.StatusDescription}");
            }
            return response;
        }

        /// <summary>
        /// The questionnaire (first) and every questionnaire reachable through its links, with their
        /// links, questions and the choices of those questions.
        /// </summary>
        private object GetQuestionnaireRequest(int questionnaireID, List<CreateRemoteQuestionnaireRecipientDTO> recipientsInfo)
        {
            var questionnaires = new List<QuestionnaireObject>();
            var links = new List<QuestionnaireLinkDetails>();
            var visited = new HashSet<int>();
            var pending = new Queue<int>(new[] { questionnaireID });
            while (pending.Count > 0)
            {
                int id = pending.Dequeue();
                if (!visited.Add(id))
                    continue;
                try
                {
                    questionnaires.Add(this.linqlayerDBService.GetQuestionnaire(id));
                }
                catch (NullReferenceException)
                {
                    throw new QuestionnaireNotFoundException(id);
                }
                foreach (QuestionnaireLinkDetails link in this.linqlayerDBService.GetQuestionnaireLinks(id))
                {
                    links.Add(link);
                    pending.Enqueue(link.LinkedQuestionnaireID);
                }
            }

            var questionIDs = questionnaires.SelectMany(x => x.Questions).Select(x => x.ID).ToList();
            var questions = this.linqlayerDBService.GetQuestions().Where(x => questionIDs.Contains(x.ID)).ToList();
            var choiceIDs = questions.SelectMany(x => x.Choices).Select(x => x.ID).ToList();
            var choices = this.linqlayerDBService.GetChoices().Where(x => choiceIDs.Contains(x.ID)).ToList();

            return new { Questionnaires = questionnaires, Links = links, Questions = questions, Choices = choices, Recipients = recipientsInfo };
        }
    }
}
