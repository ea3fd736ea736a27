Imports Xunit

''' <summary>
''' Finding projects: by description (whole or in part) and contact, and the projects a contact's portal
''' shows (their own and those their appointments name). Both go through stored procedures. Then the
''' orders the project lists sort in.
''' </summary>
Public Class ProjectSearchTests

    <Fact>
    Public Sub ProjectsFoundByDescriptionAndForTheContactsPortal()
        StandIn.Use()
        Try
            Dim owner As New tblContact With {.fldCompanyName = "Owner", .fldCurrent = True}
            Dim other As New tblContact With {.fldCompanyName = "Other", .fldCurrent = True}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblContacts.InsertAllOnSubmit({owner, other})
                db.SubmitChanges()
            End Using
            Dim own As New tblProject With {.fldProjDesc = "Annual return 2023", .fldProjectContactID = owner.fldContactID}
            Dim visited As New tblProject With {.fldProjDesc = "Payroll", .fldProjectContactID = other.fldContactID}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblProjects.InsertAllOnSubmit({own, visited, New tblProject With {.fldProjDesc = "Annual return 2024", .fldProjectContactID = other.fldContactID}})
                db.SubmitChanges()
                db.tblSchedules.InsertOnSubmit(New tblSchedule With {.fldScheduleContactID = owner.fldContactID, .fldScheduleProjectID = visited.fldProjectID})
                db.SubmitChanges()
            End Using

            Using found As New ProjectManager("Annual", "", 0, owner.fldContactID, True),
                  exact As New ProjectManager("Annual", "", 0, owner.fldContactID, False),
                  portal As New ProjectManager(True, owner.fldContactID)
                Assert.Equal(own.fldProjectID, Assert.Single(found).ProjectID)
                Assert.Empty(exact)
                Assert.Equal({own.fldProjectID, visited.fldProjectID}, portal.Select(Function(p) p.ProjectID).OrderBy(Function(id) id))
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub DocumentsFoundByTheirProjects()
        StandIn.Use()
        Try
            Dim project As New tblProject With {.fldProjDesc = "Audit"}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblProjects.InsertOnSubmit(project)
                db.SubmitChanges()
                db.tblDocuments.InsertAllOnSubmit({New tblDocument With {.fldDocumentFileName = "Plan.pdf", .fldDocumentProjectID = project.fldProjectID},
                                                   New tblDocument With {.fldDocumentFileName = "Report.pdf", .fldDocumentProjectID = project.fldProjectID}})
                db.SubmitChanges()
            End Using

            Dim docs As New DocumentManager(New List(Of Integer))
            Assert.Equal({"Plan.pdf", "Report.pdf"}, docs.GetDocuments(New List(Of Integer) From {project.fldProjectID}).Select(Function(d) d.FileName).OrderBy(Function(n) n))
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub AStaffMembersProjectsAreThoseOfTheirCompany()
        StandIn.Use()
        Try
            Dim company As Integer = StandIn.NewID()
            Dim staff As New tblEmployee With {.fldCompanyID = company}
            Dim client As New tblContact With {.fldCompanyName = "Client", .fldCompanyID = company}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblEmployees.InsertOnSubmit(staff)
                db.tblContacts.InsertOnSubmit(client)
                db.SubmitChanges()
                db.tblProjects.InsertOnSubmit(New tblProject With {.fldProjDesc = "Books", .fldProjectContactID = client.fldContactID})
                db.SubmitChanges()
            End Using

            Dim shown As New List(Of String)
            Using projects As New ProjectManager(Load_Type.LoadNone)
                Assert.Equal(client.fldContactID, Assert.Single(projects.GetList(False, staff.fldEmployeeID, AddressOf shown.Add)).ContactID)
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub AnEntitysProjectDescriptionIsCreatedOnce()
        StandIn.Use()
        Try
            Using projects As New ProjectManager(Load_Type.LoadNone)
                Assert.Equal(projects.GetProjectDescriptionID("Partnership"), projects.GetProjectDescriptionID("Partnership"))
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub ProjectsWithoutADueDateKeepTheirOrderWithinTheirGroup()
        For Each done In {False, True}
            Dim pair = {New Project(New tblProject With {.fldProjectCompleted = done}), New Project(New tblProject With {.fldProjectCompleted = done})}
            Assert.Equal(pair, pair.OrderBy(Function(p) p, New ProjectManager.SortByCompletedDueDate))
        Next
    End Sub

    <Fact>
    Public Sub ProjectsWithoutAReceivedDateKeepTheirOrder()
        Dim undated = Enumerable.Range(1, 17).Select(Function(id) New Project(New tblProject With {.fldProjectID = id})).ToList
        Assert.Equal(undated, undated.OrderBy(Function(p) p, New ProjectManager.SortByProjectReceivedAsc))
        Assert.Equal(undated, undated.OrderBy(Function(p) p, New ProjectManager.SortByProjectReceivedDesc))
    End Sub

End Class
