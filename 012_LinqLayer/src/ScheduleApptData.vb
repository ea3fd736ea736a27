Partial Public Class ScheduleManager

    ''' <summary>
    ''' What ProcessMultiApptRequest needs to build a multiple-staff group: the appointment to copy
    ''' (template), the staff, and the days from StartDate to EndDate, each at ApptTime.
    ''' </summary>
    Public Structure MultipleApptData
        Public template As Schedule
        Public Employees As List(Of Integer)
        Public ContactID As Integer
        Public ContactName As String
        Public DisplayAs As String
        Public Notes As String
        Public StartDate As Date
        Public EndDate As Date
        Public ApptTime As Date
        Public DurationHr As Integer
        Public DurationMin As Integer
        Public IsAllDay As Boolean
        Public Personal As Boolean
        Public PrintClientReminder As Boolean
        Public ProjectID As Integer
        Public ScheduleTypeID As Integer
        Public PopupOn As Boolean
        Public ReminderOn As Boolean
        Public ReminderUnit As Integer
        Public ReminderValue As Integer
        Public reminderTime As Date
        Public RemindEveryDay As Boolean
    End Structure

    ''' <summary>
    ''' What CreateRepeatingAppointment needs for a series: the root appointment whose times are
    ''' copied to each day, and the details every member shares.
    ''' </summary>
    Public Structure RepeatingApptData
        Public Root As Schedule
        Public EmployeeID As Integer
        Public MultiEmployees As List(Of Integer)
        Public ContactID As Integer
        Public ContactName As String
        Public DisplayAs As String
        Public Notes As String
        Public PhoneNumber As String
        Public LocationID As Integer
        Public ScheduleTypeID As Integer
        Public StatusID As Integer
        Public ProjectID As Integer
        Public WorkCodeID As Integer
        Public Priority As Integer
        Public IsAllDay As Boolean
        Public PopupOn As Boolean
        Public PopupUnit As Integer
        Public PopupValue As Integer
        Public ReminderOn As Boolean
        Public ReminderUnit As Integer
        Public ReminderValue As Integer
    End Structure

End Class
