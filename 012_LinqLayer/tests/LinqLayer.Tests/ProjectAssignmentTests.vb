Imports Xunit

''' <summary>
''' A project's assignments (its work statuses): the hours worked come from the begin and end times
''' typed in, deleting an assignment takes its checklist items with it, and a rollover to the next
''' project keeps one assignment on the default status.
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

    <Fact>
    Public Sub ARolloverGivesTheDefaultStatusOneAssignment()
        StandIn.Use()
        Try
            Dim defaultStatus As Integer = StandIn.NewID()
            Dim kind As New valTblProjectDescription With {.fldProjectDescription = "Tax return", .fldProjectDefaultStatusID = defaultStatus, .fldProjectCreateStatusGroups = True}
            Dim source As New tblProject With {.fldProjDesc = "Tax return 2023"}
            Dim target As New tblProject With {.fldProjDesc = "Tax return 2024"}
            Dim status As New tblProjectStatus With {.fldStatusDescriptionID = defaultStatus, .CanAssign = True}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.valTblProjectDescriptions.InsertOnSubmit(kind)
                db.SubmitChanges()
                source.fldProjectDescriptionID = kind.fldProjectDescID
                target.fldProjectDescriptionID = kind.fldProjectDescID
                db.tblProjects.InsertAllOnSubmit({source, target})
                db.tblProjectStatus.InsertOnSubmit(status)
                db.SubmitChanges()
                db.tblProjectStatusRelations.InsertOnSubmit(New tblProjectStatusRelation With {.fldProjectID = source.fldProjectID, .fldProjectStatusID = status.fldStatusID})
                db.SubmitChanges()
            End Using

            Using projects As New ProjectManager(Load_Type.LoadNone)
                projects.RolloverWorkList(source.fldProjectID, target.fldProjectID)
            End Using
            Using rolled As New ProjectAssignmentManager(target.fldProjectID)
                Assert.Equal(defaultStatus, Assert.Single(rolled).DescriptionID)
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

End Class
