Imports Xunit

''' <summary>
''' Loading appointments: the completed ones (Load_Type.LoadAll), read through the data context the
''' manager opens itself, on the server the program is set to; deleting one with its activity-list event.
''' </summary>
Public Class ScheduleManagerTests

    <Fact>
    Public Sub CompletedAppointmentsLoad()
        StandIn.Use()
        Try
            Dim done As New tblSchedule With {.fldScheduleBegin = Date.Today, .fldScheduleCompleted = True}
            Dim open As New tblSchedule With {.fldScheduleBegin = Date.Today, .fldScheduleCompleted = False}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblSchedules.InsertAllOnSubmit({done, open})
                db.SubmitChanges()
            End Using

            Using appointments As New ScheduleManager(Load_Type.LoadAll)
                Dim ids = appointments.Select(Function(s) s.ScheduleID).ToList
                Assert.Contains(done.fldScheduleID, ids)
                Assert.DoesNotContain(open.fldScheduleID, ids)
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub DeletingAnAppointmentRemovesItAndItsActivityListEvent()
        StandIn.Use()
        Try
            Using appointments As New ScheduleManager(0, ScheduleManager.ID_Type.ScheduleID)
                Dim appointment = appointments.AddNew()
                appointment.EmployeeID = StandIn.NewID()
                appointment.BeginTime = Date.Today.AddHours(9)
                appointment.EndTime = Date.Today.AddHours(10)
                appointment.Popup = True
                appointments.Save(appointment)
                Dim id = appointment.AppointmentID
                Assert.NotEqual(0, GetEventID(id, 3))

                appointments.Delete(appointment)

                Assert.Equal(0, GetEventID(id, 3))
                Using db As New PelriNorDataContext(StandIn.ConnectionString)
                    Assert.False(db.tblSchedules.Any(Function(s) s.fldScheduleID = id))
                End Using
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub RefreshingAnAppointmentDeletedElsewhereDropsIt()
        StandIn.Use()
        Try
            Dim gone As New tblSchedule With {.fldScheduleBegin = Date.Today}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblSchedules.InsertOnSubmit(gone)
                db.SubmitChanges()
            End Using
            Using appointments As New ScheduleManager(gone.fldScheduleID, ScheduleManager.ID_Type.ScheduleID)
                Assert.Single(appointments)
                Using db As New PelriNorDataContext(StandIn.ConnectionString)
                    db.tblSchedules.DeleteOnSubmit(db.tblSchedules.Single(Function(s) s.fldScheduleID = gone.fldScheduleID))
                    db.SubmitChanges()
                End Using

                appointments.RefreshItem(gone.fldScheduleID)

                Assert.Empty(appointments)
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub NarrowingAGroupToOneEmployeeLeavesNoStaffRows()
        StandIn.Use()
        Try
            Dim groupID, employeeID As Integer
            Using appointments As New ScheduleManager(0, ScheduleManager.ID_Type.ScheduleID)
                Dim appointment = appointments.AddNew()
                employeeID = StandIn.NewID()
                appointment.EmployeeID = employeeID
                appointment.BeginTime = Date.Today.AddHours(9)
                appointment.EndTime = Date.Today.AddHours(10)
                appointments.Save(appointment)
                appointment.AssociatedEmployees = New List(Of Integer) From {employeeID, StandIn.NewID()}
                groupID = appointment.ScheduleMultipleID
            End Using
            Assert.Equal(2, Utility.DCount("*", "tblScheduleMultipleStaff", "fldScheduleMultipleID = " & groupID))

            Using group As New ScheduleManager(groupID, ScheduleManager.ID_Type.MultipleID)
                Assert.Single(group).AssociatedEmployees = New List(Of Integer) From {employeeID}
            End Using

            Assert.Equal(0, Utility.DCount("*", "tblScheduleMultipleStaff", "fldScheduleMultipleID = " & groupID))
            Assert.Equal(0, Utility.DCount("*", "tblSchedule", "fldScheduleMultipleID = " & groupID))
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

End Class
