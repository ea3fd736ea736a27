Partial Public Module Utility

    ''' <summary>
    ''' Adds or updates one employee's type-3 entry for an appointment. Each associated employee
    ''' has an entry of their own, found by GetEventID with the employee. Written as for a to-do:
    ''' ReminderOn puts it on the activity list, Popup sets its popup reminder.
    ''' </summary>
    Public Sub CreateActivityListEvent(ByVal s As Schedule, ByVal empID As Integer, ByVal am As ActivityManager)
        Dim actNew As Activity
        Dim bolLoaded As Boolean = False

        SyncLock _activityCreateLock
            Dim intActivityId As Integer = GetEventID(s.AppointmentID, 3, empID)

            If intActivityId <> 0 Then
                bolLoaded = True
                actNew = am.GetActivity(intActivityId)

                If actNew Is Nothing Then
                    actNew = am.AddNew
                End If
            Else
                actNew = am.AddNew
            End If

            actNew.EmployeeID = empID
            actNew.EventTypeID = 3
            actNew.EventDate = s.ScheduleBegin.Date
            actNew.EventTime = s.ScheduleBegin
            actNew.CompanyName = GetCompanyName(s.ContactID)
            actNew.ContactID = s.ContactID

            ' As for calls and to-dos: the appointment type's description leads when a type is set.
            If s.TypeID.GetValueOrDefault <> 0 Then
                actNew.Description = s.ScheduleTypeDesc & ": " & s.EditString
            Else
                actNew.Description = s.EditString
            End If

            actNew.CompletedFromActivityList = False
            actNew.Deleted = False
            actNew.EventFrom = GetStaffFullName(s.Maker)
            actNew.ID = s.AppointmentID
            actNew.Notes = s.Notes
            actNew.Priority = s.Priority
            actNew.BudgetHours = s.BudgetHours

            If Not bolLoaded Then
                actNew.Unread = True
                actNew.Dismissed = False
                actNew.Done = False
            End If

            If s.Completed Then
                actNew.Done = True
            End If

            If s.ReminderOn Then
                actNew.ActivityListOn = s.ReminderOn
                actNew.ActivityListDate = GetReminderDate(s.ScheduleBegin, s.ReminderUnit, s.ReminderValue)
                actNew.ActivityListUnit = s.ReminderUnit
                actNew.ActivityListValue = s.ReminderValue
            Else
                actNew.ActivityListOn = 0
            End If

            If s.Popup Then
                actNew.PopupOn = True
                actNew.ReminderDate = GetReminderDate(s.ScheduleBegin, s.PopupUnit, s.PopupValue)
                actNew.PopupUnit = s.PopupUnit
                actNew.PopupValue = s.PopupValue
            Else
                actNew.PopupOn = False
            End If

            am.Save(actNew)
        End SyncLock
    End Sub

End Module
