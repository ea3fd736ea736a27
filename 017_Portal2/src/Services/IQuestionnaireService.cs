using System.Collections.Generic;
using PortalServiceModel.ViewModels;

namespace Portal2.Services
{
    public interface IQuestionnaireService
    {
        string CreateQuestionnairePreview(int questionnaireID);
        List<RemoteQuestionnaireRequestResponseDTO> CreateRemoteQuestionnaire(int questionnaireID, List<CreateRemoteQuestionnaireRecipientDTO> recipientsInfo);
    }
}
