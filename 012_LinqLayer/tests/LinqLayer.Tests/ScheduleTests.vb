Imports Xunit

''' <summary>
''' An appointment's own rules that ScheduleManager builds on: completion, moving its edges, and
''' asking for a multiple-staff group when staff are added.
''' </summary>
Public Class ScheduleTests

    <Fact>
    Public Sub CompletingStampsWhoAndWhenAndTellsTheManager()
        RegistrySettings.UseFakeReg = True
        RegistrySettings.EmployeeID = 7
        Dim appt As New Schedule(New tblSchedule)
        Dim completed As Schedule = Nothing
        AddHandler appt.AppointmentCompleted, Sub(ByRef a As Schedule) completed = a

        appt.Completed = True

        Assert.Same(appt, completed)
        Assert.Equal(7, appt.CompletedStaffID)
        Assert.Equal(Date.Today, appt.CompletedDate.Date)
        Assert.True(appt.ReminderNeedsUpdated)

        appt.Completed = False
        Assert.Equal(0, appt.CompletedStaffID)
        Assert.Equal(NullDate, appt.CompletedDate)
    End Sub

    <Fact>
    Public Sub MovingBothEdgesKeepsTheDurationUnlessAskedTo()
        Dim appt As New Schedule(New tblSchedule)
        appt.DurationHr = 2
        appt.DurationMin = 0

        appt.SetBeginEndTime(#3/5/2024 9:00 AM#, #3/6/2024 11:45 AM#, False)
        Assert.Equal(2, appt.DurationHr)
        Assert.Equal(#3/5/2024#, appt.ScheduleDate)
        Assert.True(appt.MovedBeginTime AndAlso appt.MovedEndTime)

        appt.SetBeginEndTime(#3/5/2024 9:00 AM#, #3/6/2024 11:45 AM#, True)
        Assert.Equal(26, appt.DurationHr)
        Assert.Equal(45, appt.DurationMin)
        Assert.Equal(New TimeSpan(26, 45, 0), appt.TelerikDuration)
    End Sub

    <Fact>
    Public Sub SecondStaffMemberAsksForAGroupOnTheAppointmentsDay()
        Dim appt As New Schedule(New tblSchedule)
        appt.EmployeeID = 3
        appt.BeginTime = #3/5/2024 2:30 PM#
        Dim requested As ScheduleManager.MultipleApptData? = Nothing
        AddHandler appt.CreateMultipleGroupRequested, Sub(ByRef a As Schedule, ByRef d As ScheduleManager.MultipleApptData) requested = d

        appt.AssociatedEmployees = New List(Of Integer) From {3}
        Assert.False(requested.HasValue)

        appt.AssociatedEmployees = New List(Of Integer) From {3, 8}
        Assert.True(requested.HasValue)
        Assert.Same(appt, requested.Value.template)
        Assert.Equal({3, 8}, requested.Value.Employees)
        Assert.Equal(#3/5/2024#, requested.Value.StartDate)
        Assert.Equal(requested.Value.StartDate, requested.Value.EndDate)
    End Sub

    <Fact>
    Public Sub ADurationGivesTheTicksOfItsStart()
        Assert.Equal(#3/5/2024 9:00 AM#.Ticks, New DateTimeDuration(#3/5/2024 9:00 AM#, TimeSpan.FromHours(1)).Ticks)
    End Sub

End Class
