''' <summary>
''' Activity-list entry kinds by the names the list's completion and priority code uses; the
''' numbers are the stored fldEventTypeID values (see Activity.EventTypes). CaseStatus is
''' CASE_STAT_EVENT. Kinds no writer here produces get numbers from 100 up.
''' </summary>
Public Enum EventListTypeEnum
    [Call] = 1
    ToDo = 2
    Schedule = 3
    Project = 4
    NewProject = 4
    ProjectStatus = 5
    Note = 7
    CaseStatus = 12
    DocumentReview = 17
    ProjectNote = 18
    Prebill = 100
    Email = 101
    CurrentTimer = 102
    Signature = 103
    Letter = 104
    PrebillPayment = 105
    OrganizationOffice = 106
    OrganizationContact = 107
    Organization = 108
    InternalCalendar = 109
    DocumentRouting = 110
    ProjectDocument = 111
    Deposition = 112
    DepositionParticipant = 113
    DepositionSegment = 114
    CaseInvolvement = 115
    MailLog = 116
    ProjectChecklist = 117
    TransactionTicket = 118
    DropboxFile = 119
    OtherContactActivity = 120
    NewOtherContact = 121
    ProjectEstimate = 122
End Enum

''' <summary>
''' Where an invoice setting of a contact comes from; 1 is the company's preference.
''' </summary>
Public Enum InvoiceSettingSource
    Preference = 1
End Enum

''' <summary>
''' Where an invoice setting of a contact comes from (DatabaseUpdate's name); 1 is the global
''' (company) setting, as InvoiceSettingSource.Preference.
''' </summary>
Public Enum InvoiceSourceType
    FromGlobal = 1
End Enum

''' <summary>
''' Event type id of a document's link to a project (tblDocumentEventRelationship.fldEventTypeID),
''' the activity-list number of a project.
''' </summary>
Public Enum OTEventType
    Project = 4
End Enum

Public Enum DocEventType
    Project = 4
End Enum

''' <summary>
''' Reminder units, as ReminderUnitString reads them: 1 minutes, 2 hours, 3 days.
''' </summary>
Public Enum ReminderUnits
    Minutes = 1
    Hours = 2
    Days = 3
End Enum

Public Enum ReminderIntervals
    DaysBeforeEndDate = 3
End Enum

''' <summary>
''' Activity-list reminders of a project; the unprocessed-tasks entry is EXEMPT_ORG (15).
''' </summary>
Public Enum ReminderTypes
    ProjectUnprocessedTasks = 15
End Enum

''' <summary>
''' The company's budget roll-over choice (MyCompany2.BudgetRollOverOption).
''' </summary>
Public Enum BudgetRollOverOptions
    RollOverLastYearActual = 2
End Enum

''' <summary>
''' Source kinds of a time card (tblTimeCard.fldTimeCardSource), the activity-list numbers.
''' </summary>
Public Enum ActivityLogType
    eReviewForms = 17
End Enum

''' <summary>
''' How document-management folders are laid out (MyCompany.DocumentManageFoldersSelection).
''' </summary>
Public Enum EnumDocumentManageFoldersSelection
    Category = 0
    YearProject = 1
    YearSlashProject = 2
End Enum

''' <summary>
''' Load flags for ProjectManager(ProjectID, runUpdate): 1 is the default load.
''' </summary>
Public Enum ProjectManagerOptions As Byte
    IncludeInactive = 1
End Enum

Public Enum view_type As Byte
    active_only = 1
End Enum

''' <summary>
''' When a late fee is not calculated again (the company's late-fee setting).
''' </summary>
Public Enum otsLateFeeDoNotCalcOption
    EveryThirty = 1
    PeriodDays = 2
End Enum

''' <summary>
''' Which contacts a ContactManager load keeps by their current flag; -1 keeps all (the value the
''' other callers pass as a number).
''' </summary>
Public Enum ActiveMode
    All = -1
End Enum
