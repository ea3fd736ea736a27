/*
 * Reads questionnaire data through LinqLayer managers and returns it as deserialized objects or
 * link details. Each method opens its manager in a using block, so the manager is disposed before
 * the result is returned.
 */
using LinqLayer;
using System.Collections.Generic;
using System.Linq;

namespace Portal2.Services
{
    public class LinqlayerDBService : ILinqlayerDBService
    {
        public LinqlayerDBService()
        {
        }

        public QuestionnaireObject GetQuestionnaire(int questionnaireID)
        {
            using (QuestionnaireManager qm = new QuestionnaireManager(questionnaireID))
            {
                // When no record matches the ID, FirstOrDefault yields null and reading
                // Deserialized throws.
                return qm.FirstOrDefault().Deserialized;
            }
        }

        public IList<QuestionObject> GetQuestions()
        {
            List<QuestionObject> retVal = new List<QuestionObject>();
            // The parameterless manager is enumerated in full, so every question it yields is
            // returned.
            using (QuestionnaireQuestionManager pfqm = new QuestionnaireQuestionManager())
            {
                foreach (QuestionnaireQuestion pfQ in pfqm)
                    retVal.Add(pfQ.Deserialized);
            }
            return retVal;
        }

        public IList<ChoiceObject> GetChoices()
        {
            List<ChoiceObject> retVal = new List<ChoiceObject>();
            using (QuestionnaireChoiceManager pfcm = new QuestionnaireChoiceManager())
            {
                foreach (QuestionnaireChoice pfC in pfcm)
                    retVal.Add(pfC.Deserialized);
            }
            return retVal;
        }

        public IList<QuestionnaireLinkDetails> GetQuestionnaireLinks(int parentQuestionnaireID)
        {
            List<QuestionnaireLinkDetails> retVal = new List<QuestionnaireLinkDetails>();
            // Only links whose parent questionnaire matches the ID are read; each becomes
            // question, answer and linked questionnaire IDs.
            using (QuestionnaireLinkManager qlm = new QuestionnaireLinkManager(parentQuestionnaireID, QuestionnaireLinkManager.IDTypes.QuestionnaireID))
            {
                foreach (QuestionnaireLink ql in qlm)
                    retVal.Add(new QuestionnaireLinkDetails(ql.OnQuestionID, ql.OnAnswerID, ql.LinkedQuestionnaireID));
            }
            return retVal;
        }
    }
}
