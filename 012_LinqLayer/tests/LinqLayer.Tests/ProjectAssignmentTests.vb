Imports Xunit

''' <summary>
''' A project's assignments (its work statuses): the hours worked come from the begin and end times
''' typed in, and deleting an assignment takes its checklist items with it.
''' </summary>
Public Class ProjectAssignmentTests

    <Fact>
    Public Sub HoursWorkedComeFromTheBeginAndEndTimes()
        StandIn.Use()
        Dim disabled As Boolean = Utility.DisableUI
        Utility.DisableUI = True
        Try
            Dim assignment As New ProjectAssignment
            assignment.BeginTimeString = "9:00"
            assignment.EndTimeString = "1:30"
            Assert.Equal(4.5, assignment.TimeActual)
        Finally
            Utility.DisableUI = disabled
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub DeletingAnAssignmentDeletesEachOfItsChecklistItems()
        StandIn.Use()
        Try
            Dim project As New tblProject With {.fldProjDesc = "Audit"}
            Dim status As New tblProjectStatus With {.fldStatusDescriptionID = 1}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblProjects.InsertOnSubmit(project)
                db.tblProjectStatus.InsertOnSubmit(status)
                db.SubmitChanges()
                db.tblProjectStatusRelations.InsertOnSubmit(New tblProjectStatusRelation With {.fldProjectID = project.fldProjectID, .fldProjectStatusID = status.fldStatusID})
                db.CheckListItems.InsertAllOnSubmit({New CheckListItems With {.AssignmentID = status.fldStatusID, .TaskTypeID = TaskType.Status, .Description = "Signed"},
                                                     New CheckListItems With {.AssignmentID = status.fldStatusID, .TaskTypeID = TaskType.Status, .Description = "Filed"}})
                db.SubmitChanges()
            End Using

            Using assignments As New ProjectAssignmentManager(project.fldProjectID)
                assignments.Delete(assignments.Single())
            End Using
            Assert.Equal(0, Utility.DCount("*", "tblProjectStatus", "fldStatusID = " & status.fldStatusID))
            Assert.Equal(0, Utility.DCount("*", "CheckListItems", "AssignmentID = " & status.fldStatusID))
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

End Class
