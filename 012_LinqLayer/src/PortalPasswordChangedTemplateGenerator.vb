''' <summary>
''' Builds the portal password-changed email, adding to the shared portal replacements a step that
''' writes the "password" data value into the password placeholder.
''' </summary>
Public Class PortalPasswordChangedTemplateGenerator
    Inherits BaseTemplateGenerator

    Public Sub New()
        MyBase.New(ReplaceBasePortalInfo, ReplacePortalPassword)
    End Sub

    Public Overrides Function GenerateTemplate(ID As Integer, ID_Type As String, templateData As TemplateData) As ITemplate
        templateData.ResolveIDType(ID, ID_Type)

        Return ProcessTemplate(TemplateTypes.PortalPasswordChanged, templateData)
    End Function

    Public Shared Function ReplacePortalPassword() As Func(Of String, TemplateData, Boolean, String)
        Return Function(ByVal s As String,
                        ByVal templateData As TemplateData,
                        ByVal forHTML As Boolean) As String

                   ' Missing password data throws instead of sending the placeholder text.
                   If Not templateData.ContainsKey("password") Then
                       Throw New MissingFieldException("The password key needs to be set to use ReplacePortalPassword")
                   End If

                   ' The value is HTML-encoded only for the HTML body, so a password like "a&b"
                   ' appears as "a&amp;b" there and unchanged in the text body.
                   Return s.Replace(EmailTemplateManager.PORTALPASSWORDKEY, If(forHTML, System.Net.WebUtility.HtmlEncode(templateData("password")), templateData("password")))
               End Function
    End Function
End Class
