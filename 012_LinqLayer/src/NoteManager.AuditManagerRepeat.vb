' NoteManager keeps a list of Note objects read from the tblNotes table through the LINQ data
' context db, and writes changes back. Each constructor calls a Load overload, and each overload
' clears the list and refills it from one query. The first load after construction uses the
' context as it is, and every later load refreshes the context first. Save writes a note, then
' calls SaveAudit, raises the Added or Modified event and updates the activity list. Delete
' removes the note's activity event, then its document links and its row, and finally takes it out
' of the list.
Partial Public Class NoteManager
    Inherits IAuditManager(Of Note)

#Region " Subs & Functions "
    Sub New()
        Load()
    End Sub

    Sub New(ByVal ID As Integer, idType As ID_Type, Optional ByVal completed As Boolean = True)
        Load(ID, idType, completed)
    End Sub

    Sub New(ContactID As Integer)
        Load(ContactID)
    End Sub

    Sub New(employeeID As Integer, startDate As DateTime, endDate As DateTime)
        Load(employeeID, startDate, endDate)
    End Sub

    Sub New(employeeIDs As List(Of Integer), startDate As DateTime, endDate As DateTime)
        Load(employeeIDs, startDate, endDate)
    End Sub

    Sub New(filter As Func(Of tblNote, Boolean))
        Load(filter)
    End Sub

    Overloads Sub Load()

        Dim Load_ = Function()
                        ' The initialLoad flag is cleared straight after this check, so only the
                        ' first load skips RefreshDataContext. Each reload after that rereads the
                        ' database.
                        If initialLoad = False Then RefreshDataContext()
                        initialLoad = False

                        Dim ds As IOrderedQueryable(Of Note)

                        ' Super admins and super users see every note. Everyone else gets only
                        ' notes joined to a contact in their own company, so a note with no
                        ' matching contact is left out. The If(..., False) makes a null comparison
                        ' count as no match.
                        If My.SuperAdmin Or My.SuperUser Then
                            ds = From x In db.tblNotes Order By x.fldNoteDate Descending Select New Note(x)
                        Else
                            ds = From x In db.tblNotes _
                                 Join c In db.tblContacts _
                                    On x.fldContactID Equals c.fldContactID _
                                 Where If(c.fldCompanyID = My.CompanyID, False) _
                                 Order By x.fldNoteDate Descending Select New Note(x)
                        End If

                        Return ds.ToList

                    End Function

        ' Clear runs before AddRange, so the list is replaced rather than appended to. This Load_
        ' is a local, so the Load_ that the other overloads assign is left unchanged.
        Clear()
        AddRange(Load_.Invoke)
    End Sub

    Overloads Sub Load(ID As Integer, idType As ID_Type, Optional ByVal completed As Boolean = True)
        Load_ = Function()
                    If initialLoad = False Then RefreshDataContext()
                    initialLoad = False

                    ' An ID of -1 returns an empty list without running any query.
                    If ID = -1 Then
                        Return New List(Of Note)
                    Else
                        Dim ds As IOrderedQueryable(Of Note) = Nothing
                        Dim notes As IQueryable(Of tblNote)

                        Select Case idType
                            Case ID_Type.NoteID
                                ' When completed is True, every note for the ID is returned
                                ' whatever its Completed value. When it is False, only notes whose
                                ' Completed is False or null are kept. For example, notes marked
                                ' True, False and Nothing give two results.
                                If completed = True Then
                                    notes = db.tblNotes _
                                        .Where(Function(x) x.fldNoteID = ID) _
                                        .OrderByDescending(Function(x) x.fldNoteDate)

                                    ds = From x In notes _
                                         Select New Note(x)
                                Else
                                    notes = db.tblNotes _
                                        .Where(Function(x) If(x.fldNoteID = ID And _
                                                (x.Completed = completed Or x.Completed.HasValue = False), False)) _
                                        .OrderByDescending(Function(x) x.fldNoteDate)

                                    ds = From x In notes _
                                         Select New Note(x)
                                End If

                            ' This case filters on fldContactID with the same completed rule, and
                            ' the If(..., False) drops rows whose contact is null.
                            Case ID_Type.ContactID
                                If completed Then
                                    notes = db.tblNotes _
                                        .Where(Function(x) If(x.fldContactID = ID, False)) _
                                        .OrderByDescending(Function(x) x.fldNoteDate)

                                    ds = From x In notes _
                                         Select New Note(x)
                                Else
                                    notes = db.tblNotes _
                                        .Where(Function(x) If(x.fldContactID = ID And _
                                                (x.Completed = completed Or x.Completed.HasValue = False), False)) _
                                        .OrderByDescending(Function(x) x.fldNoteDate)

                                    ds = From x In notes _
                                         Select New Note(x)
                                End If

                            ' This case filters on fldEmployeeID with the same completed rule.
                            Case ID_Type.EmployeeID
                                If completed Then
                                    notes = db.tblNotes _
                                        .Where(Function(x) If(x.fldEmployeeID = ID, False)) _
                                        .OrderByDescending(Function(x) x.fldNoteDate)

                                    ds = From x In notes _
                                         Select New Note(x)
                                Else
                                    notes = db.tblNotes _
                                        .Where(Function(x) If(x.fldEmployeeID = ID And _
                                                (x.Completed = completed Or x.Completed.HasValue = False), False)) _
                                        .OrderByDescending(Function(x) x.fldNoteDate)

                                    ds = From x In notes _
                                        Select New Note(x)
                                End If
                        End Select

                        Return ds.ToList
                    End If
                End Function

        Clear()
        AddRange(Load_.Invoke)
    End Sub

    ''' <summary>
    ''' This gives the same rows as the ID_Type.ContactID case with completed True, including the -1
    ''' shortcut.
    ''' </summary>
    Overloads Sub Load(ContactID As Integer)
        Load_ = Function()
                    If initialLoad = False Then RefreshDataContext()
                    initialLoad = False

                    Dim empty = New List(Of Note)

                    If ContactID = -1 Then
                        Return empty
                    Else
                        Dim ds = From x In db.tblNotes _
                                 Where If(x.fldContactID = ContactID, False) _
                                 Order By x.fldNoteDate Descending _
                                 Select New Note(x)

                        Return ds.ToList
                    End If
                End Function

        Clear()
        AddRange(Load_.Invoke)
    End Sub

    Overloads Sub Load(employeeID As Integer, startDate As Date, endDate As Date)
        Load_ = Function()
                    If initialLoad = False Then RefreshDataContext()
                    initialLoad = False

                    ' A null employee counts as 0 and a null date counts as Utility.NullDate. Both
                    ' ends of the date range are inclusive. Unlike the earlier overloads, results
                    ' are sorted by fldNoteTime rather than fldNoteDate.
                    Dim ds = From x In db.tblNotes _
                             Where x.fldEmployeeID.GetValueOrDefault(0) = employeeID _
                                    And x.fldNoteDate.GetValueOrDefault(Utility.NullDate) >= startDate _
                                    And x.fldNoteDate.GetValueOrDefault(Utility.NullDate) <= endDate _
                             Order By x.fldNoteTime Descending _
                             Select New Note(x)

                    Return ds.ToList
                End Function

        Clear()
        AddRange(Load_.Invoke)
    End Sub

    Overloads Sub Load(EmployeeIDs As List(Of Integer), startDate As Date, endDate As Date)
        Load_ = Function()
                    If initialLoad = False Then RefreshDataContext()
                    initialLoad = False

                    ' This works like the single-employee overload, but a note matches if its
                    ' employee, with null counted as 0, is anywhere in EmployeeIDs.
                    Dim ds = From x In db.tblNotes _
                             Where EmployeeIDs.Contains(x.fldEmployeeID.GetValueOrDefault(0)) And _
                                    x.fldNoteDate.GetValueOrDefault(Utility.NullDate) >= startDate And _
                                    x.fldNoteDate.GetValueOrDefault(Utility.NullDate) <= endDate _
                            Order By x.fldNoteTime Descending _
                            Select New Note(x)

                    Return ds.ToList
                End Function

        Clear()
        AddRange(Load_.Invoke)
    End Sub

    ''' <summary>
    ''' Because filter is a Func and not an expression, Where runs in memory over the rows fetched
    ''' from tblNotes. The result is then sorted ascending by NoteBegin, which differs from the
    ''' other overloads.
    ''' </summary>
    Overloads Sub Load(ByVal filter As Func(Of tblNote, Boolean))
        Clear()
        ' Here the refresh runs outside the stored Load_, so calling Load_ again later does not
        ' refresh the context.
        If initialLoad = False Then RefreshDataContext()
        initialLoad = False

        Load_ = Function()
                    Dim ds = db.tblNotes.Where(filter).Select(Function(x) New Note(x)).ToList
                    Return ds
                End Function

        Dim nl = Load_.Invoke()

        AddRange(nl.OrderBy(Function(x) x.NoteBegin).ToList)
    End Sub

    ''' <summary>
    ''' The loaded list is searched first. On a miss the database is queried, and the found note is
    ''' added to this collection. Nothing is returned if the note exists in neither place.
    ''' </summary>
    Public Function [Get](ByVal NoteID As Integer) As Note
        Dim ni = Me.FirstOrDefault(Function(x) x.NoteID = NoteID)

        If ni Is Nothing Then
            Dim tn = db.tblNotes.FirstOrDefault(Function(x) x.fldNoteID = NoteID)
            If tn IsNot Nothing Then
                ni = New Note(tn)
                Add(ni)
            End If
        End If

        Return ni
    End Function

    Public Property IsEditable As Boolean = False


    ''' <summary>
    ''' The new note is only added to the collection, and nothing is written until Save.
    ''' </summary>
    Overrides Function AddNew() As Note
        Dim n As New Note
        Add(n)
        Return n
    End Function

    Public Overrides Sub Save(n As Note)
        ' A NoteID of 0 marks an unsaved note. isnew is captured before SubmitChanges, so the
        ' choice between the Added and Modified events reflects the state before the insert.
        Dim isnew As Boolean = n.NoteID = 0
        If n.NoteID = 0 Then db.tblNotes.InsertOnSubmit(n.NotesTable)
        Utility.SubmitChanges(db)

        SaveAudit(n)

        If isnew = True Then RaiseAdded(n) Else RaiseModified(n)

        ' The row is submitted and audited whether or not the note has changed, but the activity
        ' list is updated only for changed notes. An incomplete note gets a new activity event. A
        ' completed one closes its event, which needs ActivityListEmployeeID to have a value.
        If n.HasChanged = True Then
            If n.Completed = False Then
                Utility.CreateActivityListEventAsync(n, False)
            Else
                Utility.CompleteActivityListEvent(n, n.ActivityListEmployeeID.Value, False, Nothing)
            End If

            n.HasChanged = False
        End If
    End Sub

    ''' <summary>
    ''' Only notes with HasChanged set are processed. Each one is submitted separately and goes
    ''' through the same steps as Save(n).
    ''' </summary>
    Public Overrides Sub Save()
        For Each n In Me
            If n.HasChanged Then
                Dim isnew As Boolean = (n.NoteID = 0)
                If n.NoteID = 0 Then db.tblNotes.InsertOnSubmit(n.NotesTable)
                Utility.SubmitChanges(db)

                SaveAudit(n)

                If isnew = True Then RaiseAdded(n) Else RaiseModified(n)

                If n.Completed = False Then
                    Utility.CreateActivityListEventAsync(n, False)
                Else
                    Utility.CompleteActivityListEvent(n, n.ActivityListEmployeeID.Value, False, Nothing)
                End If

                n.HasChanged = False
            End If
        Next
    End Sub

    Public Overrides Sub Delete(n As Note)
        ' The activity event is removed even for a note that was never saved.
        Utility.DeleteActivityListEvent(n, False, Nothing)

        If n.NoteID <> 0 Then
            ' Deleted is raised before the row is removed. The document relationship rows for this
            ' note are deleted by direct SQL before its own row is deleted.
            RaiseDeleted(n)

            Dim sql As String = "DELETE FROM tblDocumentEventRelationship WHERE fldEventTypeID = " & 7 & " AND fldEventID = " & n.NoteID
            Utility.RunSQL(sql)

            db.tblNotes.DeleteOnSubmit(n.NotesTable)
            ' The note is queued through DeleteItem before the single SubmitChanges that removes
            ' the row.
            DeleteItem(n)
            Utility.SubmitChanges(db)
        End If

        ' This removes the note from the list in every case, including unsaved notes that never
        ' reached the database.
        If MyBase.Contains(n) Then Remove(n)
    End Sub

    Public Overrides Sub RefreshItem(ByVal itemID As Integer)
        ' A note that is not loaded is fetched and added. A note already loaded has its values
        ' reread through the overload below.
        Dim item = Me.FirstOrDefault(Function(x) x.NoteID = itemID)
        If item Is Nothing Then
            Dim o = db.tblNotes.FirstOrDefault(Function(x) x.fldNoteID = itemID)
            If o IsNot Nothing Then
                Add(New Note(o))
            End If
        Else
            RefreshItem(item)
        End If
    End Sub

    Public Overrides Sub RefreshItem(itm As Note)
        If itm IsNot Nothing Then
            ' OverwriteCurrentValues replaces pending edits on the row with the database values,
            ' which is why HasChanged is cleared.
            db.Refresh(System.Data.Linq.RefreshMode.OverwriteCurrentValues, itm.NotesTable)
            itm.HasChanged = False
        End If
    End Sub

    ''' <summary>
    ''' Only notes currently in the list are changed, so notes loaded later keep their own setting.
    ''' </summary>
    Public Sub SetShowInitials(show As Boolean)
        For Each n In Me
            n.ShowInitialsOnDisplay = show
        Next
    End Sub
#End Region

End Class
