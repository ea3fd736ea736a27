''' <summary>
''' Builds an ITemplate from a numeric ID, an ID_Type string and TemplateData.
''' </summary>
Public Interface ITemplateGenerator
    Function GenerateTemplate(ID As Integer, ID_Type As String, TemplateData As TemplateData) As ITemplate
End Interface
