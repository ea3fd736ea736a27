' Abstract list manager that keeps its items, all ManagedDTO objects, in step with the client
' delegate, which returns a fresh list from the data layer on each call. Refresh and Get compare
' fetched objects with held ones by Identity through TComparer. They add missing items, remove and
' dispose vanished ones, or copy DataSource onto the existing instances. Every item added through
' Add, Insert or SortItem gets one shared Disposed handler, so disposing it drops it from the
' list, and Remove and Clear detach that handler. Subclasses must set client before any refresh,
' and the data context behind db is created lazily and released by RefreshDataContext or Dispose.
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.Data.Linq
Imports System.Data.SqlClient

''' <summary>
''' IRefreshableList is an abstract list manager that reloads its items from an underlying client method
''' </summary> 
<System.Reflection.Obfuscation(Feature:="renaming", Exclude:=True, StripAfterObfuscation:=True, ApplyToMembers:=True)> <System.Reflection.Obfuscation(Feature:="controlflow", Exclude:=True, StripAfterObfuscation:=True, ApplyToMembers:=True)> <System.Reflection.Obfuscation(Feature:="stringencryption", Exclude:=True, StripAfterObfuscation:=True, ApplyToMembers:=True)> Public MustInherit Class IRefreshableList(Of T As ManagedDTO)
    Inherits ManagerBase(Of T)

#Region "Members"
    ''' <summary>
    ''' Set only in Dispose and read through IsDisposed.
    ''' </summary>
    Protected _IsDisposed As Boolean
    Protected InitialLoad As Boolean = True
    ''' <summary>
    ''' Each call returns new object instances, so they are matched to held items by Identity, never
    ''' by reference. Dispose sets it to Nothing, after which both public Refresh overloads throw
    ''' NotImplementedException.
    ''' </summary>
    Protected client As Func(Of List(Of T))
    Protected _db As PelriNorDataContext

    Private Const SET_TRANSACTION_ISOLATION_LEVEL As String = "SET TRANSACTION ISOLATION LEVEL READ UNCOMMITTED;"

#End Region

#Region "Events"
    ''' <summary>
    ''' Runs when a held item is disposed. The Contains check makes it a no-op for items already
    ''' removed, such as those disposed after RemoveAll.
    ''' </summary>
    Private Sub OnItemDisposed(itm As T)
        If Contains(itm) Then
            Remove(itm)
        End If
    End Sub
    ''' <summary>
    ''' One delegate instance is shared by all items and passed to both AddHandler_Disposed and
    ''' RemoveHandler_Disposed.
    ''' </summary>
    Private ItemDisposedHandler As New ManagedDTO.DisposedHandler(AddressOf OnItemDisposed)
    Public Event ListRefreshed As Delegates.ListRefreshedEventHandler

#End Region

#Region "ListManagerBase Emulation"
    Public Event ListReloaded As Delegates.ListReloadedEventHandler                  'Serves as List refresh for whole returned list (events get swamped)
    Private _SortBy As IComparer(Of T)
    Public Overridable Property SortBy As IComparer(Of T)
        Get
            Return _SortBy
        End Get
        Set(value As IComparer(Of T))
            _SortBy = value
        End Set
    End Property
    ''' <summary>
    ''' True when any item reports HasChanged. An empty list gives False.
    ''' </summary>
    Public ReadOnly Property HasChangedItems As Boolean
        Get
            Return Me.FirstOrDefault(Function(x) x.HasChanged) IsNot Nothing
        End Get
    End Property
    ''' <summary>
    ''' Both raise helpers stay silent while SuspendNotifications is set.
    ''' </summary>
    Protected Overridable Overloads Sub RaiseListRefreshed(ByVal objType As System.Type)
        If Not SuspendNotifications Then
            RaiseEvent ListRefreshed(objType)
        End If
    End Sub
    Protected Overridable Overloads Sub RaiseListReloaded(ByVal objType As System.Type, ByVal param As Object)
        If Not SuspendNotifications Then
            RaiseEvent ListReloaded(objType, param)
        End If
    End Sub
    ''' <summary>
    ''' Modes to pass to refresh() pass only one to this function
    ''' </summary>
    ''' <remarks></remarks>
    <Flags()>
    Public Enum RefreshMode
        ''' <summary>
        ''' Powers of two (1, 2, 4, 8), so modes combine with Or. The default Remove Or Add is 6.
        ''' </summary>
        Overwrite = 2 ^ 0
        Add = 2 ^ 1
        Remove = 2 ^ 2
        Sort = 2 ^ 3
    End Enum
    ''' <summary>
    ''' Drops the current data context. The next db access builds a new one.
    ''' </summary>
    Public Sub ResetDataContext()
        RefreshDataContext()
    End Sub
    ''' <summary>
    ''' reloads all objects from the underlying linq client method
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub Refresh(Optional ByVal mode As RefreshMode = RefreshMode.Remove Or RefreshMode.Add)
        If client Is Nothing Then Throw New NotImplementedException

        Dim addObjects = Sub()
                             Dim currLin = client()
                             ' Keeps fetched items whose Identity is not held. With held ids {1,2}
                             ' and fetched {2,3}, only 3 is added, and the fetched copy of 2 is
                             ' left out.
                             Dim lst = currLin.Except(Me, New TComparer(Me)).ToList
                             AddRange(lst)
                         End Sub
        Dim removeObjects = Sub()
                                Dim currLin = client()
                                Dim existingItems = Me
                                ' Suspending stops each Remove from raising its own ListRefreshed.
                                ' A single Remove CollectionChanged then carries the whole batch.
                                SuspendNotifications = True
                                ' With held {1,2} and fetched {2,3}, item 1 is removed and
                                ' disposed. ToList snapshots the result first, so the loop does
                                ' not enumerate the list it is changing.
                                Dim lst = existingItems.Except(currLin, New TComparer(Me)).ToList
                                For Each removedItm In lst
                                    Remove(removedItm)
                                    ' Remove has already detached the Disposed handler, so this
                                    ' Dispose does not call OnItemDisposed again.
                                    removedItm.Dispose()
                                Next
                                SuspendNotifications = False

                                OnCollectionChanged(New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Remove, lst))

                            End Sub
        ' Existing instances are kept and only get the fetched DataSource, so outside references
        ' to them stay valid. New ids are added and ids no longer fetched are removed.
        Dim reloadList = Sub()
                             SuspendNotifications = True
                             Dim lst As List(Of T) = client()

                             For Each itm In lst
                                 Dim old = Me.FirstOrDefault(itm.Identity)

                                 If old Is Nothing Then
                                     Add(itm)
                                 Else
                                     old.DataSource = itm.DataSource
                                 End If
                             Next

                             ' The list now holds old plus added items. Any whose Identity is
                             ' absent from the fetch is removed and disposed.
                             Dim lst2 = Me.Except(lst, New TComparer(Me)).ToList
                             For Each itmx In lst2
                                 Remove(itmx)
                                 itmx.Dispose()
                             Next

                             lst2.Clear()
                             ' Only the Overwrite path calls OnLoad, and it does so once the list
                             ' matches the fetched data.
                             OnLoad()
                             lst.Clear()
                         End Sub
        Try
            If mode.HasFlag(RefreshMode.Overwrite) Then
                reloadList()
            Else
                If mode.HasFlag(RefreshMode.Remove) Then
                    removeObjects()
                End If
                If mode.HasFlag(RefreshMode.Add) Then
                    addObjects()
                End If
            End If


            ' Runs for every mode, but does nothing when SortBy is Nothing.
            DoSort()
            RaiseListRefreshed(Me.GetType)
        Catch ex As Exception

            Utility.HandleExceptionXML(ex)
            SuspendNotifications = False
        End Try

    End Sub
    ''' <summary>
    ''' reloads a single object from the underlying linq client method
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub Refresh(ByVal id As Integer)
        If client Is Nothing Then Throw New NotImplementedException()
        Dim itm = FirstOrDefault(id)
        If itm IsNot Nothing Then
            ' Finding one record costs a full client query.
            Dim itmNew = client().FirstOrDefault(Function(x) x.Identity = itm.Identity)
            If itmNew Is Nothing Then
                If Contains(itm) Then
                    Remove(itm)
                End If
            Else
                itm.DataSource = itmNew.DataSource
                DoSort()
            End If
            RaiseListRefreshed(Me.GetType)
        Else
            Try
                Dim new_lst As List(Of T) = client()
                Dim newobj = new_lst.FirstOrDefault(Function(x) x.Identity = id)
                If newobj IsNot Nothing Then
                    ' Taking newobj out of new_lst keeps it from being disposed with the unused
                    ' fetched objects below.
                    new_lst.Remove(newobj)
                    Add(newobj)
                    DoSort()
                    RaiseListRefreshed(Me.GetType)
                End If
                new_lst.ForEach(Sub(x) x.Dispose())

            Catch ex As Exception
                Utility.HandleExceptionXML(ex)
            End Try

        End If

    End Sub
    ''' <summary>
    ''' Refresh an individual object from the underlying linq client method
    ''' </summary>
    ''' <param name="item"></param>
    ''' <returns>indication whether or not item still exists in server, if linq; indicates a delete</returns>
    ''' <remarks></remarks>
    Protected Overridable Function Refresh(ByVal item As T) As Boolean
        Dim lst_ = client()
        Dim res = lst_.FirstOrDefault(Function(x) x.Identity = item.Identity)
        Dim ret As Boolean = False
        If res IsNot Nothing Then
            item.DataSource = res.DataSource
            ret = True
        Else
            Remove(item)
            ret = False
        End If

        lst_.ForEach(Sub(x) x.Dispose()) 'dispose the non attached
        Return ret
    End Function
    Protected Overridable Function GetItemID(ByVal item As T) As Integer
        Return item.Identity
    End Function
#End Region

#Region "List Maintenance"
    ''' <summary>
    ''' Attaching the Disposed handler here makes a later Dispose of the item remove it from this
    ''' list.
    ''' </summary>
    Public Overloads Overrides Sub Add(ByVal item As T)
        MyBase.Add(item)
        item.AddHandler_Disposed(ItemDisposedHandler)
    End Sub
    ''' <summary>
    ''' Sorts an item that is already in the list IsSorted = False may not work, linq list sort disabled by default
    ''' </summary>
    ''' <param name="item"></param>
    ''' <remarks></remarks>
    Public Sub SortItem(ByVal item As T, Optional ByVal raiseListRefreshEvent As Boolean = False)
        Dim itemIndex = IndexOf(item)
        Dim reAdd As Boolean = itemIndex = -1
        If Not reAdd Then
            ' For example, in [1,3,5] the middle item becomes 6. The left check (1 vs 6) passes,
            ' the right check (5 vs 6 < 0) sets reAdd, and removal gives [1,5]. Then 5 <= 6
            ' appends it, giving [1,5,6].
            If itemIndex > 0 AndAlso SortBy IsNot Nothing AndAlso SortBy.Compare(Me(itemIndex - 1), item) > 0 Then
                reAdd = True
            End If
        End If
        If Not reAdd Then
            If itemIndex < Me.Count - 1 AndAlso SortBy IsNot Nothing AndAlso SortBy.Compare(Me(itemIndex + 1), item) < 0 Then
                reAdd = True
            End If
        End If
        'need to resort the item.
        If reAdd Then
            'readd the item
            If itemIndex > -1 Then
                RemoveAt(itemIndex)
            End If


            ' The end cases skip the binary search when the item belongs first or last.
            If Count = 0 OrElse SortBy Is Nothing Then
                ' MyBase.Add and MyBase.Insert bypass this class's handler attachment, so an item
                ' already held is not given the handler twice.
                MyBase.Add(item)
            ElseIf SortBy.Compare(Me(Count - 1), item) <= 0 Then
                'add as last item
                MyBase.Add(item)
            ElseIf SortBy.Compare(Me(0), item) >= 0 Then
                'add as first item
                MyBase.Insert(0, item)
            Else
                ' BinarySearch needs the list already sorted by SortBy. A miss returns the
                ' complement of the insertion point: -3 becomes Not -3 = 2.
                Dim index As Integer = BinarySearch(item, SortBy)
                If index < 0 Then
                    index = Not index
                End If
                MyBase.Insert(index, item)
            End If

            ' An item that was not in the list has no Disposed handler yet.
            If itemIndex = -1 Then
                item.AddHandler_Disposed(ItemDisposedHandler)
            End If

            ' ListRefreshed is raised only when the caller asks for it.
            If raiseListRefreshEvent Then
                RaiseListRefreshed(Me.GetType)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Routing through Add gives each item the Disposed handler.
    ''' </summary>
    Protected Overloads Sub AddRange(ByVal collection As IEnumerable(Of T))
        For Each item As T In collection
            Add(item)
        Next
    End Sub

    ''' <summary>
    ''' The handler is detached before removal, so disposing the item afterwards does not reach
    ''' OnItemDisposed.
    ''' </summary>
    Public Overrides Sub Remove(ByVal item As T)
        item.RemoveHandler_Disposed(ItemDisposedHandler)
        MyBase.Remove(item)
        RaiseListRefreshed(Me.GetType)
    End Sub

    ''' <summary>
    ''' Returns the held item if present. Otherwise it fetches the item through client and adds it,
    ''' and returns Nothing when the source lacks the id.
    ''' </summary>
    Public Overridable Shadows Function [Get](ByVal id As Integer) As T
        Dim ret = FirstOrDefault(id)

        If ret Is Nothing Then
            ret = client().FirstOrDefault(Function(x) x.Identity = id)
            If ret IsNot Nothing Then
                Me.Add(ret)
            End If
        End If

        Return ret
    End Function
    ''' <summary>
    ''' An index above Count - 1 throws IndexOutOfRangeException before any lookup.
    ''' </summary>
    Protected Overridable Overloads Sub Remove(ByVal index As Integer)
        If index > Count - 1 Then Throw New IndexOutOfRangeException
        Remove(Me(index))
    End Sub
    ''' <summary>
    ''' Matches are collected first so they can be disposed after MyBase.RemoveAll takes them out.
    ''' The return value is the number removed.
    ''' </summary>
    Protected Overridable Shadows Function RemoveAll(ByVal match As Predicate(Of T)) As Integer
        Dim ret As New List(Of T)


        For Each itm As T In Me
            If match(itm) Then
                ret.Add(itm)
            End If
        Next

        MyBase.RemoveAll(match) 'force remove, otherwise event didnt fire
        For Each r In ret
            r.Dispose()
        Next
        RaiseListRefreshed(Me.GetType)
        Return ret.Count
    End Function
    Protected Overridable Shadows Sub Insert(ByVal index As Integer, ByVal item As T)
        MyBase.Insert(index, item)
        item.AddHandler_Disposed(ItemDisposedHandler)
        RaiseListRefreshed(Me.GetType)
    End Sub
    ''' <summary>
    ''' The copy allows handlers to be detached and items disposed after the base list is emptied.
    ''' Disposal happens only when DisposeOnRemove is set and the item is not already disposed.
    ''' </summary>
    Protected Overridable Shadows Sub Clear()
        Dim lst As New List(Of T)(Me)
        MyBase.Clear()
        For Each itm As T In lst
            itm.RemoveHandler_Disposed(ItemDisposedHandler)
            If DisposeOnRemove Then
                If Not itm.IsDisposed Then
                    itm.Dispose()
                End If

            End If
        Next
        RaiseListRefreshed(Me.GetType)
    End Sub
#End Region

#Region "Dispose"
    ''' <summary>
    ''' Sorts the base list in place with SortBy, or does nothing when none is set.
    ''' </summary>
    Private Sub DoSort()
        If SortBy IsNot Nothing Then
            MyBase.Sort(SortBy)
        End If
    End Sub
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return _IsDisposed
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Created on first access when unset.
    ''' </summary>
    Public Property db As PelriNorDataContext
        Get
            If _db Is Nothing Then
                _db = New PelriNorDataContext(Utility.GetSQLConnectionString(120))
            End If
            Return _db
        End Get
        Set(value As PelriNorDataContext)
            _db = value
        End Set
    End Property
    ''' <summary>
    ''' Both RefreshItem overrides do nothing here. Single-item reloads go through the Refresh
    ''' overloads.
    ''' </summary>
    Public Overrides Sub RefreshItem(ByVal itemID As Integer)
    End Sub

    Public Overrides Sub RefreshItem(ByVal itm As T)
    End Sub

    ''' <summary>
    ''' Subclasses supply creation, deletion and saving.
    ''' </summary>
    Public MustOverride Overrides Function AddNew() As T
    Public MustOverride Overrides Sub Delete(itm As T)
    Public MustOverride Overrides Sub Save()
    Public MustOverride Overrides Sub Save(ByVal itm As T)

    ''' <summary>
    ''' Order matters: handlers are removed first, then items are cleared. The Finally drops client
    ''' even if Clear throws. The context is disposed last, before the base Dispose.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then

            cEventHelper.RemoveAllEventHandlers(Me)

            Try
                Clear()
            Finally
                client = Nothing
            End Try
            If _db IsNot Nothing Then _db.Dispose()
            _db = Nothing
            Me._IsDisposed = True
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' The next db access creates a new context.
    ''' </summary>
    Protected Sub RefreshDataContext()
        If _db IsNot Nothing Then _db.Dispose()
        _db = Nothing
    End Sub
#Region "Base Class Replacement"
    ''' <summary>
    ''' Equality is by Identity alone, so copies from different client calls that share an Identity
    ''' match. Two Nothing values are equal, and one Nothing is unequal. The hash uses Identity to
    ''' stay consistent with Equals.
    ''' </summary>
    Private Class TComparer
        Implements IEqualityComparer(Of T)

        Private source As IRefreshableList(Of T)
        Public Sub New(ByVal context As IRefreshableList(Of T))
            source = context
        End Sub
        Public Overloads Function Equals(x As T, y As T) As Boolean Implements IEqualityComparer(Of T).Equals
            If (x Is Nothing) Xor (y Is Nothing) Then
                Return False
            End If
            If x IsNot Nothing Then
                Return x.Identity = y.Identity
            End If
            Return True
        End Function

        Public Overloads Function GetHashCode(obj As T) As Integer Implements IEqualityComparer(Of T).GetHashCode
            Return obj.Identity.GetHashCode
        End Function

    End Class

#End Region '</Base Class Replacement>



End Class
