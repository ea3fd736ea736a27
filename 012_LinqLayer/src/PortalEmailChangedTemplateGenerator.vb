''' <summary>
''' Builds the portal email-changed message, applying only the shared portal replacements after
''' resolving the ID and its type.
''' </summary>
Public Class PortalEmailChangedTemplateGenerator
    Inherits BaseTemplateGenerator

    Public Sub New()
        MyBase.New(ReplaceBasePortalInfo())
    End Sub

    Public Overrides Function GenerateTemplate(ID As Integer, ID_Type As String, templateData As TemplateData) As ITemplate
        templateData.ResolveIDType(ID, ID_Type)

        Return ProcessTemplate(TemplateTypes.PortalEmailChanged, templateData)
    End Function
End Class
