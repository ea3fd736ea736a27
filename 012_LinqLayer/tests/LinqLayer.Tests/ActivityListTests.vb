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

End Class
