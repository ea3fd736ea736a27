Imports Xunit

''' <summary>
''' A project's budget items: a new one is due when its project is.
''' </summary>
Public Class BudgetInfoTests

    <Fact>
    Public Sub ANewBudgetItemIsDueWithItsProject()
        StandIn.Use()
        Try
            Dim project As New tblProject With {.fldProjDesc = "Audit", .fldProjectDueDate = #4/15/2031#}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblProjects.InsertOnSubmit(project)
                db.SubmitChanges()
            End Using

            Using budgets As New BudgetInfoManager(project.fldProjectID, BudgetInfoManager.IDType.ProjectID)
                Assert.Equal(#4/15/2031#, budgets.AddNew().DueDate)
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

End Class
