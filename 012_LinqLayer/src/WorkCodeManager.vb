' Keeps a list of WorkCode objects loaded from valTblWorkCodes through the data context db.
' Refresh overloads clear the list and reload all rows, current rows, one ID, a set of IDs or an
' exact description. Get and RefreshItem fill gaps from the database on demand, and LoadQuery runs
' a caller-supplied query while reusing objects already in the list. Save, Delete and AddNew work
' through db and raise the list's added, modified and deleted notifications, and the comparers
' place items that have a SortOrder ahead of items that lack one.
Partial Public Class WorkCodeManager
    Inherits IRefreshableList(Of WorkCode)

    Private Sub SortByDesc()
        ' The comparer it uses orders by SortOrder and then by FullName.
        Me.Sort(AddressOf SortByDescriptionComparer)
    End Sub
    ''' <summary>
    ''' When both items have a SortOrder, the lower value comes first, and equal values fall
    ''' through. When only one has a SortOrder, that item comes first. Otherwise FullName decides,
    ''' case-insensitively and ascending, because swapping the arguments and negating the result
    ''' cancel out. For example, "abc" against "ABD" gives Compare("ABD","abc",True) = 1, and 1 * -1
    ''' = -1, so "abc" sorts first.
    ''' </summary>
    Public Function SortByDescriptionComparer(x As WorkCode, y As WorkCode) As Integer

        If x.SortOrder.HasValue AndAlso y.SortOrder.HasValue Then
            If x.SortOrder.Value < y.SortOrder.Value Then Return -1
            If x.SortOrder.Value > y.SortOrder.Value Then Return 1
        End If
        If Not y.SortOrder.HasValue AndAlso x.SortOrder.HasValue Then Return -1
        If Not x.SortOrder.HasValue AndAlso y.SortOrder.HasValue Then Return 1


        Return String.Compare(y.FullName, x.FullName, True) * -1
    End Function
    Public Function LoadQuery(query As System.Linq.Expressions.Expression(Of Func(Of PelriNorDataContext, System.Linq.IQueryable(Of valTblWorkCode))), Optional ByVal applyAfterCompilation As Func(Of System.Linq.IQueryable(Of valTblWorkCode), System.Linq.IQueryable(Of valTblWorkCode)) = Nothing, Optional options As System.Data.Linq.DataLoadOptions = Nothing) As System.Collections.Generic.IList(Of WorkCode)
        Dim lst As New List(Of WorkCode)
        ' With no post-filter, an identity function leaves the query unchanged.
        If applyAfterCompilation Is Nothing Then applyAfterCompilation = Function(x) x
        Try
            ' Turning deferred loading off means related data comes only through options. Any
            ' exception raised while changing these context settings goes to
            ' Utility.HandleExceptionXML, and loading continues.
            If db.DeferredLoadingEnabled Then db.DeferredLoadingEnabled = False
            If options IsNot Nothing Then db.LoadOptions = options
        Catch ex As Exception
            Utility.HandleExceptionXML(ex)
        End Try

        ' The query is compiled again on every call, and it runs only when the loop enumerates
        ' compiled(db).
        Dim compiled = System.Data.Linq.CompiledQuery.Compile(query)
        For Each res In applyAfterCompilation(compiled(db))
            ' A row whose ID is already in the list returns the existing WorkCode instead of a
            ' duplicate, so edits made through the list stay visible in the result.
            If Not Me.ContainsKey(res.fldWorkCodeID) Then
                Dim itm As New WorkCode(res)
                Me.Add(itm)
                lst.Add(itm)
            Else
                lst.Add(Me.FirstOrDefault(res.fldWorkCodeID))
            End If
        Next
        Return lst
    End Function
    ''' <summary>
    ''' Same order as SortByDescriptionComparer, except that NumericOrderBy is compared before
    ''' FullName once SortOrder has not decided.
    ''' </summary>
    Public Function SortByWorkCodeComparer(x As WorkCode, y As WorkCode) As Integer

        If x.SortOrder.HasValue AndAlso y.SortOrder.HasValue Then
            If x.SortOrder.Value < y.SortOrder.Value Then Return -1
            If x.SortOrder.Value > y.SortOrder.Value Then Return 1
        End If
        If Not y.SortOrder.HasValue AndAlso x.SortOrder.HasValue Then Return -1
        If Not x.SortOrder.HasValue AndAlso y.SortOrder.HasValue Then Return 1

        If x.NumericOrderBy < y.NumericOrderBy Then
            Return -1
        ElseIf x.NumericOrderBy > y.NumericOrderBy Then
            Return 1
        End If
        Return String.Compare(y.FullName, x.FullName, True) * -1
    End Function
    Public Sub New(Optional ByVal loadType As Load_Type = Load_Type.LoadAll)
        ' Any load type other than LoadAll leaves the list empty.
        If loadType = Load_Type.LoadAll Then Me.Refresh(False)
    End Sub

    Public Sub New(ByVal Current As Boolean, Optional ByVal sortByDescription As Boolean = False)
        Me.Refresh(Current)
        ' This sort replaces the order that Refresh applied.
        If sortByDescription Then SortByDesc()
    End Sub
    Public Sub New(ByVal WorkCodeID As Integer)
        MyBase.New()
        Me.Refresh(WorkCodeID)
    End Sub

    Public Sub New(ByVal WCDesc As String)
        MyBase.New()
        Me.Refresh(WCDesc)
    End Sub
    Public Sub New(ByVal workCodeIds As List(Of Integer))
        Me.Refresh(workCodeIds)
    End Sub

    Public Overrides Sub Save()
        For Each wc As WorkCode In Me
            If wc.HasChanged Then Save(wc)
        Next
    End Sub

    Public Overrides Sub Save(ByVal wc As WorkCode)

        ' An ID of 0 marks a row that is not yet in the database, so the row is queued for insert
        ' before the submit.
        If wc.WorkCodeID = 0 Then db.valTblWorkCodes.InsertOnSubmit(wc.WorkCodeTable)

        ' Only rows that are not new get a modification timestamp.
        If Not wc.IsNew Then wc.ModifiedDate = Date.Now

        Utility.SubmitChanges(db)
        ' The flag is cleared only after the submit succeeds.
        wc.HasChanged = False
        ' IsNew, read after the submit, decides whether listeners receive an added or a modified
        ' notification.
        If wc.IsNew Then
            RaiseAdded(wc)
        Else
            RaiseModified(wc)
        End If
    End Sub

    Public Overrides Function AddNew() As WorkCode
        ' The new item exists only in memory until Save inserts its row.
        Dim tmp As New WorkCode
        Me.Add(tmp)
        Return tmp
    End Function

    Public Overrides Sub Delete(ByVal wc As WorkCode)
        ' Listeners are notified before the database delete and before removal from the list, so
        ' the notification goes out even if the submit then fails.
        RaiseDeleted(wc)
        ' An unsaved item with ID 0 is only taken out of the list.
        If wc.WorkCodeID <> 0 Then db.valTblWorkCodes.DeleteOnSubmit(wc.WorkCodeTable)
        Utility.SubmitChanges(db)
        Me.Remove(wc)
    End Sub

    Public Overloads Sub Refresh(ByVal Current As Boolean, Optional ByVal Reload As Boolean = False)
        Me.Clear()
        ' With Reload, cached entities are overwritten with database values first, which discards
        ' any pending edits.
        If Reload Then db.Refresh(System.Data.Linq.RefreshMode.OverwriteCurrentValues, db.valTblWorkCodes)

        Dim sql = From x In db.valTblWorkCodes

        For Each wc In sql
            ' Every row is fetched, and the current-only filter runs in memory. Current = False
            ' keeps all rows.
            Dim test = If(Current, wc.fldCurrent, True)

            If test Then
                Dim tmp As New WorkCode(wc)
                Add(tmp)
            End If
        Next

        ' Only this overload sorts; the ID, ID-list and description overloads keep whatever order
        ' the query returns.
        Me.Sort(AddressOf SortByWorkCodeComparer)
        RaiseListRefreshed(Me.GetType)

    End Sub
    Public Overloads Sub Refresh(ByVal WorkCodeID As Integer)
        Me.Clear()
        For Each wc In (From x In db.valTblWorkCodes Where x.fldWorkCodeID = WorkCodeID)
            Me.Add(New WorkCode(wc))
        Next
        RaiseListRefreshed(Me.GetType)
    End Sub
    Public Overloads Sub Refresh(ByVal WorkCodeIDs As List(Of Integer))
        Me.Clear()
        ' LINQ to SQL turns Contains into an IN list, so an empty list yields an empty result.
        For Each wc In (From x In db.valTblWorkCodes Where WorkCodeIDs.Contains(x.fldWorkCodeID))
            Me.Add(New WorkCode(wc))
        Next
        RaiseListRefreshed(Me.GetType)
    End Sub
    Public Overloads Sub Refresh(ByVal WCDesc As String)
        Me.Clear()
        ' Matching is an exact equality on fldWorkCodeDesc.
        For Each wc In (From x In db.valTblWorkCodes Where x.fldWorkCodeDesc = WCDesc)
            Me.Add(New WorkCode(wc))
        Next
        RaiseListRefreshed(Me.GetType)
    End Sub

    Public Overloads Function [Get](ByVal workcodeID As Integer) As WorkCode

        ' A cache miss falls back to the database, and the loaded item is appended. Nothing is
        ' returned when neither source has the ID.
        Dim wc As WorkCode = Me.FirstOrDefault(workcodeID)
        If wc Is Nothing Then
            Dim tmp = (From x In db.valTblWorkCodes Where x.fldWorkCodeID = workcodeID).FirstOrDefault
            If tmp IsNot Nothing Then
                wc = New WorkCode(tmp)
                Me.Add(wc)
            End If
        End If

        Return wc
    End Function

    Public Overrides Sub RefreshItem(itemID As Integer)

        Dim wc As WorkCode = Me.FirstOrDefault(itemID)


        ' A missing item is loaded and appended without sorting. An item already in the list is
        ' refreshed in place.
        If wc Is Nothing Then
            Dim tmp = (From x In db.valTblWorkCodes Where x.fldWorkCodeID = itemID).FirstOrDefault
            If tmp IsNot Nothing Then
                Me.Add(New WorkCode(tmp))
            End If
        Else
            Me.RefreshItem(wc)
        End If
    End Sub

    Public Overrides Sub RefreshItem(itm As WorkCode)
        ' OverwriteCurrentValues replaces unsaved edits on the row with database values, but the
        ' item's HasChanged flag is left as it was.
        db.Refresh(System.Data.Linq.RefreshMode.OverwriteCurrentValues, itm.WorkCodeTable)
    End Sub

End Class
