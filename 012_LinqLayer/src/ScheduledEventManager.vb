' Merges calls, to-dos and notes into one list of calendar events, drawing each kind from its own
' manager object held in a field. Every Load overload clears the list, then creates or reloads the
' three managers with the same filter. DoLoad then builds the list from them in a fixed order and
' raises ListRefreshed. AddNew, Delete, Save and RefreshItem pick the matching manager by the
' item's exact runtime type. They reject Schedule items, and the Added, Saved and Deleted notices
' go out through shared events.
Imports System.Windows
Partial Public Class ScheduledEventManager
    Inherits List(Of ICalendarEvent)
    Implements IDisposable

    Private callWH, todoWH, noteWH As New Object
    ''' <summary>
    ''' The three managers are created on the first Load and reused by later Loads. Every
    ''' constructor runs a Load, so DoLoad, Dispose and the per-type methods can use them without a
    ''' null check.
    ''' </summary>
    Private callsController As CallsManager
    Private todosController As ToDoManager
    Private notesController As NoteManager
    Public Delegate Sub CalendarEventEventHandler(ByVal item As ICalendarEvent)
    ''' <summary>
    ''' Per-instance event. Its Items are the whole list after DoLoad, a single item after AddNew or
    ''' Delete, or one manager's full set after the per-kind reloads.
    ''' </summary>
    Public Event ListRefreshed(ByVal sender As ScheduledEventManager, ByVal e As CalendarEventRefreshArgs)
    ''' <summary>
    ''' These events are Shared, so a handler attached once on the class hears Added, Saved and
    ''' Deleted from every instance.
    ''' </summary>
    Public Shared Event Added As CalendarEventEventHandler
    Public Shared Event Saved As CalendarEventEventHandler
    Public Shared Event Deleted As CalendarEventEventHandler
    Public Shared Event Completed As CalendarEventEventHandler

    ''' <summary>
    ''' Carries whichever items a refresh touched, so handlers can redraw only those.
    ''' </summary>
    Public Class CalendarEventRefreshArgs
        Property Items As IEnumerable(Of ICalendarEvent)
        Public Sub New(ByVal _items As IEnumerable(Of ICalendarEvent))
            Items = _items
        End Sub

    End Class

    ''' <summary>
    ''' Each constructor hands its arguments to the matching Load. The ListRefreshed raised during
    ''' construction reaches no handler, because none can be attached before New returns.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Load()
    End Sub
    Public Sub New(ByVal EmployeeID As Integer)
        MyBase.New()
        Load(EmployeeID)
    End Sub
    Public Sub New(ByVal Id As Integer, ByVal idType As ScheduleManager.ID_Type)
        MyBase.New()
        Load(Id, idType)
    End Sub
    Public Sub New(ByVal EmployeeID As Integer, ByVal StartDate As Date, ByVal EndDate As Date)
        MyBase.New()
        Load(EmployeeID, StartDate, EndDate)
    End Sub
    Public Sub New(ByVal EmployeeIDs As List(Of Integer), ByVal StartDate As Date, ByVal EndDate As Date)
        MyBase.New()
        Load(EmployeeIDs, StartDate, EndDate)
    End Sub

    ''' <summary>
    ''' Loads without a filter. Calls and notes get Load_Type.LoadAll, and the to-do manager gets
    ''' True.
    ''' </summary>
    Public Sub Load()
        Me.Clear()
        If callsController Is Nothing Then
            callsController = New CallsManager(Load_Type.LoadAll)
        Else
            callsController.Load(Load_Type.LoadAll)
        End If
        If todosController Is Nothing Then
            todosController = New ToDoManager(True)
        Else
            todosController.Load(True)
        End If
        If notesController Is Nothing Then
            notesController = New NoteManager(Load_Type.LoadAll)
        Else
            notesController.Load(Load_Type.LoadAll)
        End If
        DoLoad()
    End Sub

    ''' <summary>
    ''' Filters all three kinds by one employee. Only the note manager takes the extra True
    ''' argument.
    ''' </summary>
    Public Sub Load(ByVal EmployeeID As Integer)
        Me.Clear()
        If callsController Is Nothing Then
            callsController = New CallsManager(EmployeeID, CallsManager.ID_Type.EmployeeID)
        Else
            callsController.Load(EmployeeID, CallsManager.ID_Type.EmployeeID)
        End If
        If todosController Is Nothing Then
            todosController = New ToDoManager(EmployeeID, ToDoManager.ID_Type.EmployeeID)
        Else
            todosController.Load(EmployeeID, ToDoManager.ID_Type.EmployeeID)
        End If
        If notesController Is Nothing Then
            notesController = New NoteManager(EmployeeID, NoteManager.ID_Type.EmployeeID, True)
        Else
            notesController.Load(EmployeeID, NoteManager.ID_Type.EmployeeID, True)
        End If
        DoLoad()
    End Sub

    Public Sub Load(ByVal Id As Integer, ByVal idType As ScheduleManager.ID_Type)
        Me.Clear()
        Dim callIdType As CallsManager.ID_Type
        Dim toDoIdType As ToDoManager.ID_Type
        Dim noteIdType As NoteManager.ID_Type
        Select Case idType
            Case ScheduleManager.ID_Type.ContactID
                callIdType = CallsManager.ID_Type.ContactID
                toDoIdType = ToDoManager.ID_Type.ContactID
                noteIdType = NoteManager.ID_Type.ContactID
            Case ScheduleManager.ID_Type.EmployeeID
                callIdType = CallsManager.ID_Type.EmployeeID
                toDoIdType = ToDoManager.ID_Type.EmployeeID
                noteIdType = NoteManager.ID_Type.EmployeeID
            Case ScheduleManager.ID_Type.ScheduleID
                callIdType = CallsManager.ID_Type.CallID
                toDoIdType = ToDoManager.ID_Type.ToDoID
                noteIdType = NoteManager.ID_Type.NoteID
        End Select
        If callsController Is Nothing Then
            callsController = New CallsManager(Id, callIdType)
        Else
            callsController.Load(Id, callIdType)
        End If
        If todosController Is Nothing Then
            todosController = New ToDoManager(Id, toDoIdType)
        Else
            todosController.Load(Id, toDoIdType)
        End If
        If notesController Is Nothing Then
            notesController = New NoteManager(Id, noteIdType, True)
        Else
            notesController.Load(Id, noteIdType, True)
        End If
        DoLoad()
    End Sub
    ''' <summary>
    ''' Filters all three kinds by one employee and a date range. StartDate and EndDate are passed
    ''' on unchanged.
    ''' </summary>
    Public Sub Load(ByVal EmployeeID As Integer, ByVal StartDate As Date, ByVal EndDate As Date)
        Me.Clear()
        If callsController Is Nothing Then
            callsController = New CallsManager(EmployeeID, StartDate, EndDate)
        Else
            callsController.Load(EmployeeID, StartDate, EndDate)
        End If
        If todosController Is Nothing Then
            todosController = New ToDoManager(EmployeeID, StartDate, EndDate)
        Else
            todosController.Load(EmployeeID, StartDate, EndDate)
        End If
        If notesController Is Nothing Then
            notesController = New NoteManager(EmployeeID, StartDate, EndDate)
        Else
            notesController.Load(EmployeeID, StartDate, EndDate)
        End If
        DoLoad()
    End Sub

    ''' <summary>
    ''' Same as the single-employee range load, but each manager receives the whole list of employee
    ''' ids.
    ''' </summary>
    Public Sub Load(ByVal EmployeeIDs As List(Of Integer), ByVal StartDate As Date, ByVal EndDate As Date)
        Me.Clear()
        If callsController Is Nothing Then
            callsController = New CallsManager(EmployeeIDs, StartDate, EndDate)
        Else
            callsController.Load(EmployeeIDs, StartDate, EndDate)
        End If
        If todosController Is Nothing Then
            todosController = New ToDoManager(EmployeeIDs, StartDate, EndDate)
        Else
            todosController.Load(EmployeeIDs, StartDate, EndDate)
        End If
        If notesController Is Nothing Then
            notesController = New NoteManager(EmployeeIDs, StartDate, EndDate)
        Else
            notesController.Load(EmployeeIDs, StartDate, EndDate)
        End If
        DoLoad()
    End Sub

    ''' <summary>
    ''' Forwards the flag to every existing manager. It does not touch or refresh this list, so
    ''' callers must redraw themselves.
    ''' </summary>
    Public Sub SetShowInitials(ByVal show As Boolean)
        If callsController IsNot Nothing Then
            callsController.SetShowInitials(show)
        End If
        If todosController IsNot Nothing Then
            todosController.SetShowInitials(show)
        End If
        If notesController IsNot Nothing Then
            notesController.SetShowInitials(show)
        End If
    End Sub

    Public Function AddNew(Of T As ICalendarEvent)() As ICalendarEvent
        Dim itm As ICalendarEvent = Nothing
        Select Case GetType(T)
            Case GetType(ToDo)
                itm = todosController.AddNew()
                MyBase.Add(itm)
            Case GetType(Note)
                itm = notesController.AddNew()
                MyBase.Add(itm)
            Case GetType(Calls)
                itm = callsController.AddNew()
                MyBase.Add(itm)
            Case GetType(Schedule)
                ' Thrown before ListRefreshed, so no refresh is raised for the rejected Schedule
                ' type.
                Throw New InvalidOperationException("You must use LinqLayer.ScheduleManager to add a new appointment!")
        End Select
        RaiseEvent ListRefreshed(Me, New CalendarEventRefreshArgs(New List(Of ICalendarEvent) From {itm}))
        Return itm
    End Function

    ''' <summary>
    ''' Removal from this list happens before the type check. A Schedule item is therefore already
    ''' gone from the list when the exception is thrown. For the other kinds, Deleted fires before
    ''' the manager's Delete runs.
    ''' </summary>
    Public Sub Delete(ByVal itm As ICalendarEvent)
        MyBase.Remove(itm)
        Select Case itm.GetType
            Case GetType(Calls)
                RaiseEvent Deleted(itm)
                callsController.Delete(CType(itm, Calls))
            Case GetType(ToDo)
                RaiseEvent Deleted(itm)
                todosController.Delete(CType(itm, ToDo))
            Case GetType(Note)
                RaiseEvent Deleted(itm)
                notesController.Delete(CType(itm, Note))
            Case GetType(Schedule)
                Throw New InvalidOperationException("You must use LinqLayer.ScheduleManager to delete an appointment!")
        End Select
        RaiseEvent ListRefreshed(Me, New CalendarEventRefreshArgs(New List(Of ICalendarEvent) From {itm}))
    End Sub

    ''' <summary>
    ''' Works only through TryRefresh; the list itself is not rebuilt and ListRefreshed is not
    ''' raised.
    ''' </summary>
    Public Sub RefreshItem(ByVal itm As ICalendarEvent)
        TryRefresh(itm)
    End Sub

    ''' <summary>
    ''' Walks each manager's own items rather than this list and saves only those whose HasChanged
    ''' is true. Items DoLoad pruned for ShowOnCalendar are no longer in the managers and are
    ''' skipped.
    ''' </summary>
    Public Overloads Sub Save()
        If callsController IsNot Nothing Then
            callsController.ForEach(Sub(c As Calls)
                                        If c.HasChanged Then
                                            Save(c)
                                        End If
                                    End Sub)
        End If
        If todosController IsNot Nothing Then
            todosController.ForEach(Sub(t As ToDo)
                                        If t.HasChanged Then
                                            Save(t)
                                        End If
                                    End Sub)
        End If
        If notesController IsNot Nothing Then
            notesController.ForEach(Sub(n As Note)
                                        If n.HasChanged Then
                                            Save(n)
                                        End If
                                    End Sub)
        End If
    End Sub

    ''' <summary>
    ''' Which event fires depends on IsNew as read after the manager's Save returns. Types other
    ''' than the four cases fall through silently and raise nothing.
    ''' </summary>
    Public Overloads Sub Save(ByVal itm As ICalendarEvent)
        Select Case itm.GetType
            Case GetType(Calls)
                callsController.Save(CType(itm, Calls))
                If CType(itm, Calls).IsNew Then
                    RaiseEvent Added(itm)
                Else
                    RaiseEvent Saved(itm)
                End If
            Case GetType(ToDo)
                todosController.Save(CType(itm, ToDo))
                If CType(itm, ToDo).IsNew Then
                    RaiseEvent Added(itm)
                Else
                    RaiseEvent Saved(itm)
                End If
            Case GetType(Note)
                notesController.Save(CType(itm, Note))
                If CType(itm, Note).IsNew Then
                    RaiseEvent Added(itm)
                Else
                    RaiseEvent Saved(itm)
                End If
            Case GetType(Schedule)
                Throw New InvalidOperationException("You must use LinqLayer.ScheduleManager to save an appointment!")
        End Select
    End Sub

    ''' <summary>
    ''' Replaces only the calls in this list and leaves the to-dos and notes in place. Because the
    ''' calls are appended at the end, the list order changes from calls, to-dos, notes to to-dos,
    ''' notes, calls, for example.
    ''' </summary>
    Private Sub DoLoadCalls()
        MyBase.RemoveAll(Function(x As ICalendarEvent) x.GetType() Is GetType(Calls))
        For Each itm As Calls In callsController.Where(Function(x) x.ShowOnCalendar)
            MyBase.Add(itm)
        Next
        RaiseEvent ListRefreshed(Me, New CalendarEventRefreshArgs(callsController))
    End Sub

    ''' <summary>
    ''' Same replacement as DoLoadCalls, applied to to-dos. The event carries the whole to-do
    ''' manager rather than only the items shown.
    ''' </summary>
    Private Sub DoLoadToDos()
        MyBase.RemoveAll(Function(x As ICalendarEvent) x.GetType() Is GetType(ToDo))
        For Each itm As ToDo In todosController.Where(Function(x) x.ShowOnCalendar)
            MyBase.Add(itm)
        Next
        RaiseEvent ListRefreshed(Me, New CalendarEventRefreshArgs(todosController))
    End Sub

    ''' <summary>
    ''' Same replacement as DoLoadCalls, applied to notes.
    ''' </summary>
    Private Sub DoLoadNotes()
        MyBase.RemoveAll(Function(x As ICalendarEvent) x.GetType() Is GetType(Note))
        For Each itm As Note In notesController.Where(Function(x) x.ShowOnCalendar)
            MyBase.Add(itm)
        Next
        RaiseEvent ListRefreshed(Me, New CalendarEventRefreshArgs(notesController))
    End Sub
    ''' <summary>
    ''' Rebuilds the list in the order calls, then to-dos, then notes. It first removes every item
    ''' with ShowOnCalendar false from the managers themselves, so those items also drop out of
    ''' Save() and TryRefresh lookups until the next Load. ListRefreshed then passes this live list,
    ''' not a copy.
    ''' </summary>
    Private Sub DoLoad()
        Me.Clear()
        callsController.RemoveAll(Function(x) Not x.ShowOnCalendar)
        todosController.RemoveAll(Function(x) Not x.ShowOnCalendar)
        notesController.RemoveAll(Function(x) Not x.ShowOnCalendar)
        For Each itm As Calls In callsController.Where(Function(x) x.ShowOnCalendar)
            MyBase.Add(itm)
        Next
        For Each itm As ToDo In todosController.Where(Function(x) x.ShowOnCalendar)
            MyBase.Add(itm)
        Next
        For Each itm As Note In notesController.Where(Function(x) x.ShowOnCalendar)
            MyBase.Add(itm)
        Next
        RaiseEvent ListRefreshed(Me, New CalendarEventRefreshArgs(Me))
    End Sub

    ''' <summary>
    ''' Uses the passed item only for its type and Identity. The manager looks up its own instance
    ''' by Identity and refreshes that one. Schedule or unknown types are ignored.
    ''' </summary>
    Private Sub TryRefresh(ByVal itm As ICalendarEvent)
        Select Case itm.GetType()
            Case GetType(Calls)
                callsController.RefreshItem(callsController.Get(itm.Identity))
            Case GetType(ToDo)
                todosController.RefreshItem(todosController.Get(itm.Identity))
            Case GetType(Note)
                notesController.RefreshItem(notesController.Get(itm.Identity))
        End Select
    End Sub

    ''' <summary>
    ''' Hands out the manager field itself, so loads or edits made through the result act on the
    ''' same manager this list is built from.
    ''' </summary>
    Public Shared Narrowing Operator CType(ByVal itm As ScheduledEventManager) As CallsManager
        Return itm.callsController
    End Operator

    Public Shared Narrowing Operator CType(ByVal itm As ScheduledEventManager) As ToDoManager
        Return itm.todosController
    End Operator

    Public Shared Narrowing Operator CType(ByVal itm As ScheduledEventManager) As NoteManager
        Return itm.notesController
    End Operator

#Region "IDisposable Support"
    ''' <summary>
    ''' Set once disposal has run, so repeated Dispose calls skip the cleanup.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Clears the list before disposing the managers, so no entry outlives the manager it came
        ' from. The to-do manager is disposed first, then calls, then notes.
        If Not Me.disposedValue Then
            If disposing Then
                Me.Clear()
                todosController.Dispose()
                callsController.Dispose()
                notesController.Dispose()
            End If
        End If
        ' Set even when disposing is False, so a later Dispose(True) would no longer release the
        ' managers.
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        ' No finalizer appears in this class, so the call only stops a derived finalizer from
        ' running again after explicit disposal.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
