''' <summary>
''' The signed-in user's company settings as shared properties, so project code can read a
''' default as MyCompany.X. Each reads the cached company (Cache()), which picks up changes made
''' in the database within a minute. .Company names the tblMyCompanyInfo2 half;
''' .MyCompany, the other half, is an extension (MyCompanyExtensions): a member of that name would
''' hide the class from its own nested classes.
''' </summary>
Partial Public Class MyCompany
    Implements IDisposable

    ''' <summary>
    ''' The tblMyCompanyInfo2 half of this company (the same object as MyCompany2).
    ''' </summary>
    Public ReadOnly Property Company As MyCompanyInfo2
        Get
            Return MyCompany2
        End Get
    End Property

#Region "Current company settings"
    Public Shared ReadOnly Property ActivityListDeliveryRedAlert As Integer
        Get
            Return Cache().MyCompany2.ActivityListDeliveryRedAlert
        End Get
    End Property

    Public Shared ReadOnly Property ActivityListDeliveryYellowAlert As Integer
        Get
            Return Cache().MyCompany2.ActivityListDeliveryYellowAlert
        End Get
    End Property

    Public Shared ReadOnly Property CompanyTypeID As Single
        Get
            Return Cache().MyCompany1.CompanyTypeID
        End Get
    End Property

    Public Shared ReadOnly Property DefaultProjecStatustNotUnprocessedTaskListOn As Boolean
        Get
            Return Cache().MyCompany1.DefaultProjecStatustNotUnprocessedTaskListOn
        End Get
    End Property

    Public Shared ReadOnly Property DefaultProjecStatustUnprocessedTaskListOn As Boolean
        Get
            Return Cache().MyCompany1.DefaultProjecStatustUnprocessedTaskListOn
        End Get
    End Property

    Public Shared ReadOnly Property DefaultProjecStatustUnprocessedTaskListValue As Integer
        Get
            Return Cache().MyCompany1.DefaultProjecStatustUnprocessedTaskListValue
        End Get
    End Property

    Public Shared ReadOnly Property DefaultProjectDueDateTaskListOn As Boolean
        Get
            Return Cache().MyCompany1.DefaultProjectDueDateTaskListOn
        End Get
    End Property

    Public Shared ReadOnly Property DefaultProjectDueDateTaskListValue As Integer
        Get
            Return Cache().MyCompany1.DefaultProjectDueDateTaskListValue
        End Get
    End Property

    Public Shared ReadOnly Property DefaultProjectPriority As Integer?
        Get
            Return Cache().MyCompany2.DefaultProjectPriority
        End Get
    End Property

    Public Shared ReadOnly Property DocumentManageFoldersSelection As Integer
        Get
            Return Cache().MyCompany1.DocumentManageFoldersSelection
        End Get
    End Property

    Public Shared ReadOnly Property IncludeCredits As Boolean
        Get
            Return Cache().MyCompany1.IncludeCredits
        End Get
    End Property

    Public Shared ReadOnly Property NotUnprocessedActivityListDays As Integer
        Get
            Return Cache().MyCompany2.NotUnprocessedActivityListDays
        End Get
    End Property

    Public Shared ReadOnly Property NotUnprocessedPopupDays As Integer
        Get
            Return Cache().MyCompany2.NotUnprocessedPopupDays
        End Get
    End Property

    Public Shared ReadOnly Property ProjectActivityListRed As Boolean
        Get
            Return Cache().MyCompany1.ProjectActivityListRed
        End Get
    End Property

    Public Shared ReadOnly Property ProjectActivityListRedCost As Double
        Get
            Return Cache().MyCompany1.ProjectActivityListRedCost
        End Get
    End Property

    Public Shared ReadOnly Property ProjectActivityListRedHour As Double
        Get
            Return Cache().MyCompany1.ProjectActivityListRedHour
        End Get
    End Property

    Public Shared ReadOnly Property ProjectActivityListRedPrice As Double
        Get
            Return Cache().MyCompany1.ProjectActivityListRedPrice
        End Get
    End Property

    Public Shared ReadOnly Property ProjectActivityListYellow As Boolean
        Get
            Return Cache().MyCompany1.ProjectActivityListYellow
        End Get
    End Property

    Public Shared ReadOnly Property ProjectActivityListYellowCost As Double
        Get
            Return Cache().MyCompany1.ProjectActivityListYellowCost
        End Get
    End Property

    Public Shared ReadOnly Property ProjectActivityListYellowHour As Double
        Get
            Return Cache().MyCompany1.ProjectActivityListYellowHour
        End Get
    End Property

    Public Shared ReadOnly Property ProjectActivityListYellowPrice As Double
        Get
            Return Cache().MyCompany1.ProjectActivityListYellowPrice
        End Get
    End Property

    Public Shared ReadOnly Property ProjectPopUpReminderRedCost As Double
        Get
            Return Cache().MyCompany1.ProjectPopUpReminderRedCost
        End Get
    End Property

    Public Shared ReadOnly Property ProjectPopUpReminderRedHour As Double
        Get
            Return Cache().MyCompany1.ProjectPopUpReminderRedHour
        End Get
    End Property

    Public Shared ReadOnly Property ProjectPopUpReminderRedPrice As Double
        Get
            Return Cache().MyCompany1.ProjectPopUpReminderRedPrice
        End Get
    End Property

    Public Shared ReadOnly Property ProjectPopup As Boolean
        Get
            Return Cache().MyCompany1.ProjectPopup
        End Get
    End Property

    Public Shared ReadOnly Property ProjectPopupReminderRed As Boolean
        Get
            Return Cache().MyCompany1.ProjectPopupReminderRed
        End Get
    End Property

    Public Shared ReadOnly Property ProjectPopupReminderYellow As Boolean
        Get
            Return Cache().MyCompany1.ProjectPopupReminderYellow
        End Get
    End Property

    Public Shared ReadOnly Property ProjectPopupReminderYellowCost As Double
        Get
            Return Cache().MyCompany1.ProjectPopupReminderYellowCost
        End Get
    End Property

    Public Shared ReadOnly Property ProjectPopupReminderYellowHour As Double
        Get
            Return Cache().MyCompany1.ProjectPopupReminderYellowHour
        End Get
    End Property

    Public Shared ReadOnly Property ProjectPopupReminderYellowPrice As Double
        Get
            Return Cache().MyCompany1.ProjectPopupReminderYellowPrice
        End Get
    End Property

    Public Shared ReadOnly Property ProjectPopupValue As Integer
        Get
            Return Cache().MyCompany1.ProjectPopupValue
        End Get
    End Property

    Public Shared ReadOnly Property ProjectStatusNotUnprocessedPopupOn As Boolean
        Get
            Return Cache().MyCompany1.ProjectStatusNotUnprocessedPopupOn
        End Get
    End Property

    Public Shared ReadOnly Property ProjectStatusUnprocessedPopupOn As Boolean
        Get
            Return Cache().MyCompany1.ProjectStatusUnprocessedPopupOn
        End Get
    End Property

    Public Shared ReadOnly Property ProjectStatusUnprocessedPopupValue As Integer
        Get
            Return Cache().MyCompany1.ProjectStatusUnprocessedPopupValue
        End Get
    End Property

    Public Shared ReadOnly Property ReminderDeliveryRedAlert As Integer
        Get
            Return Cache().MyCompany2.ReminderDeliveryRedAlert
        End Get
    End Property

    Public Shared ReadOnly Property ReminderDeliveryYellowAlert As Integer
        Get
            Return Cache().MyCompany2.ReminderDeliveryYellowAlert
        End Get
    End Property

    Public Shared ReadOnly Property ProjectUseStatusGroups As Boolean
        Get
            Return Cache().MyCompany1.ProjectUseStatusGroups
        End Get
    End Property

    Public Shared ReadOnly Property ProjectEnforceStatusOrder As Boolean
        Get
            Return Cache().MyCompany1.ProjectEnforceStatusOrder
        End Get
    End Property

    Public Shared ReadOnly Property ProjectAllowMultipleStatuses As Boolean
        Get
            Return Cache().MyCompany1.ProjectAllowMultipleStatuses
        End Get
    End Property

    Public Shared ReadOnly Property ProjectCreateStatusGroups As Boolean
        Get
            Return Cache().MyCompany1.ProjectCreateStatusGroups
        End Get
    End Property

    Public Shared ReadOnly Property ProjectDefaultStatusID As Integer
        Get
            Return Cache().MyCompany1.ProjectDefaultStatusID
        End Get
    End Property

    Public Shared ReadOnly Property AutoFillStatusBegin As Boolean
        Get
            Return Cache().MyCompany2.AutoFillStatusBegin
        End Get
    End Property

    Public Shared ReadOnly Property AutoFillStatusEnd As Boolean
        Get
            Return Cache().MyCompany2.AutoFillStatusEnd
        End Get
    End Property

    Public Shared ReadOnly Property AssignToPreviousStaff As Boolean
        Get
            Return Cache().MyCompany2.AssignToPreviousStaff
        End Get
    End Property

    Public Shared ReadOnly Property UseProjectDeadlineReminder As Boolean
        Get
            Return Cache().MyCompany2.UseProjectDeadlineReminder
        End Get
    End Property

    Public Shared ReadOnly Property CompleteProjectOnLastAssignment As Boolean
        Get
            Return Cache().MyCompany2.CompleteProjectOnLastAssignment
        End Get
    End Property
#End Region

End Class

Public Module MyCompanyExtensions
    ''' <summary>
    ''' The tblMyCompanyInfo half of a company (the same object as MyCompany1).
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function MyCompany(company As MyCompany) As MyCompany.MyCompanyInfo1
        Return company.MyCompany1
    End Function
End Module
