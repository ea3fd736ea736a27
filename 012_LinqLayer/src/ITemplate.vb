''' <summary>
''' Email template with recipient lists, sender and display name, attachments, subject, and text and
''' HTML bodies. FillBaseTemplateInfo populates it from a company ID and a template type.
''' </summary>
Public Interface ITemplate
    Property EmailTo As String()
    Property EmailCC As String()
    Property EmailBCC As String()
    Property EmailFrom As String
    Property EmailFromDisplay As String
    Property Attachments As IO.FileInfo()
    Property Subject As String
    Property TextBody As String
    Property HTMLBody As String

    Sub FillBaseTemplateInfo(CompanyID As Integer, TemplateType As TemplateTypes)
End Interface
