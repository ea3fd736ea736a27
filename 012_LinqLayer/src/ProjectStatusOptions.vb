''' <summary>
''' Gathers a project's status and reminder options. Every field starts from the company-wide
''' MyCompany default, and the constructor then overwrites most of them from the first record a
''' ProjectDescriptionManager returns for one project description ID. If no record comes back, the
''' defaults stand. The Using block disposes the manager once copying ends, so the object afterwards
''' holds only plain values.
''' </summary>
Public Class ProjectStatusOptions
    ''' <summary>
    ''' Unlike the other fields this has no company default, so it stays 0 unless a record is found.
    ''' </summary>
    Public OptionSource As Integer
    ''' <summary>
    ''' Field initializers run before the constructor body, which is what lets these MyCompany
    ''' values serve as fallbacks.
    ''' </summary>
    Public UseStatusGroups As Boolean = MyCompany.ProjectUseStatusGroups
    Public EnforceStatusOrder As Boolean = MyCompany.ProjectEnforceStatusOrder
    Public AllowMultipleStatuses As Boolean = MyCompany.ProjectAllowMultipleStatuses
    Public CreateStatusGroups As Boolean = MyCompany.ProjectCreateStatusGroups
    Public DefaultStatusID As Integer = MyCompany.ProjectDefaultStatusID

    Public AutoFillStatusBegin As Boolean = MyCompany.AutoFillStatusBegin
    Public AutoFillStatusEnd As Boolean = MyCompany.AutoFillStatusEnd

    Public AssignToPreviousStaff As Boolean = MyCompany.AssignToPreviousStaff
    Public UseDeadlineReminder As Boolean = MyCompany.UseProjectDeadlineReminder
    Public CompleteProjectOnLastAssignment As Boolean = MyCompany.CompleteProjectOnLastAssignment
    Public ReminderOn As Boolean = MyCompany.DefaultProjectDueDateTaskListOn
    Public ReminderValue As Integer = MyCompany.DefaultProjectDueDateTaskListValue
    Public Popup As Boolean = MyCompany.ProjectPopup
    Public PopupValue As Integer = MyCompany.ProjectPopupValue
    Public UnprocessedTaskListOn As Boolean = MyCompany.DefaultProjecStatustUnprocessedTaskListOn
    Public UnprocessedTaskListValue As Integer = MyCompany.DefaultProjecStatustUnprocessedTaskListValue
    Public UnprocessedOn As Boolean = MyCompany.ProjectStatusUnprocessedPopupOn
    Public UnprocessedValue As Integer = MyCompany.ProjectStatusUnprocessedPopupValue
    Public NotUnprocessedTaskListOn As Boolean = MyCompany.DefaultProjecStatustNotUnprocessedTaskListOn
    Public NotUnprocessedActivityListDays As Integer = MyCompany.NotUnprocessedActivityListDays
    Public NotUnprocessedOn As Boolean = MyCompany.ProjectStatusNotUnprocessedPopupOn
    Public NotUnprocessedPopupDays As Boolean = MyCompany.NotUnprocessedPopupDays
    Public Sub New(ProjectDescID As Integer)
        Using pdMan As New ProjectDescriptionManager(ProjectDescID)
            ' With Count 0 the block is skipped and every field keeps its initializer value. Only
            ' record 0 is read, so any further records are ignored.
            If pdMan.Count > 0 Then
                OptionSource = pdMan(0).AssignmentOptionsSource
                ' The status fields are filled from the record's assignment-named counterparts,
                ' e.g. UseStatusGroups from UseAssignmentGroups.
                UseStatusGroups = pdMan(0).UseAssignmentGroups
                EnforceStatusOrder = pdMan(0).EnforceAssignmentOrder
                AllowMultipleStatuses = pdMan(0).AllowMultipleAssignments
                CreateStatusGroups = pdMan(0).CreateAssignmentGroups
                DefaultStatusID = pdMan(0).DefaultAssignmentID

                AutoFillStatusBegin = pdMan(0).AutoFillStatusBegin
                AutoFillStatusEnd = pdMan(0).AutoFillStatusEnd

                AssignToPreviousStaff = pdMan(0).AssignToPreviousStaff
                UseDeadlineReminder = pdMan(0).UseProjectDeadlineReminder
                CompleteProjectOnLastAssignment = pdMan(0).CompleteProjectOnLastAssignment
                Popup = pdMan(0).ProjectPopupReminder
                PopupValue = pdMan(0).ProjectPopupReminderValue

                ' ReminderOn and ReminderValue come from the record's activity-list settings, not
                ' from a property named for reminders.
                ReminderOn = pdMan(0).AddProjectToActivityList
                ReminderValue = pdMan(0).ProjectActivityListValue

                UnprocessedOn = pdMan(0).UnprocessedPopupOn
                UnprocessedValue = pdMan(0).UnprocessedPopupValue
                UnprocessedTaskListOn = pdMan(0).UnprocessedTaskListOn
                UnprocessedTaskListValue = pdMan(0).UnprocessedTaskListValue
                ' The NotUnprocessed fields come from the default-status popup and activity-list
                ' properties.
                NotUnprocessedOn = pdMan(0).DefaultStatusPopupOn
                NotUnprocessedPopupDays = pdMan(0).DefaultStatusPopupValue
                NotUnprocessedTaskListOn = pdMan(0).AddToActivityList
                NotUnprocessedActivityListDays = pdMan(0).ActivityListInterval
            End If
        End Using
    End Sub
End Class
