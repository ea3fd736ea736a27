' Wraps rows of db.valTblScheduleColors in EventType objects and keeps them as a sorted list. Each
' Refresh overload turns notifications off, clears and refills the list, sorts it with
' EventTypeComparer, then raises one ListRefreshed. Save and Delete push single items back through
' the shared db context and raise Added, Modified or Deleted. LoadQuery merges query results into
' the list, reusing items that are already loaded.
Imports System.Data.Linq

Partial Public Class EventTypeManager
    Inherits IRefreshableList(Of EventType)
#Region "New"
    Public Sub New()
        MyBase.New()
        Call Refresh(False)
    End Sub

    Public Sub New(ByVal etID As Integer?)
        MyBase.New()
        Call Refresh(etID)
    End Sub

    Public Sub New(ByVal Current As Boolean)
        MyBase.New()
        Call Refresh(Current)
    End Sub

    Public Sub New(ByVal Current As Boolean, ByVal scheduleOnly As Boolean)
        MyBase.New()
        Call Refresh(Current, scheduleOnly)
    End Sub
#End Region
#Region "Add"
    Public Overrides Function AddNew() As EventType
        Dim itm As New EventType
        ' The item is only added to the list here; Save later inserts its table row because its
        ' EventTypeID is still 0.
        Call Add(itm)
        Return itm
    End Function
#End Region
#Region "Save"
    Public Overrides Sub Save()
        For Each itm In Me
            Call Save(itm)
        Next
    End Sub

    Public Overrides Sub Save(ByVal itm As EventType)
        If itm.HasChanged Then
            ' An EventTypeID of 0 marks a row never stored, so its table row is queued for insert
            ' before the submit.
            If itm.EventTypeID = 0 Then db.valTblScheduleColors.InsertOnSubmit(itm.ScheduleColorTable)
            Call SubmitChanges(db)
            ' IsNew picks which event fires. Both flags are cleared only after the submit and the
            ' event, so a second Save of an unchanged item does nothing.
            If itm.IsNew Then
                Call RaiseAdded(itm)
            Else
                RaiseModified(itm)
            End If
            itm.IsNew = False
            itm.HasChanged = False
        End If
    End Sub
#End Region
#Region "Delete"
    Public Overrides Sub Delete(ByVal itm As EventType)
        ' Only stored rows (positive ID) are deleted in the database, and Deleted is raised before
        ' that delete is submitted. Unsaved items are just removed from the list.
        If itm.EventTypeID > 0 Then
            RaiseDeleted(itm)
            db.valTblScheduleColors.DeleteOnSubmit(itm.ScheduleColorTable)
            Call SubmitChanges(db)
        End If
        Call Remove(itm)
    End Sub
#End Region
#Region "Refresh"
    Overloads Sub Refresh(ByVal etID As Integer?, Optional ByVal Reload As Boolean = False)
        SuspendNotifications = True
        Me.Clear()
        ' KeepChanges reloads database values for the table without discarding pending local
        ' edits.
        If Reload Then db.Refresh(System.Data.Linq.RefreshMode.KeepChanges, db.valTblScheduleColors)
        For Each c In db.valTblScheduleColors.Where(Function(x) x.fldScheduleColorID = etID)
            Call Add(New EventType(c))
        Next
        Me.Sort(AddressOf Me.EventTypeComparer)
        SuspendNotifications = False
        Call RaiseListRefreshed(Me.GetType)
    End Sub

    Overloads Sub Refresh(ByVal Current As Boolean)
        SuspendNotifications = True
        Me.Clear()
        Dim q As Object = db.valTblScheduleColors.OrderBy(Function(x) x.fldSortOrder)
        For Each c As Object In q
            ' With Current True only rows with fldCurrent set pass; with Current False, Not
            ' Current is True, so every row passes.
            If c.fldCurrent Or Not Current Then
                Add(New EventType(c))
            End If
        Next
        Me.Sort(New Comparison(Of EventType)(AddressOf Me.EventTypeComparer))
        SuspendNotifications = False
        Call RaiseListRefreshed(Me.GetType)
    End Sub

    Overloads Sub Refresh(ByVal Current As Boolean, ByVal scheduleOnly As Boolean, Optional ByVal Reload As Boolean = False)
        SuspendNotifications = True
        Me.Clear()
        If Reload Then db.Refresh(System.Data.Linq.RefreshMode.KeepChanges, db.valTblScheduleColors)
        Dim q As Object
        ' scheduleOnly True drops rows flagged ExcludeSchedule, and False drops rows flagged
        ' ScheduleOnly; a null flag counts as not set in both cases.
        If scheduleOnly Then
            q = db.valTblScheduleColors.Where(Function(x) x.ExcludeSchedule = False Or x.ExcludeSchedule Is Nothing).OrderBy(Function(x) x.fldSortOrder)
        Else
            q = db.valTblScheduleColors.Where(Function(x) x.ScheduleOnly = False Or x.ScheduleOnly Is Nothing).OrderBy(Function(x) x.fldSortOrder)
        End If
        For Each c As Object In q
            If c.fldCurrent Or Not Current Then
                Call Add(New EventType(c))
            End If
        Next
        Me.Sort(New Comparison(Of EventType)(AddressOf Me.EventTypeComparer))
        SuspendNotifications = False
        Call RaiseListRefreshed(Me.GetType)
    End Sub

    ''' <summary>
    ''' Items with a SortOrder come before those without; ties and missing values fall back to
    ''' Description. Example: (2,"B"), (Nothing,"C"), (1,"Z"), (2,"A") sorts to (1,"Z"), (2,"A"),
    ''' (2,"B"), (Nothing,"C").
    ''' </summary>
    Private Function EventTypeComparer(ByVal x As EventType, ByVal y As EventType) As Integer

        If x.SortOrder IsNot Nothing AndAlso y.SortOrder IsNot Nothing Then
            If x.SortOrder.Equals(y.SortOrder) Then
                Return x.Description.CompareTo(y.Description)
            Else
                Return x.SortOrder.Value.CompareTo(y.SortOrder.Value)
            End If
        ElseIf x.SortOrder IsNot Nothing AndAlso y.SortOrder Is Nothing Then
            Return -1
        ElseIf x.SortOrder Is Nothing AndAlso y.SortOrder IsNot Nothing Then
            Return 1
        Else
            Return x.Description.CompareTo(y.Description)
        End If
    End Function
#End Region

    Public Shared Function AutoRecurEnabled() As Boolean
        Return CBool(nz(DLookup("fldScheduleRecur", "tblMyCompanyInfo", "fldCompanyID = " & GetEmployeeCompanyID(Utility.GetEmployeeID)), False))
    End Function

    Public Overrides Sub RefreshItem(ByVal itemID As Integer)
        ' An id not yet in the list is fetched and added if the row exists. A loaded item is
        ' instead reloaded from the database.
        Dim itm = FirstOrDefault(itemID)
        If itm Is Nothing Then
            Dim s = db.valTblScheduleColors.FirstOrDefault(Function(x) x.fldScheduleColorID = itemID)
            If s IsNot Nothing Then
                Add(New EventType(s))
            End If
        Else
            RefreshItem(itm)
        End If
    End Sub

    Public Overrides Sub RefreshItem(ByVal itm As EventType)
        ' OverwriteCurrentValues replaces the entity's values with stored ones and discards
        ' unsaved edits, so HasChanged is reset to match.
        db.Refresh(System.Data.Linq.RefreshMode.OverwriteCurrentValues, itm.ScheduleColorTable)
        itm.HasChanged = False
    End Sub

#Region "Load from CompiledQuery"
    Public Function LoadQuery(ByVal query As System.Linq.Expressions.Expression(Of System.Func(Of PelriNorDataContext, System.Linq.IQueryable(Of valTblScheduleColor))),
                          Optional ByVal applyAfterCompilation As Func(Of IQueryable(Of valTblScheduleColor), IQueryable(Of valTblScheduleColor)) = Nothing,
                          Optional ByVal options As DataLoadOptions = Nothing) As IList(Of EventType)

        Dim lst As New List(Of EventType)
        If applyAfterCompilation Is Nothing Then applyAfterCompilation = Function(x) x
        Try
            ' LINQ to SQL throws if load settings change after the context has run queries; the
            ' catch logs that and loading goes on with the existing settings.
            If db.DeferredLoadingEnabled Then db.DeferredLoadingEnabled = False
            If options IsNot Nothing Then db.LoadOptions = options
        Catch ex As Exception
            HandleExceptionXML(ex)
        End Try

        Dim compiled = CompiledQuery.Compile(query)
        For Each itm In applyAfterCompilation(compiled.Invoke(db))
            ' Rows already in the list are returned as the existing instances, so the result
            ' shares objects with this manager instead of duplicating them.
            If Not Me.ContainsKey(itm.fldScheduleColorID) Then
                Dim x = New EventType(itm)
                Call Me.Add(x)
                lst.Add(x)
            Else
                lst.Add(Me.FirstOrDefault(itm.fldScheduleColorID))
            End If
        Next
        Return lst
    End Function
#End Region

End Class
