' Builds the argument object for an appointment-creation overload, filling it with company-wide
' popup and reminder settings and an employee-specific default duration, and supplies a descending
' date comparer for schedules. The five-argument Create (the one taking IsAllDay and EventTypeID)
' does all the setup; the shorter overload only derives IsAllDay and an event type before
' delegating to it.
Imports LinqLayer.Schedule

Partial Public Class ScheduleManager
    Implements IAuditManager(Of Schedule), IDisposable

#Region " Lame Objects for Advanced CreateAppt OVerload "

    Public Class CreateAppointmentEventArgs
        Inherits EventArgs

        Public Property ContactID As Integer
        Public Property Employees As List(Of Integer)
        Public Property Days As List(Of Date)
        Public Property Duration As TimeSpan
        Public Property Priority As Integer
        Public Shared Function Create(ContactID As Integer, EmployeeID As Integer,
                                      StartDate As DateTime, Duration As TimeSpan) As Object
            ' A zero duration is treated as an all-day event, so on this path the later
            ' employee-duration lookup never runs; the event type is passed as 0.
            Return Create(ContactID, EmployeeID, StartDate, Duration, (Duration.TotalSeconds = 0), 0)
        End Function
        ''' give an inital check to see if duration is sane
        Public Shared Function Create(ContactID As Integer, EmployeeID As Integer,
                                      StartDate As DateTime, Duration As TimeSpan, IsAllDay As Boolean, EventTypeID As Integer) As CreateAppointmentEventArgs
            ' Employees and Days start as single-item lists holding the given employee and start
            ' date.
            Dim ea = New CreateAppointmentEventArgs
            ea.Employees = New List(Of Integer)
            ea.Days = New List(Of Date)
            ea.Employees.Add(EmployeeID)
            ea.Days.Add(StartDate)
            ea.Duration = Duration
            ea.EventTypeID = EventTypeID
            ea.IsAllDay = IsAllDay
            If (MyCompany.Cache.MyCompany.SchedulePopup) Then
                ea.PopupOn = True
                ea.PopupUnit = MyCompany.Cache.MyCompany.SchedulePopupUnit
                ea.PopupValue = MyCompany.Cache.MyCompany.SchedulePopupValue
                ' Stored zero values fall back to unit 3 and value 5, so an enabled popup never
                ' has a zero setting.
                If ea.PopupUnit = 0 Then ea.PopupUnit = 3
                If ea.PopupValue = 0 Then ea.PopupValue = 5
            End If
            If (MyCompany.Cache.MyCompany.ScheduleReminderOn) Then
                ea.ReminderOn = True
                ea.ReminderUnit = MyCompany.Cache.MyCompany.ScheduleReminderUnit
                ea.ReminderValue = MyCompany.Cache.MyCompany.ScheduleReminderValue
                If ea.ReminderUnit = 0 Then ea.ReminderUnit = 3
                If ea.ReminderValue = 0 Then ea.ReminderValue = 5
            End If


            ' Timed appointments with no duration take the employee's default in minutes, e.g. 1
            ' hour 15 minutes gives 75; when the lookup yields null, nz falls back to 30.
            If ea.Duration.TotalMinutes = 0 AndAlso Not ea.IsAllDay Then
                ea.Duration = TimeSpan.FromMinutes(
                    CInt(nz(DLookup("(IsNull(fldScheduleDurationHr,0) * 60) + IsNull(fldScheduleDurationMin,0)", _
                                "tblEmployees",
                                String.Format("fldEmployeeID = {0}", EmployeeID)), 30)))
            End If
            ' A new instance always has Priority 0 here, so every result gets priority 3.
            If ea.Priority = 0 Then ea.Priority = 3

            Return ea
        End Function
        Public Property EventTypeID As Integer
        Public Property IsAllDay As Boolean
        Public Property ReminderOn As Boolean
        Public Property ReminderUnit As Integer
        Public Property ReminderValue As Integer
        Public Property PopupOn As Boolean
        Public Property PopupUnit As Integer
        Public Property PopupValue As Integer
    End Class
#End Region


#Region " Generic Stuff "

    Public Class SortByDateDesc

        ''' <summary>
        ''' Sorts newest BeginTime first by negating the ascending comparison, and places Nothing
        ''' entries after all non-null schedules.
        ''' </summary>
        Public Function Compare(ByVal x As Schedule, _
            ByVal y As Schedule) As Integer

            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                End If
                Return 1
            End If

            If y Is Nothing Then
                Return -1
            End If

            Return -1 * x.BeginTime.CompareTo(y.BeginTime)

        End Function

    End Class

    Private Class EmployeeFilter
        Public Property EmployeeIDs As List(Of Integer)

        Sub New(empIDs As List(Of Integer), schd As tblSchedule)
        End Sub
    End Class
#End Region


End Class
