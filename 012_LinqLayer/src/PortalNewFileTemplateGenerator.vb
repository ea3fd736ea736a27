Public Class PortalNewFileTemplateGenerator
    Inherits BaseTemplateGenerator

    Public Sub New()
        ' The file list comes from document_ids, or from file_portal_id when those are absent.
        MyBase.New(ReplaceBasePortalInfo, ReplacePortalDocumentLink, ReplaceDocumentInfo)
    End Sub

    Public Overrides Function GenerateTemplate(ID As Integer, ID_Type As String, templateData As TemplateData) As ITemplate
        templateData.ResolveIDType(ID, ID_Type)

        Return ProcessTemplate(TemplateTypes.PortalNewDocument, templateData)
    End Function

    ''' <summary>
    ''' The documents' link is the portal's own address.
    ''' </summary>
    Private Shared Function ReplacePortalDocumentLink() As Func(Of String, TemplateData, Boolean, String)
        Return Function(s, data, forHTML)
                   Return s.Replace(EmailTemplateManager.PORTALDOCUMENTWEBLINKKEY, String.Format(FillableHTMLLink, PortalLink))
               End Function
    End Function
End Class
