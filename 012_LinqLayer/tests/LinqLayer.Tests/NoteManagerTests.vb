Imports Xunit

''' <summary>
''' A contact's notes saved through NoteManager and loaded back through the loads its callers use (the
''' contact's notes, by id type, by staff and dates, and the query the service's repositories run).
''' </summary>
Public Class NoteManagerTests

    <Fact>
    Public Sub AContactsNotesSaveAndLoad()
        StandIn.Use()
        Try
            Dim contactID As Integer = StandIn.NewID(), employeeID As Integer = StandIn.NewID()
            Dim ids As New List(Of Integer)
            Using notes As New NoteManager(Load_Type.Quick)
                For Each memo In {"First call", "Follow-up"}
                    Dim n As Note = notes.AddNew()
                    n.ContactID = contactID : n.EmployeeID = employeeID : n.NoteDate = Date.Today : n.Notes = memo
                    notes.Save(n)
                    ids.Add(n.AppointmentID)
                Next
            End Using
            ids.Sort()
            ' the service's repositories: a new NoteManager(Load_Type.Quick) (007's MainModule) and LoadQuery
            Using notes As New NoteManager(Load_Type.Quick)
                Assert.Equal(ids, notes.LoadQuery(Function(db) db.tblNotes.Where(Function(x) x.fldContactID = contactID)).Select(Function(n) n.AppointmentID).OrderBy(Function(id) id))
            End Using

            Dim loaded As Func(Of NoteManager, IEnumerable(Of Integer)) =
                Function(m)
                    Using m
                        Return m.Select(Function(n) n.AppointmentID).OrderBy(Function(id) id).ToList
                    End Using
                End Function
            Assert.Equal(ids, loaded(New NoteManager(contactID, NoteManager.ID_Type.ContactID, True)))
            Assert.Equal(ids, loaded(New NoteManager(employeeID, NoteManager.ID_Type.EmployeeID, True)))
            Assert.Equal(ids.Take(1), loaded(New NoteManager(ids(0), NoteManager.ID_Type.NoteID, True)))
            Assert.Equal(ids, loaded(New NoteManager(employeeID, Date.Today, Date.Today)))
            Assert.Equal(ids, loaded(New NoteManager({employeeID}.ToList, Date.Today, Date.Today)))
            Using byContact As New NoteManager(contactID)
                Assert.Equal({"First call", "Follow-up"}, byContact.OrderBy(Function(n) n.AppointmentID).Select(Function(n) n.Notes))
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub ASavedNoteHasNothingLeftToSubmit()
        StandIn.Use()
        Try
            Using notes As New NoteManager(Load_Type.Quick)
                Dim n As Note = notes.AddNew()
                n.ContactID = StandIn.NewID() : n.NoteDate = Date.Today : n.Notes = "Saved once"
                notes.Save(n)
                Assert.Empty(notes.db.GetChangeSet().Updates)
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub EditingOneProjectNoteInAContactsHistoryKeepsTheOthers()
        StandIn.Use()
        Try
            Dim owner As New tblContact With {.fldCompanyName = "History", .fldCurrent = True}
            Dim p As New tblProject With {.fldProjDesc = "Audit", .fldProjectDueDate = Date.Today}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblContacts.InsertOnSubmit(owner)
                db.SubmitChanges()
                p.fldProjectContactID = owner.fldContactID
                db.tblProjects.InsertOnSubmit(p)
                db.SubmitChanges()
                db.tblProjectNotes.InsertAllOnSubmit({New tblProjectNote With {.fldProjectNoteProjectID = p.fldProjectID, .fldProjectNoteText = "First"},
                                                      New tblProjectNote With {.fldProjectNoteProjectID = p.fldProjectID, .fldProjectNoteText = "Second"}})
                db.SubmitChanges()
            End Using
            Using history As New NoteItemsManager(owner.fldContactID, 0)
                Dim first = history.First(Function(x) x.Type = "Project" AndAlso x.Note = "First")
                first.Note = "First, edited"
                history.Save(first)
            End Using
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                Assert.Equal({"First, edited", "Second"}, db.tblProjectNotes.Where(Function(x) x.fldProjectNoteProjectID = p.fldProjectID).Select(Function(x) x.fldProjectNoteText).ToList.OrderBy(Function(t) t))
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

End Class
