' Keeps an in-memory list of Note objects read from tblNotes through the shared LINQ to SQL
' context db, and writes changes back through the same context. Each constructor calls its
' matching Load overload, which clears the list and refills it from a query; most overloads first
' store that query in loadFunc. The first Load runs on the context as it is, and later loads call
' RefreshDataContext first, as tracked by initialLoad. Save and Delete submit through
' Utility.SubmitChanges, raise the Added, Modified or Deleted events, and keep activity list
' events in step with each note's Completed flag.
Imports System.Data.Linq
Imports System.Linq.Expressions


Partial Public Class NoteManager
   Inherits IRefreshableList(Of Note)

   Private _iseditable As Boolean = False 'editable property Note per Employee in Advance Search Viewer aka Filter Options
   ''' <summary>
   ''' True until the first Load overload runs. That first load skips RefreshDataContext, and every
   ''' later load refreshes the context before querying.
   ''' </summary>
   Private initialLoad As Boolean = True
   ''' <summary>
   ''' Holds the query built by the most recent Load overload, with that call's arguments captured
   ''' in it. Each such overload overwrites it; Load(LoadAll) uses a local function instead.
   ''' </summary>
   Private loadFunc As Func(Of List(Of Note))

   ''' <summary>
   ''' Chooses the column that Load(ID, idType, completed) filters on. NoteID and AppointmentID both
   ''' match fldNoteID.
   ''' </summary>
   Public Enum ID_Type
      NoteID
      ContactID
      EmployeeID
      AppointmentID
   End Enum

   Sub New(Optional ByVal loadType As Load_Type = Load_Type.LoadAll)
      Load(loadType)
   End Sub

   Sub New(ByVal ID As Integer, ByVal idType As ID_Type, Optional ByVal completed As Boolean = True)
      Load(ID, idType, completed)
   End Sub

   Sub New(ByVal ContactID As Integer)
      Load(ContactID)
   End Sub

   ''' <summary>
   ''' Compiles the query against db, runs it, and passes the rows through applyAfterCompile, which
   ''' defaults to returning them unchanged. Only rows whose fldNoteID is not already held are
   ''' wrapped in a new Note and added to the manager. The returned list also includes the entries
   ''' the manager already held for the other rows. Example: the list holds note 5 and the query
   ''' yields 5 and 7, so only 7 is added, and both come back.
   ''' </summary>
   Public Function LoadQuery(query As Expression(Of Func(Of PelriNorDataContext, IQueryable(Of tblNote))), Optional applyAfterCompile As Func(Of IQueryable(Of tblNote), IQueryable(Of tblNote)) = Nothing, Optional options As DataLoadOptions = Nothing) As IList(Of Note)
      Dim result As New List(Of Note)
      If applyAfterCompile Is Nothing Then
         applyAfterCompile = Function(x) x
      End If
      ' Turning deferred loading off stops related rows from being lazily fetched. It stays off
      ' afterwards for every other user of the shared context.
      If db.DeferredLoadingEnabled Then
         db.DeferredLoadingEnabled = False
      End If
      Dim compiled As Func(Of PelriNorDataContext, IQueryable(Of tblNote))
      ' LINQ to SQL throws if LoadOptions is set after the context has already run a query. The
      ' catch logs that error, and the query then runs with the options the context already had.
      Try
         If options IsNot Nothing Then
            db.LoadOptions = options
         End If
      Catch ex As Exception
         Utility.HandleExceptionXML(ex)
      End Try
      compiled = CompiledQuery.Compile(query)
      For Each dbNote As tblNote In applyAfterCompile.Invoke(compiled.Invoke(db))
         If Not Me.ContainsKey(dbNote.fldNoteID) Then
            Dim NoteN As New Note(dbNote)
            Me.Add(NoteN)
            result.Add(NoteN)
         Else
            result.Add(Me.FirstOrDefault(dbNote.fldNoteID))
         End If
      Next
      Return result
   End Function

   Sub New(ByVal employeeID As Integer, startDate As Date, endDate As Date)
      Load(employeeID, startDate, endDate)
   End Sub
   Sub New(employeeIDs As List(Of Integer), startDate As Date, endDate As Date)
      Load(employeeIDs, startDate, endDate)
   End Sub

    Sub New(employeeIDs As List(Of Integer), startDate As Date, endDate As Date, completed As Boolean)
        Load(employeeIDs, startDate, endDate, completed)
    End Sub
    Sub New(filter As Func(Of tblNote, Boolean))
        Load(filter)
    End Sub

   ''' <summary>
   ''' Only LoadAll runs a query; any other Load_Type just leaves the list empty.
   ''' </summary>
   Sub Load(Optional ByVal loadType As Load_Type = Load_Type.LoadAll)
      Select Case loadType

         Case Load_Type.LoadAll
            Dim loadAll = Function()
                             If Not initialLoad Then RefreshDataContext()
                             initialLoad = False

                             Dim query As IOrderedQueryable(Of Note)
                             ' SuperAdmin or SuperUser sees every note. Other users see only notes
                             ' whose contact has their CompanyID, and the inner join drops notes
                             ' with no matching contact row. Both branches sort newest fldNoteDate
                             ' first.
                             If OTMy.MyNamespace.SuperAdmin Or OTMy.MyNamespace.SuperUser Then
                                query = (From x In db.tblNotes
                                         Order By x.fldNoteDate Descending
                                         Select New Note(x))
                             Else
                                query = (From x In db.tblNotes
                                         Join c In db.tblContacts On x.fldContactID Equals c.fldContactID
                                         Where c.fldCompanyID = OTMy.MyNamespace.CompanyID
                                         Order By x.fldNoteDate Descending
                                         Select New Note(x))
                             End If
                             Return query.ToList

                          End Function
            Me.Clear()
            Me.AddRange(loadAll())

         Case Else
            Me.Clear()

      End Select

   End Sub

   Sub Load(ByVal ID As Integer, ByVal idType As ID_Type, Optional ByVal completed As Boolean = True)

      ' An ID of -1 returns an empty list without querying. With completed True no completion
      ' filter is applied, so finished and unfinished notes are both returned. With False only
      ' notes whose Completed is False are returned; VB names ignore case, so Completed is the
      ' parameter.
      loadFunc = Function()
                   If Not initialLoad Then RefreshDataContext()
                   initialLoad = False
                   Dim query As IOrderedQueryable(Of Note)
                   If ID = -1 Then
                       Return New List(Of Note)
                   End If
          Select Case idType
             Case ID_Type.NoteID, ID_Type.AppointmentID
                if completed then
                 query = (From x In db.tblNotes
                               Where x.fldNoteID = ID
                               Order By x.fldNoteDate Descending
                               Select New Note(x))
                   Else
                       query = (From x In db.tblNotes
                               Where x.fldNoteID = ID and x.Completed = Completed 
                               Order By x.fldNoteDate Descending
                               Select New Note(x))
                   end if
                   Case ID_Type.ContactID
                if completed then
                 query = (From x In db.tblNotes
                               Where x.fldContactID = Id 
                               Order By x.fldNoteDate Descending
                               Select New Note(x))
                   Else
                       query = (From x In db.tblNotes
                               Where x.fldContactID = Id and x.Completed = Completed 
                               Order By x.fldNoteDate Descending
                               Select New Note(x))
                   end if
                Case ID_Type.EmployeeID
                    if completed then
                        query = (From x In db.tblNotes
                                 Where x.fldEmployeeID = Id 
                                 Order By x.fldNoteDate Descending
                                 Select New Note(x))
                   Else
                       query = (From x In db.tblNotes
                               Where x.fldEmployeeID = ID and x.Completed = Completed 
                               Order By x.fldNoteDate Descending
                               Select New Note(x))
                   end if
       End Select
       Return query.ToList

                 End Function
      Me.Clear()
      Me.AddRange(loadFunc.Invoke())

   End Sub

   ''' <summary>
   ''' Gives the same rows as Load(ContactID, ID_Type.ContactID) with completed True, so completion
   ''' is not filtered. A ContactID of -1 yields an empty list.
   ''' </summary>
   Sub Load(ByVal ContactID As Integer)
      loadFunc = Function()
                   If Not initialLoad Then RefreshDataContext()
                   initialLoad = False
                   Dim NoteList As New List(Of Note)

                   If ContactID = -1 Then Return NoteList

                   Return (From x In db.tblNotes
                           Where x.fldContactID = ContactID 
                           Order By x.fldNoteDate Descending
                           Select New Note(x)).ToList

                 End Function
      Me.Clear()
      Me.AddRange(loadFunc.Invoke())

   End Sub
   Sub Load(ByVal employeeID As Integer, startDate As Date, endDate As Date)
      loadFunc = Function()
                   If Not initialLoad Then RefreshDataContext()
                   initialLoad = False

                   ' A null fldEmployeeID counts as 0, and a null fldNoteDate becomes
                   ' Utility.NullDate. Such rows match only when those values fall in the filter.
                   ' Both date bounds are inclusive, and results are ordered by fldNoteTime, not
                   ' by date.
                   Return (From x In db.tblNotes
                           Where x.fldEmployeeID.GetValueOrDefault(0) = employeeID And
                           x.fldNoteDate.GetValueOrDefault(Utility.NullDate) >= startDate And
                           x.fldNoteDate.GetValueOrDefault(Utility.NullDate) <= endDate
                           Order By x.fldNoteTime Descending
                           Select New Note(x)).ToList
                 End Function
      Me.Clear()
      Me.AddRange(loadFunc.Invoke())

   End Sub
   Sub Load(EmployeeIDs As List(Of Integer), startDate As Date, endDate As Date)
      loadFunc = Function()
                   If Not initialLoad Then RefreshDataContext()
                   initialLoad = False
                   ' Contains becomes a SQL IN list, so an empty EmployeeIDs list matches no rows.
                   Return (From x In db.tblNotes
                           Where EmployeeIDs.Contains(x.fldEmployeeID.GetValueOrDefault(0)) And
                           x.fldNoteDate.GetValueOrDefault(Utility.NullDate) >= startDate And
                           x.fldNoteDate.GetValueOrDefault(Utility.NullDate) <= endDate
                           Order By x.fldNoteTime Descending
                           Select New Note(x)).ToList
                 End Function
      Me.Clear()
      Me.AddRange(loadFunc.Invoke())
   End Sub

    Sub Load(EmployeeIDs As List(Of Integer), startDate As Date, endDate As Date, completed as boolean)
        loadFunc = Function()
                     If Not initialLoad Then RefreshDataContext()
                     initialLoad = False
                     ' Differs from the overload above by filtering on CompletedDate instead of
                     ' fldNoteDate, and by keeping only rows whose Completed equals the completed
                     ' parameter.
                     Return (From x In db.tblNotes
                             Where EmployeeIDs.Contains(x.fldEmployeeID.GetValueOrDefault(0)) And
                             x.CompletedDate.GetValueOrDefault(Utility.NullDate) >= startDate And
                             x.CompletedDate.GetValueOrDefault(Utility.NullDate) <= endDate AND x.Completed = Completed
                             Order By x.fldNoteTime Descending
                             Select New Note(x)).ToList
                 End Function
        Me.Clear()
        Me.AddRange(loadFunc.Invoke())
    End Sub
    ''' <summary>
    ''' The filter is a delegate rather than an expression, so Where runs in memory over every
    ''' tblNotes row read from the database. The results are sorted by NoteBegin ascending, unlike
    ''' the other overloads. The list is cleared before the context is refreshed.
    ''' </summary>
    Sub Load(filter As Func(Of tblNote, Boolean))
        Me.Clear()
        If Not initialLoad Then RefreshDataContext()
        initialLoad = False
        loadFunc = Function() db.tblNotes.Where(filter).Select(Function(x) New Note(x)).ToList
        Dim notes As List(Of Note) = loadFunc.Invoke()
        Me.AddRange(notes.OrderBy(Function(x) x.NoteBegin).ToList)
    End Sub
   ''' <summary>
   ''' Looks in the list by AppointmentID, then falls back to the database by fldNoteID and caches
   ''' any row found. Returns Nothing when neither has the note.
   ''' </summary>
   Public Function [Get](ByVal NoteID As Integer) As Note
      Dim NoteN As Note = Me.FirstOrDefault(Function(x) x.AppointmentID = NoteID)
      If NoteN Is Nothing Then
         ' Note is not in list, try retrieving it from database
         Dim dbNote As tblNote = db.tblNotes.FirstOrDefault(Function(x) x.fldNoteID = NoteID)
         If dbNote IsNot Nothing Then
            NoteN = New Note(dbNote)
            Me.Add(NoteN)

         End If
      End If

      Return NoteN
   End Function

   Public Property IsEditable As Boolean
      Get
         Return _iseditable
      End Get
      Set(value As Boolean)
         _iseditable = value
      End Set
   End Property

   ''' <summary>
   ''' The new note has AppointmentID 0, so the next Save inserts it.
   ''' </summary>
   Public Overrides Function AddNew() As Note
      Dim NoteN As New Note
      Me.Add(NoteN)

      Return NoteN
   End Function

   Public Overrides Sub Save(n As Note)
      ' wasNew is captured before the submit, so the Added or Modified event reflects the note's
      ' state before the insert.
      Dim wasNew As Boolean = (n.AppointmentID = 0)

      If n.AppointmentID = 0 Then

         ' Insert note
         If n.IsOTApiRequest AndAlso Not n._otApiCreatedDate.Equals(Utility.NullDate) Then
            n.CreatedDate = n._otApiCreatedDate
         End If

         db.tblNotes.InsertOnSubmit(n.NotesTable)
      End If

        If n.IsOTApiRequest AndAlso Not n._otApiModifedDate.Equals(Utility.NullDate) Then
            n.ModifiedDate = n._otApiModifedDate
        End If

        Utility.SubmitChanges(db)

        If wasNew Then
         RaiseAdded(n)
      Else
         RaiseModified(n)
      End If
      ' Activity events are touched only when the note changed. Unfinished notes get a create
      ' call, sent asynchronously. Completed notes are closed using ActivityListEmployeeID.Value,
      ' which throws if that nullable has no value.
      If n.HasChanged = True Then
            If Not n.Completed Then
                Utility.CreateActivityListEventAsync(n, False)
            Else
                Utility.CompleteActivityListEvent(n, n.ActivityListEmployeeID.Value, False, Nothing)
            End If
            
         ' Clearing the flag makes a later Save() skip this note.
         n.HasChanged = False
        End If
    End Sub

   ''' <summary>
   ''' Handles only notes with HasChanged set, and submits once per changed note, so each event
   ''' follows its own submit. Unlike Save(n), every changed note here updates its activity event.
   ''' </summary>
   Public Overrides Sub Save()
      For Each n As Note In Me
         If n.HasChanged Then
            Dim wasNew As Boolean = (n.AppointmentID = 0)
            If n.AppointmentID = 0 Then

               'Insert
               If n.IsOTApiRequest AndAlso Not n._otApiCreatedDate.Equals(Utility.NullDate) Then
                  n.CreatedDate = n._otApiCreatedDate
               End If

               db.tblNotes.InsertOnSubmit(n.NotesTable)
            End If

            If n.IsOTApiRequest AndAlso Not n._otApiModifedDate.Equals(Utility.NullDate) Then
               n.ModifiedDate = n._otApiModifedDate
            End If

            Utility.SubmitChanges(db)

            If wasNew Then
               RaiseAdded(n)
            Else
               RaiseModified(n)
            End If

            If Not n.Completed Then
                    Utility.CreateActivityListEventAsync(n, False)
                Else
                    Utility.CompleteActivityListEvent(n, n.ActivityListEmployeeID.Value, False, Nothing)
                End If
                
            n.HasChanged = False
         End If
      Next
   End Sub
   Public Overrides Sub Delete(n As Note)
      ' The activity event is removed even for a note that was never saved. A note with
      ' AppointmentID 0 is otherwise only dropped from the list.
      Utility.DeleteActivityListEvent(n, False, Nothing)
      If n.AppointmentID <> 0 Then
         RaiseDeleted(n)
      ' Links in tblDocumentEventRelationship for this note are removed by direct SQL before the
      ' note row is deleted and submitted.
      Utility.RunSQL("DELETE FROM tblDocumentEventRelationship WHERE fldEventTypeID = " & CType(Activity.EventTypes.Note, Long) & " AND fldEventID = " & n.AppointmentID)
      db.tblNotes.DeleteOnSubmit(n.NotesTable)
        Utility.SubmitChanges(db)
    End If
      If Me.Contains(n) Then
         ' The cast calls Remove as declared on IRefreshableList(Of Note).
         DirectCast(Me, IRefreshableList(Of Note)).Remove(n)
      End If
    End Sub

   ''' <summary>
   ''' A note missing from the list is fetched and appended. A note already held is re-read in
   ''' place.
   ''' </summary>
   Public Overrides Sub RefreshItem(itemID As Integer)
      Dim n As Note = Me.FirstOrDefault(itemID)
      If n Is Nothing Then
         ' Item is not in list, try retrieving it from database, and appending it
         Dim nt As tblNote = db.tblNotes.FirstOrDefault(Function(x) x.fldNoteID = itemID)
         If nt IsNot Nothing Then
            Me.Add(New Note(nt))
         End If
      Else
         RefreshItem(n)
      End If
    End Sub

   Public Overrides Sub RefreshItem(itm As Note)
      If itm IsNot Nothing Then
         ' OverwriteCurrentValues replaces unsaved edits with the database values, so HasChanged
         ' is reset to match.
         db.Refresh(System.Data.Linq.RefreshMode.OverwriteCurrentValues, itm.NotesTable)
         itm.HasChanged = False
      End If
   End Sub

   ''' <summary>
   ''' Applies only to notes loaded now; notes added later keep their own setting.
   ''' </summary>
   Public Sub SetShowInitials(ByVal show As Boolean)

      For Each n As Note In Me
         n.ShowInitialsOnDisplay = show
      Next

   End Sub

End Class
