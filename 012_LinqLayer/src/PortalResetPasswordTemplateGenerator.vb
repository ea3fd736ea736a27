Public Class PortalResetPasswordTemplateGenerator
    Inherits BaseTemplateGenerator

    Public Sub New()
        ' The reset link is the item link: the caller passes it as portalwebitemlink, otherwise the
        ' bare portal link is used.
        MyBase.New(ReplaceBasePortalInfo)
    End Sub

    Public Overrides Function GenerateTemplate(ID As Integer, ID_Type As String, templateData As TemplateData) As ITemplate
        templateData.ResolveIDType(ID, ID_Type)

        Return ProcessTemplate(TemplateTypes.PortalResetPassword, templateData)
    End Function
End Class
