' Keeps an in-memory list of EventLocation wrappers over valTblLocations rows in the shared data
' context db, and writes edits back through it. The Refresh overloads clear the list, reload rows,
' sort them and raise ListRefreshed; they can filter by location type and by the current flag.
' Save, Delete and RefreshItem then act on single items and raise Added, Modified or Deleted
' events. LoadQuery adds rows from a caller-supplied query without clearing the list, and reuses
' instances it already holds with the same ID.
Imports System.Data.Linq

Partial Public Class EventLocationManager
    Inherits IRefreshableList(Of EventLocation)
    Public Sub New()
        ' Default construction loads only current locations, of every type.
        Call Refresh(True)
    End Sub
    Public Sub New(ByVal current As Boolean)
        Call Refresh(current)
    End Sub
    Public Sub New(ByVal LocationType As EventLocation.Location_Type, ByVal current As Boolean)
        Call Refresh(LocationType, current)
    End Sub
    Public Overrides Function AddNew() As EventLocation
        ' The new item has no row ID yet, so a later Save(item) treats it as an insert.
        Dim loc As New EventLocation
        Me.Add(loc)
        Return loc
    End Function
    Public Overrides Sub Save()
        For Each locItem In Me
            ' Only items flagged HasChanged reach the database, and each one gets its own
            ' SubmitChanges(db) call.
            If locItem.HasChanged Then
                Call Save(locItem)
            End If
        Next
    End Sub
    Public Overrides Sub Save(ByVal Loc As EventLocation)
        ' A LocationID of 0 marks a row that was never stored, and only then is the row queued for
        ' insert before the submit. Otherwise the submit writes the tracked changes of the
        ' existing row.
        Dim isInsert As Boolean = (Loc.LocationID = 0)
        If isInsert Then db.valTblLocations.InsertOnSubmit(Loc.LocationTable)
        SubmitChanges(db)
        Loc.HasChanged = False
        ' Added versus Modified follows whether the row was queued for insert above.
        If isInsert Then
            RaiseAdded(Loc)
        Else
            RaiseModified(Loc)
        End If
    End Sub
    Public Overrides Sub Delete(ByVal Loc As EventLocation)
        ' The Integer ID is read as a Boolean here, so any non-zero ID counts as stored. An
        ' unsaved item (ID 0) gets no event and no database delete; it is only taken off the list.
        ' For a stored item, Deleted is raised before the row is queued for deletion.
        If Loc.LocationID Then
            RaiseDeleted(Loc)
            db.valTblLocations.DeleteOnSubmit(Loc.LocationTable)
            Call SubmitChanges(db)
        End If
        Call Remove(Loc)
    End Sub
    Public Overloads Sub Refresh(ByVal current As Boolean, Optional ByVal Reload As Boolean = False)
        Call Clear()
        ' KeepChanges reloads the cached rows from the database but keeps values that were edited
        ' locally and not yet submitted.
        If Reload = True Then
            db.Refresh(System.Data.Linq.RefreshMode.KeepChanges, db.valTblLocations)
        End If
        For Each locItem In (From x In db.valTblLocations
                         Order By x.fldSortOrder, x.fldLocationDesc)
            ' With current set, rows whose fldCurrent is null count as not current and are
            ' skipped.
            If current = True AndAlso Not locItem.fldCurrent.GetValueOrDefault Then Continue For
            Call Add(New EventLocation(locItem))
        Next
        ' The lambda binds its parameters as (b, a), so the comparison runs reversed. With sort
        ' orders 1, 2 and none, the list ends as none, 2, 1, and ties on sort order compare
        ' descriptions in descending order. This sort reorders the whole list after the query's
        ' Order By.
        Call Sort(Function(b, a)
                      If a.SortOrder.HasValue AndAlso b.SortOrder.HasValue Then
                          If a.SortOrder.Equals(b.SortOrder) Then
                              Return a.LocationDesc.CompareTo(b.LocationDesc)
                          End If
                          Return a.SortOrder.Value.CompareTo(b.SortOrder.Value)
                      ElseIf a.SortOrder.HasValue AndAlso b.SortOrder Is Nothing Then
                          Return -1
                      ElseIf a.SortOrder Is Nothing AndAlso b.SortOrder.HasValue Then
                          Return 1
                      Else
                          Return a.LocationDesc.CompareTo(b.LocationDesc)
                      End If
                  End Function)
        RaiseListRefreshed(Me.GetType)
    End Sub
    ''' <summary>
    ''' Returns the same rule with its parameters in order (a, b), so it sorts the opposite way from
    ''' Refresh. Sort orders 1, 2 and none give 1, 2, none, and ties go by ascending description.
    ''' </summary>
    Public Function LocationComparer() As Comparison(Of EventLocation)
        Return Function(a, b)
                   If a.SortOrder.HasValue AndAlso b.SortOrder.HasValue Then
                       If a.SortOrder.Equals(b.SortOrder) Then
                           Return a.LocationDesc.CompareTo(b.LocationDesc)
                       End If
                       Return a.SortOrder.Value.CompareTo(b.SortOrder.Value)
                   ElseIf a.SortOrder.HasValue AndAlso b.SortOrder Is Nothing Then
                       Return -1
                   ElseIf a.SortOrder Is Nothing AndAlso b.SortOrder.HasValue Then
                       Return 1
                   Else
                       Return a.LocationDesc.CompareTo(b.LocationDesc)
                   End If
               End Function
    End Function
    Public Overloads Sub Refresh(ByVal LocationType As EventLocation.Location_Type, ByVal current As Boolean, Optional ByVal Reload As Boolean = False)
        Call Clear()
        If Reload = True Then
            db.Refresh(System.Data.Linq.RefreshMode.KeepChanges, db.valTblLocations)
        End If

        Dim locs As IEnumerable(Of valTblLocation)
        ' Project also takes rows that have no location type. Any other type value leaves the list
        ' cleared and returns without raising ListRefreshed.
        Select Case LocationType
            Case EventLocation.Location_Type.Schedule
                locs = From x In db.valTblLocations Where x.fldLocationType = EventLocation.Location_Type.Schedule
            Case EventLocation.Location_Type.Project
                locs = From x In db.valTblLocations Where x.fldLocationType = EventLocation.Location_Type.Project OrElse x.fldLocationType Is Nothing
            Case EventLocation.Location_Type.Storage
                locs = From x In db.valTblLocations Where x.fldLocationType = EventLocation.Location_Type.Storage
            Case Else
                Exit Sub
        End Select

        For Each locItem In locs
            If current = True AndAlso Not locItem.fldCurrent.GetValueOrDefault Then Continue For
            Call Add(New EventLocation(locItem))
        Next
        Call Sort(Function(b, a)
                      If a.SortOrder.HasValue AndAlso b.SortOrder.HasValue Then
                          If a.SortOrder.Equals(b.SortOrder) Then
                              Return a.LocationDesc.CompareTo(b.LocationDesc)
                          End If
                          Return a.SortOrder.Value.CompareTo(b.SortOrder.Value)
                      ElseIf a.SortOrder.HasValue AndAlso b.SortOrder Is Nothing Then
                          Return -1
                      ElseIf a.SortOrder Is Nothing AndAlso b.SortOrder.HasValue Then
                          Return 1
                      Else
                          Return a.LocationDesc.CompareTo(b.LocationDesc)
                      End If
                  End Function)
        RaiseListRefreshed(Me.GetType)
    End Sub
    Public Overrides Sub RefreshItem(ByVal itemID As Integer)
        Dim oldItem = Me.FirstOrDefault(itemID)
        If oldItem Is Nothing Then
            ' An ID that is not yet held is looked up in the table and appended without the
            ' current filter and without re-sorting. An ID found in neither place changes nothing.
            Dim newitem = db.valTblLocations.FirstOrDefault(Function(x) x.fldLocationID = itemID)
            If newitem IsNot Nothing Then
                Call Me.Add(New EventLocation(newitem))
            End If
        Else
            Call RefreshItem(oldItem)
        End If
    End Sub
    Public Overrides Sub RefreshItem(ByVal itm As EventLocation)
        ' OverwriteCurrentValues replaces local edits to the row with the database values, so
        ' HasChanged is cleared to match.
        db.Refresh(System.Data.Linq.RefreshMode.OverwriteCurrentValues, itm.LocationTable)
        itm.HasChanged = False
    End Sub
    Public Shadows Function LoadQuery(ByVal query As System.Linq.Expressions.Expression(Of Func(Of PelriNorDataContext, IQueryable(Of valTblLocation))),
                                      Optional ByVal applyAfterCompilation As Func(Of IQueryable(Of valTblLocation), IQueryable(Of valTblLocation)) = Nothing,
                                      Optional ByVal options As System.Data.Linq.DataLoadOptions = Nothing) As IList(Of EventLocation)

        Dim retVal As New List(Of EventLocation)
        ' A missing post-step becomes the identity function, so the compiled query's result is
        ' used as it is.
        If applyAfterCompilation Is Nothing Then applyAfterCompilation = Function(x) x

        Try
            ' DataContext rejects these settings once it has run queries. The catch passes such
            ' failures to HandleExceptionXML, and the load goes on with the settings already in
            ' place. Options that are applied stay on db for later queries.
            If db.DeferredLoadingEnabled Then db.DeferredLoadingEnabled = False
            If options IsNot Nothing Then db.LoadOptions = options
        Catch ex As Exception
            Call HandleExceptionXML(ex)
        End Try
        ' The query is compiled again on every call; nothing is cached between calls.
        Dim q = System.Data.Linq.CompiledQuery.Compile(query)
        Dim res = applyAfterCompilation(q(db))
        For Each itm In res
            ' A row already held, matched by fldLocationID, is returned as the existing instance,
            ' unsaved edits included, rather than replaced. Loading IDs 3 and 7 while 3 is held
            ' adds one new item and returns both.
            If Not ContainsKey(itm.fldLocationID) Then
                Dim newItm As New EventLocation(itm)
                Me.Add(newItm)
                retVal.Add(newItm)
            Else
                retVal.Add(Me.FirstOrDefault(itm.fldLocationID))
            End If
        Next
        Return retVal

    End Function
End Class
