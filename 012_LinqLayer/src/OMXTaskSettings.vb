' Holds a user's task sync settings: an on switch, a folder, project assignment ids, a date
' window, nullable flags for which task kinds and operations to sync, and a sync watermark. All
' members are plain accessors with no validation. The constructor makes the folder and watermark
' empty strings, the assignment list empty, and both dates Utility.NullDate, so a new instance has
' no null strings or list. Unlike the calendar settings, this watermark is stored as given,
' without encryption.
Imports Newtonsoft.Json

Public Class OMXTaskSettings

#Region "Task Exchange sync helper properties"

    Private _TaskSyncEnabled As Boolean
    Public Property TaskSyncEnabled() As Boolean
        Get
            Return _TaskSyncEnabled
        End Get
        Set(ByVal value As Boolean)
            _TaskSyncEnabled = value
        End Set
    End Property

    Private _TaskFolder As String
    Public Property TaskFolder() As String
        Get
            Return _TaskFolder
        End Get
        Set(ByVal value As String)
            _TaskFolder = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as an empty list from the constructor, but the setter may still replace it with
    ''' Nothing.
    ''' </summary>
    Private _ProjectAssignmentsToSync As List(Of Integer)
    Public Property ProjectAssignmentsToSync() As List(Of Integer)
        Get
            Return _ProjectAssignmentsToSync
        End Get
        Set(ByVal value As List(Of Integer))
            _ProjectAssignmentsToSync = value
        End Set
    End Property

    Private _SyncTasksFromDate As Date
    Public Property SyncTasksFromDate() As Date
        Get
            Return _SyncTasksFromDate
        End Get
        Set(ByVal value As Date)
            _SyncTasksFromDate = value
        End Set
    End Property

    Private _TaskLastSyncDate As Date
    Public Property TaskLastSyncDate() As Date
        Get
            Return _TaskLastSyncDate
        End Get
        Set(ByVal value As Date)
            _TaskLastSyncDate = value
        End Set
    End Property

    ''' <summary>
    ''' Nullable, like every flag below it. Nothing stays distinct from False, so the caller decides
    ''' how an unset option behaves.
    ''' </summary>
    Private _SyncCompletedTasks As Boolean?
    Public Property SyncCompletedTasks() As Boolean?
        Get
            Return _SyncCompletedTasks
        End Get
        Set(ByVal value As Boolean?)
            _SyncCompletedTasks = value
        End Set
    End Property

    Private _SyncCallsForTasks As Boolean?
    Public Property SyncCallsForTasks() As Boolean?
        Get
            Return _SyncCallsForTasks
        End Get
        Set(ByVal value As Boolean?)
            _SyncCallsForTasks = value
        End Set
    End Property

    Private _SyncToDosForTasks As Boolean?
    Public Property SyncToDosForTasks() As Boolean?
        Get
            Return _SyncToDosForTasks
        End Get
        Set(ByVal value As Boolean?)
            _SyncToDosForTasks = value
        End Set
    End Property

    Private _SyncAssignmentsForTasks As Boolean?
    Public Property SyncAssignmentsForTasks() As Boolean?
        Get
            Return _SyncAssignmentsForTasks
        End Get
        Set(ByVal value As Boolean?)
            _SyncAssignmentsForTasks = value
        End Set
    End Property

    ''' <summary>
    ''' A third state beyond True and False means a reader cannot treat this as a plain Boolean
    ''' without choosing a value for Nothing.
    ''' </summary>
    Private _UseUnicodeCheckboxes As Boolean?
    Public Property UseUnicodeCheckboxes() As Boolean?
        Get
            Return _UseUnicodeCheckboxes
        End Get
        Set(ByVal value As Boolean?)
            _UseUnicodeCheckboxes = value
        End Set
    End Property

    Private _AddTasks As Boolean?
    Public Property AddTasks() As Boolean?
        Get
            Return _AddTasks
        End Get
        Set(ByVal value As Boolean?)
            _AddTasks = value
        End Set
    End Property

    Private _UpdateTasks As Boolean?
    Public Property UpdateTasks() As Boolean?
        Get
            Return _UpdateTasks
        End Get
        Set(ByVal value As Boolean?)
            _UpdateTasks = value
        End Set
    End Property

    Private _DeleteTasks As Boolean?
    Public Property DeleteTasks() As Boolean?
        Get
            Return _DeleteTasks
        End Get
        Set(ByVal value As Boolean?)
            _DeleteTasks = value
        End Set
    End Property

    ''' <summary>
    ''' Kept in plain text and set to an empty string by the constructor, whereas the calendar
    ''' watermark setter turns an empty value into Nothing and encrypts the rest.
    ''' </summary>
    Private _TaskSyncWatermark As String
    Public Property TaskSyncWatermark() As String
        Get
            Return _TaskSyncWatermark
        End Get
        Set(ByVal value As String)
            _TaskSyncWatermark = value
        End Set
    End Property

    ''' <summary>
    ''' The dates start at Utility.NullDate instead of the Date default. The nullable flags stay
    ''' Nothing until they are set.
    ''' </summary>
    Public Sub New()
        TaskFolder = String.Empty
        ProjectAssignmentsToSync = New List(Of Integer)
        TaskSyncWatermark = String.Empty
        SyncTasksFromDate = Utility.NullDate
        TaskLastSyncDate = Utility.NullDate
    End Sub

#End Region
End Class
