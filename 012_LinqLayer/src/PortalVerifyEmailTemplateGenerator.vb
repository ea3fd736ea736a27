''' <summary>
''' Builds the portal email-verification message using only the shared portal replacements.
''' </summary>
Public Class PortalVerifyEmailTemplateGenerator
    Inherits BaseTemplateGenerator

    Public Sub New()
        MyBase.New(ReplaceBasePortalInfo)
    End Sub

    Public Overrides Function GenerateTemplate(ID As Integer, ID_Type As String, templateData As TemplateData) As ITemplate
        templateData.ResolveIDType(ID, ID_Type)

        ' Unlike the payment and project generators, this one does not build the link; the caller
        ' must supply "portalwebitemlink" beforehand.
        If Not templateData.ContainsKey("portalwebitemlink") Then
            Throw New MissingFieldException("The portalwebitemlink needs to be passed in to make this " & Me.GetType.ToString & " work.")
        End If

        Return ProcessTemplate(TemplateTypes.PortalVerifyEmail, templateData)
    End Function
End Class
