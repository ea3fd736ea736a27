Imports Xunit

''' <summary>
''' The activity list: an employee's open events, found through the QuickFill functions of the database.
''' </summary>
Public Class ActivityListTests

    <Fact>
    Public Sub AnEmployeesListHoldsOnlyTheirOpenEvents()
        StandIn.Use()
        Try
            Dim employeeID As Integer = StandIn.NewID()
            Dim open As New tblCurrentEvent With {.fldEmployeeID = employeeID, .fldDesc = "Call back", .fldDone = False}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblCurrentEvents.InsertAllOnSubmit({open,
                    New tblCurrentEvent With {.fldEmployeeID = employeeID, .fldDesc = "Done", .fldDone = True},
                    New tblCurrentEvent With {.fldEmployeeID = employeeID + 1, .fldDesc = "Someone else's", .fldDone = False}})
                db.SubmitChanges()
            End Using

            Using list As New ActivityManager(employeeID)
                Assert.Equal(open.fldEventID, Assert.Single(list).EventID)
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub EventsLoadedByTheirIDsSaveWithNoListDate()
        StandIn.Use()
        Try
            Dim ev As New tblCurrentEvent With {.fldEmployeeID = StandIn.NewID(), .fldDesc = "Call back", .fldDone = False}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblCurrentEvents.InsertOnSubmit(ev)
                db.SubmitChanges()
            End Using

            Using list As New ActivityManager(New List(Of Integer) From {ev.fldEventID})
                Dim act As Activity = Assert.Single(list)
                act.Description = "Called back"
                list.Save(act)
            End Using
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                Assert.Equal("Called back", db.tblCurrentEvents.Single(Function(e) e.fldEventID = ev.fldEventID).fldDesc)
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

End Class
