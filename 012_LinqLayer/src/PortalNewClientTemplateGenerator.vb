Public Class PortalNewClientTemplateGenerator
    Inherits BaseTemplateGenerator

    Public Sub New()
        ' The new account's temporary password goes into the body.
        MyBase.New(ReplaceBasePortalInfo, PortalPasswordChangedTemplateGenerator.ReplacePortalPassword)
    End Sub

    Public Overrides Function GenerateTemplate(ID As Integer, ID_Type As String, templateData As TemplateData) As ITemplate
        templateData.ResolveIDType(ID, ID_Type)

        Return ProcessTemplate(TemplateTypes.PortalNewClient, templateData)
    End Function
End Class
