''' <summary>
''' Turns a template type plus an ID into a finished email template by dispatching to a generator
''' chosen from a fixed table. CreateEmail picks the generator, has it build the template from the
''' ID, its type key and the TemplateData, then replaces the XML declaration in the HTML body with
''' an XHTML doctype. When the caller asks for it, CreateEmail also refuses a template that has no
''' recipients.
''' </summary>
Public Module TemplateGeneratorManager
    ''' <summary>
    ''' Built once when the module is first used; each type maps to one generator instance shared by
    ''' every call, so any state a generator keeps carries over between calls.
    ''' </summary>
    Private Generators As New Dictionary(Of TemplateTypes, ITemplateGenerator) From {
         {TemplateTypes.PortalNewInvoice, New PortalInvoiceTemplateGenerator},
         {TemplateTypes.PortalNewPayment, New PortalNewPaymentTemplateGenerator},
         {TemplateTypes.PortalNewProject, New PortalNewProjectTemplateGenerator},
         {TemplateTypes.PortalNewMessage, New PortalNewMessageTemplateGenerator},
         {TemplateTypes.PortalNewDocument, New PortalNewFileTemplateGenerator},
         {TemplateTypes.PortalNewClient, New PortalNewClientTemplateGenerator},
         {TemplateTypes.PortalResetPassword, New PortalResetPasswordTemplateGenerator},
         {TemplateTypes.PortalPasswordChanged, New PortalPasswordChangedTemplateGenerator},
         {TemplateTypes.PortalEmailChanged, New PortalEmailChangedTemplateGenerator},
         {TemplateTypes.PortalVerifyEmail, New PortalVerifyEmailTemplateGenerator},
         {TemplateTypes.BillingEmailInvoice, New BillingInvoiceTemplateGenerator},
         {TemplateTypes.BillingEmailStatement, New BillingStatementTemplateGenerator},
         {TemplateTypes.DocumentsEmailDoc, New DocumentInfoTemplateGenerator},
         {TemplateTypes.ProjectEmailCurrentStatus, New ProjectCurrentStatusTemplateGenerator},
         {TemplateTypes.ProjectEmailMissingInfo, New ProjectMissingInfoTemplateGenerator},
         {TemplateTypes.ScheduleManualEmailReminder, New ScheduleManualReminderTemplateGenerator},
         {TemplateTypes.ScheduleAutoEmailReminder1, New ScheduleAutoReminder1TemplateGenerator},
         {TemplateTypes.ScheduleAutoEmailReminder2, New ScheduleAutoReminder2TemplateGenerator},
         {TemplateTypes.ScheduleAutoEmailReminder3, New ScheduleAutoReminder3TemplateGenerator},
         {TemplateTypes.PortalScheduleAppointmentCreated, New PortalScheduleAppointmentCreatedTemplateGenerator},
         {TemplateTypes.PortalScheduleAppointmentChanged, New PortalScheduleAppointmentChangedTemplateGenerator},
         {TemplateTypes.PortalScheduleAppointmentConfirmed, New PortalScheduleAppointmentConfirmedTemplateGenerator},
         {TemplateTypes.PortalScheduleAppointmentCanceled, New PortalScheduleAppointmentCanceledTemplateGenerator},
         {TemplateTypes.RemoteQuestionnaire, New RemoteQuestionnaireTemplateGenerator},
         {TemplateTypes.BillingEmailPayment, New BillingPaymentTemplateGenerator},
         {TemplateTypes.BillingAPXEmailInvoice, New BillingApxInvoiceTemplateGenerator},
         {TemplateTypes.ReportAutomation, New ReportAutomationTemplateGenerator},
         {TemplateTypes.BillingAPXEmailRetainer, New BillingApxEmailRetainerGenerator}
     }

    Public Function CreateEmail(ID As Integer, ID_Type As String, TemplateType As TemplateTypes, TemplateData As TemplateData,
    Optional emailRequired As Boolean = False) As ITemplate
        ' A type absent from the table fails here, before any generation or database work.
        If Not Generators.ContainsKey(TemplateType) Then Throw New MissingTemplateGenerator(TemplateType.ToString & " template generator has not been created yet, please do so.")
        Dim t = Generators(TemplateType).GenerateTemplate(ID, ID_Type, TemplateData)
        ' The replace needs an exact text match, so a declaration with other attributes or spacing
        ' stays in place; a Nothing HTMLBody throws NullReferenceException.
        t.HTMLBody = t.HTMLBody.Replace("<?xml version=""1.0"" ?>", "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">")
        If emailRequired Then
            ' Both a Nothing list and an empty one fail; with emailRequired left False, a template
            ' without recipients is returned as is.
            If t.EmailTo Is Nothing OrElse t.EmailTo.Count = 0 Then

                Throw New MissingFieldException("The email cannot be sent because the recipient does not have an email address. Please add an email address and try again.")

            End If
        End If
        Return t
    End Function

    ''' <summary>
    ''' Being private, this exception type cannot be caught by name outside the module, only as
    ''' Exception.
    ''' </summary>
    Private Class MissingTemplateGenerator
        Inherits Exception

        Public Sub New(ByVal errorMessage As String)
            MyBase.New(errorMessage)
        End Sub

    End Class
End Module
