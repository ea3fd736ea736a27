''' <summary>
''' Builds the project current-status email, resolving the ID and its type and then applying only
''' the project replacement step.
''' </summary>
Public Class ProjectCurrentStatusTemplateGenerator
    Inherits BaseTemplateGenerator

    Public Sub New()
        MyBase.New(ReplaceProjectInfo)
    End Sub

    Public Overrides Function GenerateTemplate(ID As Integer, ID_Type As String, templateData As TemplateData) As ITemplate
        templateData.ResolveIDType(ID, ID_Type)

        Return ProcessTemplate(TemplateTypes.ProjectEmailCurrentStatus, templateData)
    End Function
End Class
