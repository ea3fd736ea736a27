/*
 * Exception whose message embeds the questionnaire ID that could not be found.
 */
using System;

namespace Portal2.Services
{
    public class QuestionnaireNotFoundException : Exception
    {
        public QuestionnaireNotFoundException(int id)
            : base(string.Format("The Questionnaire with the ID '{0}' could not be found.", id)) { }
    }
}
