''' <summary>
''' Builds remote questionnaire templates. The constructor gives the base class two text replacers,
''' portal info first and then the questionnaire link. GenerateTemplate checks that the link is
''' present and resolves the ID before calling ProcessTemplate with the RemoteQuestionnaire type.
''' </summary>
Public Class RemoteQuestionnaireTemplateGenerator
    Inherits BaseTemplateGenerator

    Public Sub New()
        MyBase.New({BaseTemplateGenerator.ReplaceBasePortalInfo(), ReplaceRemoteQuestionnaireFields()})
    End Sub

    Public Overrides Function GenerateTemplate(ID As Integer, ID_Type As String, TemplateData As TemplateData) As ITemplate
        ' The key is checked up front so a missing link fails before any template work starts.
        If Not TemplateData.ContainsKey("remote_questionnaire_link") Then Throw New MissingFieldException("The remote_questionnaire_link needs to be passed in to make this " & Me.GetType.ToString & " work.")
        TemplateData.ResolveIDType(ID, ID_Type)
        Return ProcessTemplate(TemplateTypes.RemoteQuestionnaire, TemplateData)
    End Function


    ''' <summary>
    ''' Replaces the remote questionaire fields
    ''' </summary>
    Private Shared Function ReplaceRemoteQuestionnaireFields() As Func(Of String, TemplateData, Boolean, String)
        ' The forHTML flag is ignored, so the link is inserted the same way into HTML and plain
        ' text. The replacer repeats the key check because it does not rely on GenerateTemplate
        ' having run first.
        Return Function(s, data, forHTML)
                   If Not data.ContainsKey("remote_questionnaire_link") Then Throw New MissingFieldException("The remote_questionnaire_link key needs to be set to use ReplaceRemoteQuestionnaireFields")
                   Return s.Replace(EmailTemplateManager.REMOTEQUESTIONNAIREURLKEY, CStr(data("remote_questionnaire_link")))
               End Function
    End Function

End Class
