''' <summary>
''' Two enumerations with explicit integer values: TemplateTypes numbers message and email templates
''' from 1 to 28 with no gaps, and VOIPSystemTypes has a single member valued 1.
''' </summary>
Public Enum TemplateTypes
    ''' <summary>
    ''' Neither enum names the value 0, so a variable of either type left uninitialized holds an
    ''' unnamed value.
    ''' </summary>
    PortalNewClient = 1
    PortalPasswordChanged = 2
    PortalNewDocument = 3
    PortalNewInvoice = 4
    PortalNewPayment = 5
    PortalNewProject = 6
    DocumentsEmailDoc = 7
    ProjectEmailCurrentStatus = 8
    ProjectEmailMissingInfo = 9
    BillingEmailInvoice = 10
    ScheduleManualEmailReminder = 11
    BillingEmailStatement = 12
    PortalResetPassword = 13
    PortalNewMessage = 14
    PortalVerifyEmail = 15
    PortalEmailChanged = 16
    PortalScheduleAppointmentCreated = 17
    PortalScheduleAppointmentChanged = 18
    PortalScheduleAppointmentConfirmed = 19
    PortalScheduleAppointmentCanceled = 20
    ScheduleAutoEmailReminder1 = 21
    ScheduleAutoEmailReminder2 = 22
    ScheduleAutoEmailReminder3 = 23
    RemoteQuestionnaire = 24
    BillingEmailPayment = 25
    BillingAPXEmailInvoice = 26
    ReportAutomation = 27
    BillingAPXEmailRetainer = 28
End Enum

Public Enum VOIPSystemTypes
    Crexendo = 1
End Enum
