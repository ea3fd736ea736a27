using System.Collections.Generic;
using LinqLayer;

namespace Portal2.Services
{
    public interface ILinqlayerDBService
    {
        QuestionnaireObject GetQuestionnaire(int questionnaireID);
        IList<QuestionObject> GetQuestions();
        IList<ChoiceObject> GetChoices();
        IList<QuestionnaireLinkDetails> GetQuestionnaireLinks(int parentQuestionnaireID);
    }
}
