' Keeps a list of data objects alongside a dictionary keyed by each object's Identity, and raises
' collection-change notifications for every list mutation. Each manager gets its own Guid, which
' it stamps onto the objects it holds. On the first Add or AddRange it records itself in a shared
' table of weak references under that Guid, so the shared SaveItem, RefreshData and DeleteItem can
' route an object back to the manager that owns it. The shared Added, Modified, Deleted and
' PreDeleted events carry ManagedObjectEventArgs between managers of the same entity type, and the
' item handlers refresh or remove local copies of a changed record.
Imports System.Collections.Specialized
Imports System.Threading

#Region "Event Args"
'*** Manager Object Event Argments

Public Class ManagedObjectEventArgs(Of TEntity As ManagedDTO)
  Inherits EventArgs


  Public Property Item() As TEntity
    Get
      Return _Item
    End Get
    Set(ByVal value As TEntity)
      _Item = value
    End Set
  End Property
  Private _Item As TEntity

  Public Property Identity() As Int32
    Get
      Return _Identity
    End Get
    Set(ByVal value As Int32)
      _Identity = value
    End Set
  End Property
  Private _Identity As Int32

  Public Property Source() As String
    Get
      Return _Source
    End Get
    Set(ByVal value As String)
      _Source = value
    End Set
  End Property
  Private _Source As String

  Public Property Severity() As SeverityLevel
    Get
      Return _Severity
    End Get
    Set(ByVal value As SeverityLevel)
      _Severity = value
    End Set
  End Property
  Private _Severity As SeverityLevel

  Public Property ItemGuid() As Guid
    Get
      Return _ItemGuid
    End Get
    Set(ByVal value As Guid)
      _ItemGuid = value
    End Set
  End Property
  Private _ItemGuid As Guid

  ''' <summary>
  ''' Neither constructor sets this; the Raise methods in ManagerBase fill it in afterwards with a
  ''' With initializer.
  ''' </summary>
  Public Property ManagerGuid() As Guid
    Get
      Return _ManagerGuid
    End Get
    Set(ByVal value As Guid)
      _ManagerGuid = value
    End Set
  End Property
  Private _ManagerGuid As Guid


  ''' <summary>
  ''' Severity comes from the item's own ChangeSeverity, while the overload below lets the caller
  ''' override it.
  ''' </summary>
  Public Sub New(ByVal itm As TEntity, ByVal src As String)
    MyBase.New()

    Me.Identity = itm.Identity
    Me.Item = itm
    Me.Source = src
    Me.Severity = itm.ChangeSeverity
    Me.ItemGuid = Me.Item.ItemGuid

  End Sub
  Public Sub New(ByVal itm As TEntity, ByVal src As String, ByVal severityLevel As SeverityLevel)
    MyBase.New()

    Me.Identity = itm.Identity
    Me.Item = itm
    Me.Source = src
    Me.Severity = severityLevel
    Me.ItemGuid = Me.Item.ItemGuid

  End Sub

End Class
#End Region

#Region "Base Manager Object"

''' <summary>
''' Shared members of a generic class exist once per constructed type, so ManagerBase(Of A) and
''' ManagerBase(Of B) each have their own reference table, lock and events.
''' </summary>
Public MustInherit Class ManagerBase(Of TEntity As ManagedDTO)
  Inherits List(Of TEntity)
  Implements IManagerObject(Of TEntity)
  Implements INotifyCollectionChanged
  Implements IDisposable

#Region "Manager Object Members"
  Public MustOverride Function AddNew() As TEntity Implements IManagerObject(Of TEntity).AddNew
  Public MustOverride Sub Delete(ByVal itm As TEntity) Implements IManagerObject(Of TEntity).Delete
  Public MustOverride Sub Save() Implements IManagerObject(Of TEntity).Save
  Public MustOverride Sub Save(ByVal itm As TEntity) Implements IManagerObject(Of TEntity).Save
  Public MustOverride Sub RefreshItem(ByVal itemID As Integer)
  Public MustOverride Sub RefreshItem(ByVal itm As TEntity)
#End Region

#Region "Constructors"
  Protected Sub New()
    MyBase.New()

  End Sub

#End Region

#Region "Members"

  ''' <summary>
  ''' Holds one entry per Identity beside the list. If two items with Identity 7 are added, the list
  ''' holds both but hash(7) is the later one.
  ''' </summary>
  Private hash As New Dictionary(Of Integer, TEntity)

#End Region

#Region "Properties"

  Public ReadOnly Property Guid As Guid
    Get
      Return mGuid
    End Get
  End Property
  ''' <summary>
  ''' Created once per instance and written into each item's ManagerGuid, so it is the key
  ''' GetManager uses to find this manager.
  ''' </summary>
  Private ReadOnly mGuid As Guid = System.Guid.NewGuid

  ''' <summary>
  ''' Weak references let a manager be garbage-collected while it is still listed. GetManager treats
  ''' a dead reference the same as a missing entry.
  ''' </summary>
  Private Shared Property ManagerReferences As New Dictionary(Of Guid, WeakReference)
  Private Shared refLock As New Object

  Private Property IsRegistered() As Boolean = False
  ''' <summary>
  ''' Only Remove checks this flag. RemoveAll and RemoveRange dispose removed items regardless, and
  ''' RemoveAt and Clear never dispose.
  ''' </summary>
  Public Property DisposeOnRemove() As Boolean = True

  Public Event CollectionChanged As NotifyCollectionChangedEventHandler Implements INotifyCollectionChanged.CollectionChanged

  ''' <summary>
  ''' Captured by the field initializer on the thread that constructs the manager; it is Nothing
  ''' when that thread has no synchronization context.
  ''' </summary>
  Friend Context As SynchronizationContext = SynchronizationContext.Current
  ''' <summary>
  ''' Silences OnCollectionChanged and the Raise methods, except RaisePreDeleted. OnLoad clears it
  ''' again.
  ''' </summary>
  Public Property SuspendNotifications() As Boolean = False


#End Region

#Region "Events"

  Public Shared Event Added As ManagedObjectEventHandler(Of TEntity)
  Public Shared Event Modified As ManagedObjectEventHandler(Of TEntity)
  Public Shared Event Deleted As ManagedObjectEventHandler(Of TEntity)
  Public Shared Event PreDeleted As ManagedObjectEventHandler(Of TEntity)

  ''' <summary>
  ''' Keeping these delegates in fields lets other code attach and later detach the same delegate
  ''' instances on the shared Modified and Deleted events.
  ''' </summary>
  Friend ItemModifiedEventHandler As ManagedObjectEventHandler(Of TEntity) = AddressOf ItemModifiedHandler
  Friend ItemDeletedEventHandler As ManagedObjectEventHandler(Of TEntity) = AddressOf ItemDeletedHandler
#End Region

#Region "Hash Management"

  ''' <summary>
  ''' Matches on Identity only, so a different instance that carries the same Identity also counts
  ''' as contained.
  ''' </summary>
  Public Overloads Function Contains(ByVal itm As TEntity) As Boolean
    Return Me.hash.ContainsKey(itm.Identity)
  End Function
  Public Overloads Function ContainsKey(ByVal identifier As Int32) As Boolean
    Return Me.hash.ContainsKey(identifier)
  End Function
  ''' <summary>
  ''' A dictionary lookup rather than a list scan. It returns Nothing for an unknown identifier.
  ''' </summary>
  Public Overloads Function FirstOrDefault(ByVal identifier As Int32) As TEntity
    If hash.ContainsKey(identifier) Then
      Return hash(identifier)
    Else
      Return Nothing
    End If
  End Function

  Private Sub InsertHashItem(ByVal itm As TEntity)

    If hash.ContainsKey(itm.Identity) Then
      hash(itm.Identity) = itm
    Else
      hash.Add(itm.Identity, itm)
    End If

  End Sub

  ''' <summary>
  ''' Drops whatever entry is stored under the identity, even if that entry is a different instance
  ''' than itm.
  ''' </summary>
  Private Sub RemoveHashItem(ByVal itm As TEntity)

    If hash.ContainsKey(itm.Identity) Then
      hash.Remove(itm.Identity)
    End If

  End Sub


#End Region


#Region "List Overrides"
  Default Public Overloads Property Item(ByVal index As Integer) As TEntity
    Get
      Return MyBase.Item(index)
    End Get
    Set(ByVal value As TEntity)
      ' The prior item is unhashed before the new one is hashed, so when both share an Identity
      ' the entry ends up pointing at value.
      Dim prior As TEntity = MyBase.Item(index)
      MyBase.Item(index) = value

      Me.RemoveHashItem(prior)
      Me.InsertHashItem(value)

      If value.ManagerGuid <> Me.Guid Then
        value.ManagerGuid = Me.Guid
      End If
      OnCollectionChanged(New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Replace, value, prior, index))
    End Set
  End Property

  Public Overridable Overloads Sub AddRange(ByVal collection As IEnumerable(Of TEntity))
    ' Double-checked: the cheap flag test skips the lock once the manager is registered, and the
    ' test inside the lock stops two threads from both adding it.
    If Not Me.IsRegistered Then
      SyncLock refLock
        If Not Me.IsRegistered AndAlso Not ManagerReferences.ContainsKey(Me.Guid) Then
          Me.IsRegistered = True
          ManagerReferences.Add(Me.Guid, New WeakReference(Me))
        End If
      End SyncLock
    End If

    ' The collection is enumerated here, again by MyBase.AddRange and again by ToList, so it must
    ' yield the same items each time.
    For Each itm As TEntity In collection
      itm.ManagerGuid = Me.Guid
      Me.InsertHashItem(itm)
    Next

    MyBase.AddRange(collection)

    OnCollectionChanged(New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, collection.ToList()))

  End Sub
  Public Overridable Overloads Sub Add(ByVal item As TEntity)
    If Not Me.IsRegistered Then
      SyncLock refLock
        If Not Me.IsRegistered AndAlso Not ManagerReferences.ContainsKey(Me.Guid) Then
          Me.IsRegistered = True
          ManagerReferences.Add(Me.Guid, New WeakReference(Me))
        End If
      End SyncLock
    End If

    item.ManagerGuid = Me.Guid
    Me.InsertHashItem(item)


    MyBase.Add(item)

    OnCollectionChanged(New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, item))

  End Sub

  ''' <summary>
  ''' Stamps and hashes the item but does not register the manager in the shared table; only Add and
  ''' AddRange do that.
  ''' </summary>
  Public Overloads Sub Insert(ByVal index As Integer, ByVal item As TEntity)
    item.ManagerGuid = Me.Guid
    Me.InsertHashItem(item)

    MyBase.Insert(index, item)

    OnCollectionChanged(New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, item, index))
  End Sub
  Public Overloads Sub InsertRange(ByVal index As Integer, ByVal collection As IEnumerable(Of TEntity))
    For Each itm As TEntity In collection
      itm.ManagerGuid = Me.Guid
      Me.InsertHashItem(itm)
    Next
    MyBase.InsertRange(index, collection)

    OnCollectionChanged(New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, collection.ToList(), index))

  End Sub

  Public Overridable Overloads Sub Remove(ByVal item As TEntity)

    ' If the item is not in the list, the method returns before touching the hash, raising an
    ' event or disposing.
    If Not MyBase.Remove(item) Then Return
    Me.RemoveHashItem(item)
    ' An index of -1 is passed because the item's position is not known once the base Remove has
    ' run.
    OnCollectionChanged(New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Remove, item, -1))

    If Me.DisposeOnRemove AndAlso Not item.disposedValue Then
      ' The item's event handlers are detached through cEventHelper before Dispose, so subscribers
      ' stop receiving from a disposed item.
      cEventHelper.RemoveAllEventHandlers(item)
      item.Dispose()
    End If

  End Sub
  Public Overloads Function RemoveAll(ByVal match As Predicate(Of TEntity)) As Int32

    ' The list is snapshotted first, because the removed items are found afterwards as the
    ' snapshot minus what remains.
    Dim hlist As New List(Of TEntity)(Me)

    MyBase.RemoveAll(match)

    OnCollectionChanged(New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Remove, hlist.Except(Me).ToList()))

    For Each itm As TEntity In hlist.Except(Me).ToList
      RemoveHashItem(itm)
      itm.Dispose()
    Next

    ' Counts come from before and after the removal. With 5 items of which 2 match, it returns 5 -
    ' 3 = 2.
    Return hlist.Count - Me.Count

  End Function
  Public Overloads Sub RemoveAt(ByVal index As Integer)
    Dim itm As TEntity = MyBase.Item(index)
    Me.RemoveHashItem(itm)

    MyBase.RemoveAt(index)

    OnCollectionChanged(New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Remove, itm, index))

  End Sub
  Public Overloads Sub RemoveRange(ByVal index As Integer, ByVal count As Integer)
    Dim hlist As New List(Of TEntity)
    ' For index 2 and count 3 this collects items 2, 3 and 4. When count is 0 the loop runs from 2
    ' to 1, so nothing is collected.
    For i As Integer = index To index + (count - 1)
      hlist.Add(MyBase.Item(i))
    Next
    MyBase.RemoveRange(index, count)
    OnCollectionChanged(New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Remove, hlist))

    For Each itm As TEntity In hlist
      Me.RemoveHashItem(itm)
      itm.Dispose()
    Next

  End Sub

  ''' <summary>
  ''' Removed items are neither disposed nor unstamped, and listeners get a single Reset instead of
  ''' per-item events.
  ''' </summary>
  Public Overloads Sub Clear()

    Me.hash.Clear()

    MyBase.Clear()

    OnCollectionChanged(New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset))
  End Sub

#End Region

#Region "Shared Accessors"

#Region "GetManager Shared Functions"
  ''' <summary>
  ''' Always returns True; failures surface as ManagedItemOrphanedException from GetManager or as
  ''' exceptions from the manager's Save.
  ''' </summary>
  Public Shared Function SaveItem(ByVal itm As TEntity) As Boolean
    GetManager(itm).Save(itm)
    Return True
  End Function

  Public Shared Function RefreshData(ByVal itm As TEntity) As Boolean

    GetManager(itm).RefreshItem(itm)
    Return True
  End Function

  Public Shared Function DeleteItem(ByVal itm As TEntity) As Boolean

    GetManager(itm).Delete(itm)
    Return True

  End Function
  ''' <summary>
  ''' Throws when the item's ManagerGuid has no entry, when the weak reference has died or its
  ''' target is Nothing, or when the manager has been disposed. Any of these means the item has no
  ''' live owner.
  ''' </summary>
  Private Shared Function GetManager(ByVal itm As TEntity) As ManagerBase(Of TEntity)
    Dim managerRef As WeakReference = Nothing
    SyncLock refLock

      If ManagerReferences.ContainsKey(itm.ManagerGuid) Then
        managerRef = ManagerReferences(itm.ManagerGuid)
      End If

      If managerRef Is Nothing OrElse Not managerRef.IsAlive Then
        Throw New ManagedItemOrphanedException(itm)
      Else
        Dim mdtm As ManagerBase(Of TEntity) = CType(managerRef.Target, ManagerBase(Of TEntity))
        If mdtm Is Nothing OrElse mdtm.disposedValue Then
          Throw New ManagedItemOrphanedException(itm)
        Else
          Return mdtm
        End If
      End If
    End SyncLock

  End Function
#End Region

#End Region


#Region "Storage Handlers"

  Friend Sub AddBaseHandlers()

  End Sub
  Private Sub ItemModifiedHandler(ByVal arg As ManagedObjectEventArgs(Of TEntity))
    ' Only changes of Major severity are handled. The predicate matches the
    ' same record identity held in a different instance, so the copy that raised the event is
    ' never refreshed or removed by its own change.
    If arg.Severity >= SeverityLevel.Major Then
      ' This uses LINQ's FirstOrDefault, a linear scan of the list, because the lambda does not
      ' match the Int32 overload that reads the hash.
      Dim itm As TEntity = Me.FirstOrDefault(Function(x) (x.Identity = arg.Identity AndAlso x.ItemGuid <> arg.ItemGuid))

      If itm IsNot Nothing Then
        PostOrSendCallbackForMod(itm)
      End If
    End If

  End Sub
  Private Sub PostOrSendCallbackForMod(ByVal itm As TEntity)

    Me.RefreshItem(itm)
    ' Raised directly rather than through OnCollectionChanged, so this Reset is sent even while
    ' SuspendNotifications is set.
    RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset))


  End Sub
  Private Sub ItemDeletedHandler(ByVal arg As ManagedObjectEventArgs(Of TEntity))
    ' Uses the same Major-severity rule and other-instance match as the modified handler.
    If arg.Severity >= SeverityLevel.Major Then
      Dim itm As TEntity = Me.FirstOrDefault(Function(x) (x.Identity = arg.Identity AndAlso x.ItemGuid <> arg.ItemGuid))
      If itm IsNot Nothing Then
        PostOrSendCallbackForDelete(itm)
      End If
    End If

  End Sub
  Private Sub PostOrSendCallbackForDelete(ByVal itm As TEntity)
    ' Goes through Remove, so the local copy is unhashed, announced and, when DisposeOnRemove is
    ' set, disposed.
    Me.Remove(itm)


  End Sub


#End Region


#Region "NotifyCollectionChanged"

  Protected Sub OnCollectionChanged(ByVal args As NotifyCollectionChangedEventArgs)
    If Not Me.SuspendNotifications Then
      RaiseEvent CollectionChanged(Me, args)
    End If
  End Sub

  ''' <summary>
  ''' Intended after a bulk load with notifications suspended: it turns them back on and sends a
  ''' single Reset so listeners reread the whole list.
  ''' </summary>
  Protected Sub OnLoad()
    Me.SuspendNotifications = False
    RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset))
  End Sub

#End Region

#Region "Event Management"

  Friend Sub RaiseAdded(ByVal item As TEntity)
    If Not Me.SuspendNotifications Then
      ' These events are shared, so every subscriber for this entity type hears them from all
      ' managers. The ManagerGuid tells receivers which manager raised the event.
      RaiseEvent Added(New ManagedObjectEventArgs(Of TEntity)(item, item.EventSource, SeverityLevel.Major) With {.ManagerGuid = Me.Guid})
    End If
  End Sub
  Friend Sub RaiseModified(ByVal item As TEntity)
    If Not Me.SuspendNotifications Then
      ' Severity is taken from the item's ChangeSeverity, and only Major or higher causes other
      ' managers' handlers to refresh their copies.
      RaiseEvent Modified(New ManagedObjectEventArgs(Of TEntity)(item, item.EventSource, item.ChangeSeverity) With {.ManagerGuid = Me.Guid})
    End If
  End Sub

  Friend Sub RaiseModified(ByVal item As TEntity, ByVal severity As SeverityLevel)
    If Not Me.SuspendNotifications Then
      RaiseEvent Modified(New ManagedObjectEventArgs(Of TEntity)(item, item.EventSource, severity) With {.ManagerGuid = Me.Guid})
    End If
  End Sub
  Friend Sub RaiseDeleted(ByVal item As TEntity)
    If Not Me.SuspendNotifications Then
      RaiseEvent Deleted(New ManagedObjectEventArgs(Of TEntity)(item, item.EventSource, SeverityLevel.Major) With {.ManagerGuid = Me.Guid})
    End If
  End Sub

  Friend Sub RaisePreDeleted(ByVal item As TEntity)
    ' Unlike the other Raise methods, this one ignores SuspendNotifications.
    RaiseEvent PreDeleted(New ManagedObjectEventArgs(Of TEntity)(item, item.EventSource, SeverityLevel.Major) With {.ManagerGuid = Me.Guid})
  End Sub


#End Region


#Region " IDisposable Support "
  Private disposedValue As Boolean ' To detect redundant calls

  ' IDisposable
  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    ' Disposing removes this manager's entry from the shared table under the same lock GetManager
    ' uses. From then on, GetManager throws for items stamped with this Guid.
    If Not Me.disposedValue Then
      If disposing Then
        If Me.IsRegistered Then
          SyncLock refLock
            If Me.IsRegistered AndAlso ManagerReferences.ContainsKey(Me.Guid) Then
              Dim weakRef As WeakReference = ManagerReferences(Me.Guid)
              ManagerReferences.Remove(Me.Guid)
            End If
          End SyncLock
        End If
      End If
    End If


    ' The flag is set even when disposing is False, and GetManager checks it to reject a manager
    ' that is still reachable but disposed.
    Me.disposedValue = True
  End Sub

  ' This code added by Visual Basic to correctly implement the disposable pattern.
  Public Sub Dispose() Implements IDisposable.Dispose
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub
#End Region

End Class
#End Region
