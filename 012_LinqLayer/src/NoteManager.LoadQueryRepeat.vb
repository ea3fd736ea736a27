' Keeps a list of Note objects built from tblNote rows of the data context db, filled through
' constructors that each pass their arguments to the matching Load overload. Each Load empties the
' list and refills it from one query; after the first load, the initialLoad flag makes later loads
' call RefreshDataContext before querying. LoadQuery instead merges query results into the current
' list without adding a second Note for an ID already held. Save, Delete and RefreshItem write
' through db, raise the Added, Modified or Deleted notifications, and call the Utility
' activity-list helpers according to each note's Completed flag.
Imports System.Data.Linq
Imports System.Data.Linq.SqlClient
Imports System.Linq.Expressions
Imports Telerik.WinControls.UI

Partial Public Class NoteManager
    Inherits IRefreshableList(Of Note)

    Public Sub New(Optional loadType As Load_Type = Load_Type.LoadAll)
        Load(loadType)
    End Sub

    ''' <summary>
    ''' With completed left at True, notes are not filtered on completion at all; passing False
    ''' limits the load to notes not yet completed.
    ''' </summary>
    Public Sub New(ID As Integer, idType As ID_Type, Optional completed As Boolean = True)
        Load(ID, idType, completed)
    End Sub

    Public Sub New(ContactID As Integer)
        Load(ContactID)
    End Sub

    ''' <summary>
    ''' Returns the notes the query yields, reusing list members when their ID is already present.
    ''' For example, if the list holds note 5 and the query yields rows 5 and 9, the result holds
    ''' the existing note 5 and a new note 9, and only note 9 is appended to the list.
    ''' </summary>
    Public Function LoadQuery(query As Expression(Of Func(Of PelriNorDataContext, IQueryable(Of tblNote))),
        Optional applyAfterCompile As Func(Of IQueryable(Of tblNote), IQueryable(Of tblNote)) = Nothing,
        Optional options As System.Data.Linq.DataLoadOptions = Nothing) As System.Collections.Generic.IList(Of Note)
        Dim items As New List(Of Note)

        If applyAfterCompile Is Nothing Then
            ' With no post-processing supplied, an identity function lets the loop below treat
            ' both cases alike.
            applyAfterCompile = Function(x) x
        End If

        ' optimize performance
        If db.DeferredLoadingEnabled Then db.DeferredLoadingEnabled = False

        ' LINQ to SQL refuses new LoadOptions once the context has already returned query results,
        ' so the failure is logged and the query runs with the options already in place.
        Try
            If options IsNot Nothing Then db.LoadOptions = options
        Catch ex As Exception
            Utility.HandleExceptionXML(ex)
        End Try

        ' The compiled delegate is invoked against db, and applyAfterCompile composes further
        ' operators onto its IQueryable before anything is enumerated.
        Dim compiled As Func(Of PelriNorDataContext, IQueryable(Of tblNote)) = CompiledQuery.Compile(query)
        For Each result In applyAfterCompile(compiled(db))
            ' AppointmentID on Note is compared with fldNoteID, the same pairing Get and
            ' RefreshItem use; the check is a linear scan of the list for every row returned.
            If Not Me.Any(Function(x) x.AppointmentID = result.fldNoteID) Then
                Dim obj As New Note(result)
                Me.Add(obj)
                items.Add(obj)
            Else
                ' Adding the existing instance keeps callers and the list pointing at the same
                ' object for that ID.
                items.Add(Me.FirstOrDefault(Function(x) x.AppointmentID = result.fldNoteID))
            End If
        Next

        Return items

    End Function

    Public Sub New(employeeID As Integer, startDate As Date, endDate As Date)
        Load(employeeID, startDate, endDate)
    End Sub

    Public Sub New(EmployeeIDs As List(Of Integer), startDate As Date, endDate As Date)
        Load(EmployeeIDs, startDate, endDate)
    End Sub

    Public Sub New(filter As Func(Of tblNote, Boolean))
        Load(filter)
    End Sub

    Public Sub Load(Optional loadType As Load_Type = Load_Type.LoadAll)
        ' Only LoadAll queries the database; any other Load_Type value just leaves the list empty.
        Select Case loadType
            Case Load_Type.LoadAll
                Dim loader = Function()
                                 ' The first load uses db as it stands; every later load goes
                                 ' through RefreshDataContext first.
                                 If Not initialLoad Then RefreshDataContext()
                                 initialLoad = False
                                 Dim query As IOrderedQueryable(Of Note)
                                 ' Super admins and super users see every note, newest first;
                                 ' other users only see notes whose contact belongs to their
                                 ' company, so a note whose contact has no tblContacts row is left
                                 ' out.
                                 If OTMy.MyNamespace.SuperAdmin Or OTMy.MyNamespace.SuperUser Then
                                     query = From x In db.tblNotes
                                             Order By x.fldNoteDate Descending
                                             Select New Note(x)
                                 Else
                                     query = From x In db.tblNotes
                                             Join c In db.tblContacts On x.fldContactID Equals c.fldContactID
                                             Where c.fldCompanyID = OTMy.MyNamespace.CompanyID
                                             Order By x.fldNoteDate Descending
                                             Select New Note(x)
                                 End If
                                 Return query.ToList
                             End Function
                Clear()
                AddRange(loader())
            Case Else
                Clear()
        End Select
    End Sub

    ''' <summary>
    ''' Holds the most recent loader built by a Load overload; each overload assigns it and invokes
    ''' it at once on the calling thread.
    ''' </summary>
    Private LoadAllAsync As Func(Of List(Of Note))
    Public Sub Load(ID As Integer, idType As ID_Type, Optional completed As Boolean = True)
        LoadAllAsync = Function()
                           If Not initialLoad Then RefreshDataContext()
                           initialLoad = False
                           ' An ID of -1 yields no notes, leaving the list empty.
                           If ID = -1 Then Return New List(Of Note)
                           Dim query As IOrderedQueryable(Of Note) = Nothing
                           Select Case idType
                               Case ID_Type.NoteID
                                   ' When completed is True the Completed column is not tested, so
                                   ' both completed and open notes come back; only False adds the
                                   ' filter, through x.Completed = completed.
                                   If completed Then
                                       query = From x In db.tblNotes
                                    Where x.fldNoteID = ID
                                    Order By x.fldNoteDate Descending
                                    Select New Note(x)
                                   Else
                                       query = From x In db.tblNotes
                                    Where x.fldNoteID = ID And x.Completed = completed
                                    Order By x.fldNoteDate Descending
                                    Select New Note(x)
                                   End If
                               Case ID_Type.ContactID
                                   If completed Then
                                       query = From x In db.tblNotes
                                    Where x.fldContactID = ID
                                    Order By x.fldNoteDate Descending
                                    Select New Note(x)
                                   Else
                                       query = From x In db.tblNotes
                                    Where x.fldContactID = ID And x.Completed = completed
                                    Order By x.fldNoteDate Descending
                                    Select New Note(x)
                                   End If
                               Case ID_Type.EmployeeID
                                   If completed Then
                                       query = From x In db.tblNotes
                                    Where x.fldEmployeeID = ID
                                    Order By x.fldNoteDate Descending
                                    Select New Note(x)
                                   Else
                                       query = From x In db.tblNotes
                                    Where x.fldEmployeeID = ID And x.Completed = completed
                                    Order By x.fldNoteDate Descending
                                    Select New Note(x)
                                   End If
                           End Select

                           Return query.ToList

                       End Function

        Clear()
        AddRange(LoadAllAsync())
    End Sub

    Public Sub Load(ContactID As Integer)
        LoadAllAsync = Function()
                           If Not initialLoad Then RefreshDataContext()
                           initialLoad = False
                           Dim items As New List(Of Note)
                           ' As in the overload above, -1 means no contact, so the list ends up
                           ' empty.
                           If ContactID = -1 Then Return items
                           Return (From x In db.tblNotes
                               Where x.fldContactID = ContactID
                               Order By x.fldNoteDate Descending
                               Select New Note(x)).ToList

                       End Function

        Clear()
        AddRange(LoadAllAsync())
    End Sub

    Public Sub Load(employeeID As Integer, startDate As Date, endDate As Date)
        LoadAllAsync = Function()
                           If Not initialLoad Then RefreshDataContext()
                           initialLoad = False
                           ' A null employee compares as 0 and a null date as Utility.NullDate;
                           ' both date bounds are inclusive, and results are ordered by
                           ' fldNoteTime rather than fldNoteDate.
                           Return (From x In db.tblNotes
                                Where x.fldEmployeeID.GetValueOrDefault(0) = employeeID And x.fldNoteDate.GetValueOrDefault(Utility.NullDate) >= startDate And x.fldNoteDate.GetValueOrDefault(Utility.NullDate) <= endDate
                                Order By x.fldNoteTime Descending
                                Select New Note(x)).ToList

                       End Function

        Clear()
        AddRange(LoadAllAsync())
    End Sub

    Public Sub Load(EmployeeIDs As List(Of Integer), startDate As Date, endDate As Date)
        LoadAllAsync = Function()
                           If Not initialLoad Then RefreshDataContext()
                           initialLoad = False
                           ' Contains on the ID list becomes an IN test in the generated SQL, and
                           ' the same null handling and inclusive date bounds apply as in the
                           ' single-employee overload.
                           Return (From x In db.tblNotes
                                Where EmployeeIDs.Contains(x.fldEmployeeID.GetValueOrDefault(0)) And x.fldNoteDate.GetValueOrDefault(Utility.NullDate) >= startDate And x.fldNoteDate.GetValueOrDefault(Utility.NullDate) <= endDate
                                Order By x.fldNoteTime Descending
                                Select New Note(x)).ToList

                       End Function

        Clear()
        AddRange(LoadAllAsync())
    End Sub

    ''' <summary>
    ''' Because filter is a Func rather than an Expression, Where binds to the in-memory Enumerable
    ''' version, so every tblNote row is read and then tested on the client.
    ''' </summary>
    Public Sub Load(filter As Func(Of tblNote, Boolean))
        Clear()
        If Not initialLoad Then RefreshDataContext()
        initialLoad = False
        LoadAllAsync = Function()
                           Return db.tblNotes.Where(filter).Select(Function(x) New Note(x)).ToList

                       End Function

        ' Unlike the other overloads, results are sorted ascending by NoteBegin after loading.
        AddRange((From x In LoadAllAsync() Order By x.NoteBegin).ToList)
    End Sub

    ''' <summary>
    ''' Retrieves note with the specified ID
    ''' </summary>
    ''' <param name="NoteID">ID of note to be retrieved</param>
    ''' <returns>Note object for the ID specified</returns>
    Public Function [Get](NoteID As Integer) As Note
        ' Looks in the list first and only queries db on a miss; a note found there is added to
        ' the list, and Nothing is returned when neither source has it.
        Dim obj = Me.FirstOrDefault(Function(x) x.AppointmentID = NoteID)
        If obj Is Nothing Then
            Dim result = db.tblNotes.FirstOrDefault(Function(x) x.fldNoteID = NoteID)
            If result IsNot Nothing Then
                obj = New Note(result)
                Me.Add(obj)
            End If
        End If

        Return obj
    End Function

    Public Property IsEditable() As Boolean
        Get
            Return _iseditable
        End Get
        Set(ByVal value As Boolean)
            _iseditable = value
        End Set
    End Property

    Public Overrides Function AddNew() As Note
        ' The new note exists only in the list; Save inserts it because an AppointmentID of 0
        ' marks a note not yet in the database.
        Dim n As New Note()
        Me.Add(n)
        Return n
    End Function

    Public Overloads Overrides Sub Save(n As Note)
        ' Recorded before submitting so that the choice between RaiseAdded and RaiseModified
        ' reflects the note's state before the insert.
        Dim addedNew As Boolean = n.AppointmentID = 0

        If n.AppointmentID = 0 Then
            ' An API request may carry its own creation date; Utility.NullDate means none was
            ' supplied, and then the note's CreatedDate is left as it is.
            If n.IsOTApiRequest AndAlso Not n._otApiCreatedDate.Equals(Utility.NullDate) Then n.CreatedDate = n._otApiCreatedDate
            db.tblNotes.InsertOnSubmit(n.NotesTable)
        End If

        If n.IsOTApiRequest AndAlso Not n._otApiModifedDate.Equals(Utility.NullDate) Then n.ModifiedDate = n._otApiModifedDate
        ' Unlike the parameterless Save, this submits even when the note has no pending changes.
        Utility.SubmitChanges(db)

        If addedNew Then
            RaiseAdded(n)
        Else
            RaiseModified(n)
        End If

        ' Activity entries are only touched for changed notes: an open note gets an activity
        ' created, a completed one has its pending activity for ActivityListEmployeeID completed.
        If n.HasChanged Then
            If Not n.Completed Then
                ' Set an activity for this user
                Utility.CreateActivityListEventAsync(n, False)
            Else
                ' Update any pending activities for this user
                Utility.CompleteActivityListEvent(n, n.ActivityListEmployeeID, False, Nothing)
            End If

            ' Cleared last so the parameterless Save does not process this note again.
            n.HasChanged = False
        End If
    End Sub

    ''' <summary>
    ''' Saves any pending changes
    ''' </summary>
    Public Overloads Overrides Sub Save()

        ' Only changed notes are written, and changes are submitted once per note, so each note is
        ' committed separately in list order.
        For Each obj In Me
            If obj.HasChanged Then
                Dim addedNew As Boolean = obj.AppointmentID = 0

                If obj.AppointmentID = 0 Then
                    If obj.IsOTApiRequest AndAlso Not obj._otApiCreatedDate.Equals(Utility.NullDate) Then obj.CreatedDate = obj._otApiCreatedDate
                    db.tblNotes.InsertOnSubmit(obj.NotesTable)
                End If
                If obj.IsOTApiRequest AndAlso Not obj._otApiModifedDate.Equals(Utility.NullDate) Then obj.ModifiedDate = obj._otApiModifedDate
                Utility.SubmitChanges(db)

                If addedNew Then
                    RaiseAdded(obj)
                Else
                    RaiseModified(obj)
                End If

                ' No second HasChanged check is needed here because the enclosing test already
                ' required it.
                If Not obj.Completed Then
                    ' Set an activity for this user
                    Utility.CreateActivityListEventAsync(obj, False)
                Else
                    ' Update any pending activities for this user
                    Utility.CompleteActivityListEvent(obj, obj.ActivityListEmployeeID, False, Nothing)
                End If

                obj.HasChanged = False

            End If
        Next
    End Sub

    ''' <summary>
    ''' Deletes complete Note from system
    ''' </summary>
    ''' <param name="n">Note object to be deleted</param>
    Public Overrides Sub Delete(n As Note)
        ' complete any activities for this assigned user
        Utility.DeleteActivityListEvent(n, False, Nothing)

        ' A note with ID 0 was never inserted, so it is only dropped from the list; its activity
        ' entries are deleted in either case.
        If n.AppointmentID <> 0 Then
            RaiseDeleted(n)
            ' Removes the document links stored under event type 7 for this note before the note
            ' row itself is deleted.
            Utility.RunSQL((("DELETE FROM tblDocumentEventRelationship WHERE fldEventTypeID = " & 7L) + " AND fldEventID = " & n.AppointmentID))
            db.tblNotes.DeleteOnSubmit(n.NotesTable)
            Utility.SubmitChanges(db)
        End If

        ' Removal from the list happens whether or not a database delete took place.
        If Contains(n) Then Remove(n)

    End Sub

    Public Overrides Sub RefreshItem(itemID As Integer)
        Dim item As Note = Me.FirstOrDefault(Function(x) x.AppointmentID = itemID)

        ' An ID missing from the list is fetched and appended instead of refreshed; an ID missing
        ' from the database does nothing.
        If item Is Nothing Then
            Dim temp = db.tblNotes.FirstOrDefault(Function(x) x.fldNoteID = itemID)
            If temp IsNot Nothing Then
                Add(New Note(temp))
            End If
        Else
            RefreshItem(item)
        End If

    End Sub

    Public Overrides Sub RefreshItem(itm As Note)
        If itm Is Nothing Then Exit Sub

        ' OverwriteCurrentValues replaces the entity's values with the database's, discarding
        ' unsaved edits, which is why HasChanged is reset afterwards.
        db.Refresh(Data.Linq.RefreshMode.OverwriteCurrentValues, itm.NotesTable)
        itm.HasChanged = False

    End Sub

    Public Sub SetShowInitials(show As Boolean)
        ' Sets ShowInitialsOnDisplay on every note currently in the list.
        For Each note In Me
            note.ShowInitialsOnDisplay = show
        Next
    End Sub

End Class
