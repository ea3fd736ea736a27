''' <summary>
''' Holds one outgoing email: sender, recipients, subject, plain-text and HTML bodies, and
''' attachments, as ITemplate requires. The constructor sets the sender fields, and
''' FillBaseTemplateInfo then loads the subject and both bodies from the first standard
''' EmailTemplate for a company and template type.
''' </summary>
Public Class BaseTemplate
    Implements ITemplate

    Public Property EmailFrom As String Implements ITemplate.EmailFrom
    Public Property EmailFromDisplay As String Implements ITemplate.EmailFromDisplay
    Public Property HTMLBody As String Implements ITemplate.HTMLBody
    Public Sub New()
        ' Sender address and display name are read from MyCompany.Cache.MyCompany2 whenever an instance is
        ' built.
        EmailFrom = MyCompany.Cache.MyCompany2.PortalEmailsFrom
        EmailFromDisplay = MyCompany.Cache.MyCompany2.PortalEmailFromDisplayAs
    End Sub

    Public Sub FillBaseTemplateInfo(ByVal CompanyID As Integer, ByVal TemplateType As TemplateTypes) Implements ITemplate.FillBaseTemplateInfo
        Dim template As EmailTemplate

        template = (New EmailTemplateManager(CompanyID, EmailTemplateManager.TemplateType.Standard, TemplateType)).First

        Subject = nz(template.EmailSubject, "")
        TextBody = nz(template.EmailBody, "")
        ' Two line breaks separate the body from the closing; the HTML body gets the same plain
        ' CRLF pair rather than markup.
        TextBody &= vbCrLf & vbCrLf
        TextBody += nz(template.EmailClosing, "")
        HTMLBody = nz(template.EmailBodyHTML, "")
        HTMLBody &= vbCrLf & vbCrLf
        HTMLBody += nz(template.EmailClosingHTML, "")

        ' Stored text may hold double angle brackets entity-encoded; these steps turn
        ' "&lt;&lt;Name&gt;&gt;" back into "<<Name>>" in all three parts, while single encoded
        ' brackets stay as they are.
        Subject = Subject.Replace("&lt;&lt;", "<<")
        Subject = Subject.Replace("&gt;&gt;", ">>")
        TextBody = TextBody.Replace("&lt;&lt;", "<<")
        TextBody = TextBody.Replace("&gt;&gt;", ">>")
        HTMLBody = HTMLBody.Replace("&lt;&lt;", "<<")
        HTMLBody = HTMLBody.Replace("&gt;&gt;", ">>")
    End Sub

    ''' <summary>
    ''' XmlIgnore leaves attachments out when the template is XML-serialized.
    ''' </summary>
    <Xml.Serialization.XmlIgnore>
    Public Property Attachments As IO.FileInfo() Implements ITemplate.Attachments
    Public Property EmailTo As String() Implements ITemplate.EmailTo
    Public Property EmailBCC As String() Implements ITemplate.EmailBCC
    Public Property EmailCC As String() Implements ITemplate.EmailCC
    Public Property Subject As String Implements ITemplate.Subject
    Public Property TextBody As String Implements ITemplate.TextBody
End Class
