' Keeps a list of project notes loaded from tblProjectNotes through one data context, and writes
' inserts, updates and deletes back through that context. Each constructor picks which rows load.
' Save and Delete persist changes and keep activity-list events and document relationships in step
' with the notes. Dispose releases the loaded notes and empties the list.
Imports System.Data.Linq.SqlClient
Imports Declarations

Public Class ProjectNotesManager
    Inherits List(Of ProjectNotes)
    Implements IDisposable
    Implements IManagerObject(Of ProjectNotes)

    ''' <summary>
    ''' One data context serves every query, insert and delete made by this instance, so the loaded
    ''' notes stay tracked by it for later submits.
    ''' </summary>
    Private db As New PelriNorDataContext(Utility.GetSQLConnectionString(120))
    Private disposedValue As Boolean = False        ' To detect redundant calls
    Sub New()
        ' Loads every note whose reminder flag is set, across all projects.
        For Each oL As tblProjectNote In (From n In db.tblProjectNotes
                                          Where n.ReminderOn = True
                                          Select n)
            Dim PN As New ProjectNotes(oL)
            Me.Add(PN)
        Next
    End Sub
    Sub New(ProjectID As Integer)
        For Each oL As tblProjectNote In (From n In db.tblProjectNotes
                                          Where n.fldProjectNoteProjectID = ProjectID
                                          Select n)
            Dim PN As New ProjectNotes(oL)
            Me.Add(PN)
        Next
    End Sub
    Sub New(ProjectNoteID As Integer, isNote As Boolean)
        ' Loads the note or notes matching the given note ID, and leaves the list empty when none
        ' match.
        For Each oL As tblProjectNote In (From n In db.tblProjectNotes
                                          Where n.fldProjectNoteID = ProjectNoteID
                                          Select n)
            Dim PN As New ProjectNotes(oL)
            Me.Add(PN)
        Next
    End Sub
    ''' <summary>
    ''' Only notes already in this list are copied, so the instance must hold the old project's
    ''' notes. Each copy is inserted and submitted one at a time, and the copies are not added to
    ''' the list.
    ''' </summary>
    Sub Copy(OldProjectID As Integer, NewProjectID As Integer)
        For Each p As ProjectNotes In Me
            If p.ProjectID = OldProjectID Then
                Dim PN As New ProjectNotes
                PN.ProjectID = NewProjectID
                PN.Subject = p.Subject
                PN.Text = p.Text
                PN.Print = p.Print
                PN.NoteDate = p.NoteDate
                PN.NoteTime = p.NoteTime
                PN.EmployeeID = p.EmployeeID
                PN.Estimate = p.Estimate
                db.tblProjectNotes.InsertOnSubmit(PN.ProjectNotesTable)
                Utility.SubmitChanges(db)
            End If
        Next

    End Sub
    ''' <summary>
    ''' The new note is only added to the list; nothing reaches the database until Save inserts it.
    ''' </summary>
    Public Function AddNew() As ProjectNotes Implements IManagerObject(Of ProjectNotes).AddNew
        Dim PN As New ProjectNotes
        Add(PN)
        Return PN
    End Function

    Public Sub Save() Implements IManagerObject(Of ProjectNotes).Save
        For Each pn As ProjectNotes In Me
            If pn.HasChanged Then
                Save(pn)
            End If
        Next
    End Sub
    Public Sub Delete(pn As ProjectNotes, Optional forceRefresh As Boolean = True)
        ' An ID of zero means the note was never inserted, so only saved notes have relationships
        ' and activity events to remove first.
        If pn.ProjectNoteID > 0 Then
            ' Delete DocEventRelationship if any
            Using mgr As New DocEventRelationshipManager(pn.ProjectNoteID, DocEventRelationship.RelationshipTypes.Note)
                ' Repeatedly deletes the first relationship until the manager reports none left.
                While mgr.Count > 0
                    mgr.Delete(mgr(0))
                End While
            End Using

            Utility.DeleteActivityListEvent(pn, Not forceRefresh, Nothing)

        End If
        ' Delete ProjectNote 
        DoDelete(pn)
    End Sub
    ''' <summary>
    ''' Unsaved notes are only removed from the list; saved ones are deleted from the table and
    ''' submitted at once.
    ''' </summary>
    Private Sub DoDelete(pn As ProjectNotes) Implements IManagerObject(Of ProjectNotes).Delete
        If pn.ProjectNoteID > 0 Then
            db.tblProjectNotes.DeleteOnSubmit(pn.ProjectNotesTable)
            Utility.SubmitChanges(db)
        End If
        Remove(pn)
    End Sub
    Public Sub Save(pn As ProjectNotes) Implements IManagerObject(Of ProjectNotes).Save
        If pn.HasChanged Then
            ' A zero ID marks a new note, which is queued for insert; existing notes are tracked
            ' by the context and only need the submit.
            If pn.ProjectNoteID = 0 Then
                db.tblProjectNotes.InsertOnSubmit(pn.ProjectNotesTable)
            End If
            Utility.SubmitChanges(db)
            ' After the write, an open note gets an activity-list event created asynchronously,
            ' while a done note has its event completed for ActivityListEmployeeID, which must
            ' hold a value here.
            If pn.HasChanged Then
                ' check done and...
                If Not pn.Done Then
                    ' un-Check done
                    Utility.CreateActivityListEventAsync(pn, False)
                Else
                    ' Check done - mark event as completed 
                    Utility.CompleteActivityListEvent(pn, pn.ActivityListEmployeeID.Value, False, Nothing)
                End If
            End If
            ' Clearing the flag stops a later parameterless Save from writing this note again.
            pn.HasChanged = False

        End If

    End Sub
    ''' <summary>
    ''' Disposes each loaded note and empties the list on the first call only; later calls do
    ''' nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            For Each itm As ProjectNotes In Me
                itm.Dispose()
            Next
            Me.Clear()
        End If
        Me.disposedValue = True
    End Sub

    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
