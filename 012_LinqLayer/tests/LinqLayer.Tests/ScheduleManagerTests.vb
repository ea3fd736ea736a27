Imports Xunit

''' <summary>
''' Loading appointments: the completed ones (Load_Type.LoadAll), read through the data context the
''' manager opens itself, on the server the program is set to.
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

End Class
