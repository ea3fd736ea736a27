' NoteManager keeps an in-memory list of Note objects built from tblNotes rows, and writes changes
' back through the shared LINQ to SQL context db. Each Load overload clears the list, calls
' RefreshDataContext on every load except the first, runs its query and adds the results. Save,
' Delete and RefreshItem handle rows one at a time. They raise the list's added, modified and
' deleted notifications and keep activity list events in step with each note's Completed flag.
' AppointmentID serves as the note's key, and zero marks a note that has not been inserted yet.
Imports System.Data.Linq
Imports System.Data.Linq.SqlClient
Imports LinqLayer.Utility
Imports Newtonsoft.Json.JsonConvert

Public Class NoteManager
    Inherits IRefreshableList(Of Note)

    ''' <summary>
    ''' Only the first Load skips RefreshDataContext, because this flag is cleared as soon as any
    ''' load runs.
    ''' </summary>
    Private initialLoad As Boolean = True

    Public Sub New()
        Load()
    End Sub
    Public Sub New(ByVal ID As Integer, ByVal idType As ID_Type, Optional completed As Boolean = True)
        Load(ID, idType, completed)
    End Sub
    Public Sub New(ByVal ContactID As Integer)
        Load(ContactID)
    End Sub
    Public Sub New(ByVal employeeID As Integer, ByVal startDate As DateTime, ByVal endDate As Date)
        Load(employeeID, startDate, endDate)
    End Sub
    Public Sub New(ByVal employeeIDs As List(Of Integer), ByVal startDate As DateTime, ByVal endDate As Date)
        Load(employeeIDs, startDate, endDate)
    End Sub
    Public Sub New(ByVal filter As Func(Of tblNote, Boolean))
        Load(filter)
    End Sub

    Public Overloads Sub Load()
        Clear()
        AddRange(New Func(Of List(Of Note))(
      Function()
          If Not initialLoad Then RefreshDataContext()
          initialLoad = False

          Dim n As IOrderedQueryable(Of Note)
          ' Super admins and super users see every note. Everyone else sees only notes whose
          ' contact belongs to CompanyID, and the inner join also drops notes that have no
          ' matching contact.
          If My.MyNamespace.SuperAdmin Or My.MyNamespace.SuperUser Then
              n = (From x In db.tblNotes Order By x.fldNoteDate Descending Select New Note(x))
          Else
              n = (From x In db.tblNotes Join c In db.tblContacts On x.fldContactID Equals c.fldContactID
              Where c.fldCompanyID = My.MyNamespace.CompanyID
              Order By x.fldNoteDate Descending Select New Note(x))
          End If
          Return n.ToList
      End Function).Invoke)
    End Sub
    Public Overloads Sub Load(ByVal ID As Integer, ByVal idType As ID_Type, Optional completed As Boolean = True)
        Clear()
        AddRange(New Func(Of List(Of Note))(
      Function()
          If Not initialLoad Then RefreshDataContext()
          initialLoad = False

          ' An ID of -1 returns an empty list without querying.
          If ID = -1 Then Return New List(Of Note)
          Dim n As IOrderedQueryable(Of Note) = Nothing
          Select Case idType
              Case ID_Type.NoteID
                  ' With completed True, Completed is not filtered at all, so finished and
                  ' unfinished notes are both returned. With False, only notes whose Completed is
                  ' False or null are kept.
                  If completed Then
                      n = (From x In db.tblNotes Where x.fldNoteID = ID Order By x.fldNoteDate Descending Select New Note(x))
                  Else
                      n = (From x In db.tblNotes Where (x.fldNoteID = ID And (x.Completed = completed Or x.Completed Is Nothing)) Order By x.fldNoteDate Descending Select New Note(x))
                  End If
              Case ID_Type.ContactID
                  If completed Then
                      n = (From x In db.tblNotes Where x.fldContactID = ID Order By x.fldNoteDate Descending Select New Note(x))
                  Else
                      n = (From x In db.tblNotes Where (x.fldContactID = ID And (x.Completed = completed Or x.Completed Is Nothing)) Order By x.fldNoteDate Descending Select New Note(x))
                  End If
              Case ID_Type.EmployeeID
                  If completed Then
                      n = (From x In db.tblNotes Where x.fldEmployeeID = ID Order By x.fldNoteDate Descending Select New Note(x))
                  Else
                      n = (From x In db.tblNotes Where (x.fldEmployeeID = ID And (x.Completed = completed Or x.Completed Is Nothing)) Order By x.fldNoteDate Descending Select New Note(x))
                  End If

          End Select
          Return n.ToList
      End Function).Invoke)
    End Sub
    Public Overloads Sub Load(ByVal ContactID As Integer)
        Clear()
        AddRange(New Func(Of List(Of Note))(
      Function()
          If Not initialLoad Then RefreshDataContext()
          initialLoad = False

          Dim a As New List(Of Note)
          ' A ContactID of -1 means no contact, so the list stays empty.
          If ContactID = -1 Then Return a
          Dim n = (From x In db.tblNotes Where x.fldContactID = ContactID Order By x.fldNoteDate Descending Select New Note(x))
          Return n.ToList
      End Function).Invoke)
    End Sub
    Public Overloads Sub Load(ByVal employeeID As Integer, ByVal startDate As Date, ByVal endDate As Date)
        Clear()
        AddRange(New Func(Of List(Of Note))(
      Function()
          If Not initialLoad Then RefreshDataContext()
          initialLoad = False

          ' Nulls are replaced before comparing: a null employee becomes 0 and a null date becomes
          ' NullDate. Both date bounds are inclusive, and results are ordered by note time rather
          ' than note date.
          Dim n = (From x In db.tblNotes Where x.fldEmployeeID.GetValueOrDefault(0) = employeeID And x.fldNoteDate.GetValueOrDefault(NullDate) >= startDate And x.fldNoteDate.GetValueOrDefault(NullDate) <= endDate Order By x.fldNoteTime Descending Select New Note(x))
          Return n.ToList
      End Function).Invoke)
    End Sub
    Public Overloads Sub Load(ByVal EmployeeIDs As List(Of Integer), ByVal startDate As Date, ByVal endDate As Date)
        Clear()
        AddRange(New Func(Of List(Of Note))(
      Function()
          If Not initialLoad Then RefreshDataContext()
          initialLoad = False

          ' Contains on the local list is turned by LINQ to SQL into an IN test over the given
          ' IDs. An empty list therefore matches nothing.
          Dim n = (From x In db.tblNotes Where EmployeeIDs.Contains(x.fldEmployeeID.GetValueOrDefault(0)) And x.fldNoteDate.GetValueOrDefault(NullDate) >= startDate And x.fldNoteDate.GetValueOrDefault(NullDate) <= endDate Order By x.fldNoteTime Descending Select New Note(x))
          Return n.ToList
      End Function).Invoke)
    End Sub
    Public Overloads Sub Load(ByVal filter As Func(Of tblNote, Boolean))
        Clear()
        If Not initialLoad Then RefreshDataContext()
        initialLoad = False
        ' The filter is a Func rather than an Expression, so Where runs as Enumerable.Where. Every
        ' tblNotes row is fetched and filtered in memory, and the results are sorted by NoteBegin
        ' ascending.
        AddRange(New Func(Of List(Of Note))(Function() (From x In db.tblNotes.Where(filter) Select New Note(x)).ToList).Invoke.OrderBy(Function(x) x.NoteBegin).ToList)
    End Sub
    Public Overloads Function [Get](ByVal NoteID As Integer) As Note
        ' The loaded list is searched first. On a miss the database is queried, and a found note
        ' is appended to the list. Nothing is returned if neither source has the note.
        Dim x = (From n In Me Where n.AppointmentID = NoteID).FirstOrDefault
        If x Is Nothing Then
            Dim o = (From n In db.tblNotes Where n.fldNoteID = NoteID).FirstOrDefault
            If o IsNot Nothing Then
                x = New Note(o)
                Me.Add(x)
            End If
        End If
        Return x
    End Function

    Private _iseditable As Boolean = False
    Public Property IsEditable As Boolean
        Get
            Return _iseditable
        End Get
        Set(ByVal value As Boolean)
            _iseditable = value
        End Set
    End Property
    Public Overrides Function AddNew() As Note
        ' The note joins the list only; it reaches the database when Save inserts its NotesTable.
        Dim itm As New Note
        Me.Add(itm)
        Return itm
    End Function

    Public Overrides Sub Save(ByVal n As Note)
        ' This value is captured before SubmitChanges, so the choice between the added and
        ' modified events reflects the state before the insert.
        Dim added As Boolean = n.AppointmentID = 0
        If n.AppointmentID = 0 Then
            db.tblNotes.InsertOnSubmit(n.NotesTable)
        End If
        SubmitChanges(db)

        If added Then
            RaiseAdded(n)
        Else
            RaiseModified(n)
        End If
        ' Activity list events are touched only for changed notes. An unfinished note gets an
        ' event created, while a completed note has its event completed, which requires
        ' ActivityListEmployeeID to hold a value.
        If n.HasChanged Then
            If n.Completed = False Then
                CreateActivityListEventAsync(n, False)
            Else
                CompleteActivityListEvent(n, n.ActivityListEmployeeID.Value, False, Nothing)
            End If
            n.HasChanged = False
        End If
    End Sub

    Public Overrides Sub Save()
        ' Only notes flagged HasChanged are written, and SubmitChanges runs once per changed note.
        For Each n As Note In Me
            If n.HasChanged Then
                Dim added As Boolean = n.AppointmentID = 0
                If n.AppointmentID = 0 Then
                    db.tblNotes.InsertOnSubmit(n.NotesTable)
                End If
                SubmitChanges(db)

                If added Then
                    RaiseAdded(n)
                Else
                    RaiseModified(n)
                End If
                If n.Completed = False Then
                    CreateActivityListEventAsync(n, False)
                Else
                    CompleteActivityListEvent(n, n.ActivityListEmployeeID.Value, False, Nothing)
                End If
                n.HasChanged = False
            End If
        Next
    End Sub

    Public Overrides Sub Delete(ByVal n As Note)
        ' The activity event is removed for every note, saved or not. Database work happens only
        ' when AppointmentID is nonzero. Related document-event rows are deleted by direct SQL
        ' before the note row is submitted for deletion.
        DeleteActivityListEvent(n, False, Nothing)
        If n.AppointmentID <> 0 Then
            RaiseDeleted(n)
            RunSQL("DELETE FROM tblDocumentEventRelationship WHERE fldEventTypeID = " & 7L & " AND fldEventID = " & n.AppointmentID)
            db.tblNotes.DeleteOnSubmit(n.NotesTable)
            SubmitChanges(db)
        End If
        ' The note leaves the list in both cases, so an unsaved note is simply discarded.
        If Me.Contains(n) Then Me.Remove(n)
    End Sub
    Public Overrides Sub RefreshItem(ByVal itemID As Integer)
        ' A note not yet in the list is loaded from the database and appended. A note already in
        ' the list is refreshed in place.
        Dim itm As Note = FirstOrDefault(Function(x) x.AppointmentID = itemID)
        If itm Is Nothing Then
            Dim z = (From x In db.tblNotes Where x.fldNoteID = itemID).FirstOrDefault
            If z IsNot Nothing Then
                Me.Add(New Note(z))
            End If
        Else
            RefreshItem(itm)
        End If
    End Sub
    Public Overrides Sub RefreshItem(ByVal itm As Note)
        If itm IsNot Nothing Then
            ' OverwriteCurrentValues replaces the row's values with the database copy and discards
            ' unsaved edits, which is why HasChanged is reset.
            db.Refresh(RefreshMode.OverwriteCurrentValues, itm.NotesTable)
            itm.HasChanged = False
        End If
    End Sub

    Public Sub SetShowInitials(ByVal show As Boolean)
        ' The display flag is applied to every note currently loaded. Notes added later keep their
        ' own setting.
        For Each x As Note In Me
            x.ShowInitialsOnDisplay = show
        Next
    End Sub

End Class
