''' <summary>
''' Builds the portal new-message email; the constructor registers the shared portal replacements
''' and then a step that inserts the message text taken from the "portal_message" data key.
''' </summary>
Public Class PortalNewMessageTemplateGenerator
    Inherits BaseTemplateGenerator

    Public Sub New()
        MyBase.New(ReplaceBasePortalInfo, ReplaceNewMessageInfo)
    End Sub

    Public Overrides Function GenerateTemplate(ID As Integer, ID_Type As String, templateData As TemplateData) As ITemplate
        templateData.ResolveIDType(ID, ID_Type)

        Return ProcessTemplate(TemplateTypes.PortalNewMessage, templateData)
    End Function

    Private Shared Function ReplaceNewMessageInfo() As Func(Of String, TemplateData, Boolean, String)
        Return Function(s As String, data As TemplateData, forHTML As Boolean)
                   ' The message is required: without the key every rendering fails with
                   ' MissingFieldException rather than leaving the placeholder in place.
                   If Not data.ContainsKey("portal_message") Then
                       Throw New Global.System.MissingFieldException("Portal Message data must be passed in to create template.")
                   End If

                   Dim message As String = CStr(data("portal_message"))
                   ' Only the HTML body gets the encoded message. For example, "a < b" becomes "a
                   ' &lt; b" there but stays raw in the text body.
                   If forHTML Then
                       message = Global.System.Net.WebUtility.HtmlEncode(message)
                   End If

                   ' Every occurrence of the message placeholder is replaced; the same function
                   ' serves both bodies, told apart only by forHTML.
                   s = s.Replace(EmailTemplateManager.PORTALMESSAGETEXT, message)

                   Return s
               End Function
    End Function
End Class
