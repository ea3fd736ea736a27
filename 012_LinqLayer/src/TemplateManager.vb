''' <summary>
''' Produces an email's subject and body from a Template, merging once and lazily. The first
''' GetSubject or GetBody call copies the template text, turns "&amp;lt;&amp;lt;" and
''' "&amp;gt;&amp;gt;" back into "&lt;&lt;" and "&gt;&gt;" in the body and closing, and runs contact
''' merge fields. For billing-invoice templates it also merges project fields from the first
''' invoice's project, and then it replaces every EmailTemplateManager key in all three parts.
''' gotTextFields caches the result, so later Template changes are not seen. In HTML mode line
''' breaks become "&lt;br&gt;", and the closing follows the body after two breaks; a null InvoiceIDs
''' skips the invoice-details key.
''' </summary>
Public Class TemplateManager

    Private subject As String = ""
    Private body As String = ""
    Private closing As String = ""
    Private gotTextFields As Boolean = False

    Public Property Template As Template

    Public Sub New(tmpl As Template)
        Me.Template = tmpl
    End Sub

    Public Function GetSubject() As String
        GenerateEmailTemplate()
        Return subject
    End Function

    Public Function GetBody() As String
        GenerateEmailTemplate()
        Dim result As String
        If Me.Template.HTML Then
            result = body & "<br><br>" & closing
        Else
            result = body & vbCrLf & vbCrLf & closing
        End If
        Return result
    End Function

    Private Sub ReplaceMergeFields()
        subject = subject.Replace(EmailTemplateManager.MYCOMPANYNAMEKEY, Utility.GetMyCompanyNameByID(Me.Template.CompanyID))
        subject = subject.Replace(EmailTemplateManager.MYCOMPANYINFOKEY, Utility.GetMyCompanyAddressBlock(Me.Template.CompanyID, Me.Template.HTML))
        subject = subject.Replace(EmailTemplateManager.APPOINTMENTDETAILSKEY, Me.Template.AppointmentDetails)
        If Me.Template.InvoiceIDs IsNot Nothing Then
            subject = subject.Replace(EmailTemplateManager.INVOICEDETAILSKEY, Utility.GetInvoiceDetails(Me.Template.InvoiceIDs.ToArray(), Me.Template.HTML, False))
        End If
        subject = subject.Replace(EmailTemplateManager.DOCUMENTDETAILSKEY, Me.Template.DocumentDetails)
        subject = subject.Replace(EmailTemplateManager.PROJECTDETAILSKEY, Me.Template.ProjectDescription)
        subject = subject.Replace(EmailTemplateManager.PROJECTCURRENTSTATUSKEY, Me.Template.CurrentStatus)
        subject = subject.Replace(EmailTemplateManager.PROJECTMISSINGITEMSKEY, Me.Template.MissingInfo)
        subject = subject.Replace(EmailTemplateManager.PORTALPASSWORDKEY, Me.Template.PortalPassword)
        subject = subject.Replace(EmailTemplateManager.PORTALPASSWORDLINK, Me.Template.PortalItemLink)
        subject = subject.Replace(EmailTemplateManager.PORTALDOCUMENTWEBLINKKEY, Me.Template.PortalItemLink)
        subject = subject.Replace(EmailTemplateManager.PORTALINVOICEDETAILSKEY, Me.Template.PortalItemLink)
        subject = subject.Replace(EmailTemplateManager.PORTALPAYMENTDETAILSKEY, Me.Template.PortalItemLink)
        subject = subject.Replace(EmailTemplateManager.PORTALPROJECTDETAILSKEY, Me.Template.PortalItemLink)
        subject = subject.Replace(EmailTemplateManager.PORTALWEBLINKKEY, Me.Template.PortalWebLink)
        subject = subject.Replace(EmailTemplateManager.PORTALMESSAGETEXT, Me.Template.Message)
        subject = subject.Replace(EmailTemplateManager.PAYMENTDETAILSKEY, Utility.GetPaymentDetails(Me.Template.PaymentID, Me.Template.HTML))

        body = body.Replace(EmailTemplateManager.MYCOMPANYNAMEKEY, Utility.GetMyCompanyNameByID(Me.Template.CompanyID))
        body = body.Replace(EmailTemplateManager.MYCOMPANYINFOKEY, Utility.GetMyCompanyAddressBlock(Me.Template.CompanyID, Me.Template.HTML))
        body = body.Replace(EmailTemplateManager.APPOINTMENTDETAILSKEY, Me.Template.AppointmentDetails)
        If Me.Template.InvoiceIDs IsNot Nothing Then
            body = body.Replace(EmailTemplateManager.INVOICEDETAILSKEY, Utility.GetInvoiceDetails(Me.Template.InvoiceIDs.ToArray(), Me.Template.HTML, False))
        End If
        body = body.Replace(EmailTemplateManager.DOCUMENTDETAILSKEY, Me.Template.DocumentDetails)
        body = body.Replace(EmailTemplateManager.PROJECTDETAILSKEY, Me.Template.ProjectDescription)
        body = body.Replace(EmailTemplateManager.PROJECTCURRENTSTATUSKEY, Me.Template.CurrentStatus)
        body = body.Replace(EmailTemplateManager.PROJECTMISSINGITEMSKEY, Me.Template.MissingInfo)
        body = body.Replace(EmailTemplateManager.PORTALPASSWORDKEY, Me.Template.PortalPassword)
        body = body.Replace(EmailTemplateManager.PORTALPASSWORDLINK, Me.Template.PortalItemLink)
        body = body.Replace(EmailTemplateManager.PORTALDOCUMENTWEBLINKKEY, Me.Template.PortalItemLink)
        body = body.Replace(EmailTemplateManager.PORTALINVOICEDETAILSKEY, Me.Template.PortalItemLink)
        body = body.Replace(EmailTemplateManager.PORTALPAYMENTDETAILSKEY, Me.Template.PortalItemLink)
        body = body.Replace(EmailTemplateManager.PORTALPROJECTDETAILSKEY, Me.Template.PortalItemLink)
        body = body.Replace(EmailTemplateManager.PORTALWEBLINKKEY, Me.Template.PortalWebLink)
        body = body.Replace(EmailTemplateManager.PORTALMESSAGETEXT, Me.Template.Message)
        body = body.Replace(EmailTemplateManager.PAYMENTDETAILSKEY, Utility.GetPaymentDetails(Me.Template.PaymentID, Me.Template.HTML))

        closing = closing.Replace(EmailTemplateManager.MYCOMPANYNAMEKEY, Utility.GetMyCompanyNameByID(Me.Template.CompanyID))
        closing = closing.Replace(EmailTemplateManager.MYCOMPANYINFOKEY, Utility.GetMyCompanyAddressBlock(Me.Template.CompanyID, Me.Template.HTML))
        closing = closing.Replace(EmailTemplateManager.APPOINTMENTDETAILSKEY, Me.Template.AppointmentDetails)
        If Me.Template.InvoiceIDs IsNot Nothing Then
            closing = closing.Replace(EmailTemplateManager.INVOICEDETAILSKEY, Utility.GetInvoiceDetails(Me.Template.InvoiceIDs.ToArray(), Me.Template.HTML, False))
        End If
        closing = closing.Replace(EmailTemplateManager.DOCUMENTDETAILSKEY, Me.Template.DocumentDetails)
        closing = closing.Replace(EmailTemplateManager.PROJECTDETAILSKEY, Me.Template.ProjectDescription)
        closing = closing.Replace(EmailTemplateManager.PROJECTCURRENTSTATUSKEY, Me.Template.CurrentStatus)
        closing = closing.Replace(EmailTemplateManager.PROJECTMISSINGITEMSKEY, Me.Template.MissingInfo)
        closing = closing.Replace(EmailTemplateManager.PORTALPASSWORDKEY, Me.Template.PortalPassword)
        closing = closing.Replace(EmailTemplateManager.PORTALPASSWORDLINK, Me.Template.PortalItemLink)
        closing = closing.Replace(EmailTemplateManager.PORTALDOCUMENTWEBLINKKEY, Me.Template.PortalItemLink)
        closing = closing.Replace(EmailTemplateManager.PORTALINVOICEDETAILSKEY, Me.Template.PortalItemLink)
        closing = closing.Replace(EmailTemplateManager.PORTALPAYMENTDETAILSKEY, Me.Template.PortalItemLink)
        closing = closing.Replace(EmailTemplateManager.PORTALPROJECTDETAILSKEY, Me.Template.PortalItemLink)
        closing = closing.Replace(EmailTemplateManager.PORTALWEBLINKKEY, Me.Template.PortalWebLink)
        closing = closing.Replace(EmailTemplateManager.PORTALMESSAGETEXT, Me.Template.Message)
        closing = closing.Replace(EmailTemplateManager.PAYMENTDETAILSKEY, Utility.GetPaymentDetails(Me.Template.PaymentID, Me.Template.HTML))

        If Me.Template.HTML Then
            body = body.Replace(vbCrLf, "<br>")
            closing = closing.Replace(vbCrLf, "<br>")
        End If
    End Sub

    Private Sub GenerateEmailTemplate()
        If Not gotTextFields Then
            subject = Me.Template.Subject
            body = Me.Template.Body
            closing = Me.Template.Closing

            body = body.Replace("&lt;&lt;", "<<")
            body = body.Replace("&gt;&gt;", ">>")
            closing = closing.Replace("&lt;&lt;", "<<")
            closing = closing.Replace("&gt;&gt;", ">>")

            Dim letterTemplate As New FormLetterTemplate
            letterTemplate.FormLetterType = FormLetter.Form_Letter_Type.Client_Services
            subject = letterTemplate.ReplaceMergeFieldContact(subject, Me.Template.ID, 0, 0, 0, Nothing, Nothing)
            body = letterTemplate.ReplaceMergeFieldContact(body, Me.Template.ID, 0, 0, 0, Nothing, Nothing)
            closing = letterTemplate.ReplaceMergeFieldContact(closing, Me.Template.ID, 0, 0, 0, Nothing, Nothing)

            If Me.Template.TemplateType = TemplateTypes.BillingEmailInvoice Then
                Dim invoices As New InvoiceManager(Me.Template.ID, Me.Template.InvoiceIDs(0))
                If invoices IsNot Nothing AndAlso invoices.Count > 0 Then
                    letterTemplate.FormLetterType = FormLetter.Form_Letter_Type.Other
                    subject = letterTemplate.ReplaceMergeField(subject, Me.Template.ID, invoices(0).ProjectID, True, 0, 0)
                    body = letterTemplate.ReplaceMergeField(body, Me.Template.ID, invoices(0).ProjectID, True, 0, 0)
                    closing = letterTemplate.ReplaceMergeField(closing, Me.Template.ID, invoices(0).ProjectID, True, 0, 0)
                End If
            End If

            ReplaceMergeFields()
            gotTextFields = True
        End If
    End Sub

End Class
