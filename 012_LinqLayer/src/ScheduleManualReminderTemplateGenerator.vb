Public Class ScheduleManualReminderTemplateGenerator
    Inherits BaseTemplateGenerator

    Public Sub New()
        MyBase.New(
            ReplaceBasePortalInfo(),
            SharedScheduleFunctions.ReplaceScheduleDetails(HtmlTab, PlainTab, HtmlNewLine, PlainNewLine)
            )
    End Sub

    Public Overrides Function GenerateTemplate(ID As Integer, ID_Type As String, TemplateData As TemplateData) As ITemplate
        TemplateData.ResolveIDType(ID, ID_Type)
        ' Runs before ProcessTemplate so that the email_to it sets is in TemplateData when the
        ' template is built.
        FindAppointmentEmail(TemplateData)
        Return ProcessTemplate(TemplateTypes.ScheduleManualEmailReminder, TemplateData)
    End Function
End Class
