' Base class for data objects managed by a manager. It gives each object a fixed ItemGuid, the
' Guid of its owning manager, a change flag paired with a severity level, and a Disposed event.
' Subclasses supply Identity, DataSource and the Dispose(Boolean) cleanup, and Dispose() calls
' that cleanup last.
Option Strict On
Option Explicit On


Public MustInherit Class ManagedDTO
    Implements IDisposable

    Public Delegate Sub DisposedHandler(ByVal itm As ManagedDTO)

    Public Event Disposed As DisposedHandler

    Protected Sub New()

    End Sub

    ''' <summary>
    ''' Only code in this assembly or in subclasses can set the owning manager.
    ''' </summary>
    Public Property ManagerGuid() As Guid
        Get
            Return _mgrGuid
        End Get
        Protected Friend Set(ByVal value As Guid)
            _mgrGuid = value
        End Set
    End Property
    Public Property ChangeSeverity() As SeverityLevel
        Get
            Return _sev
        End Get
        Set(ByVal value As SeverityLevel)
            _sev = value
        End Set
    End Property
    ''' <summary>
    ''' Setting True raises a None severity to Minor and keeps any higher level; setting False
    ''' always resets severity to None. Setting ChangeSeverity directly does not touch this flag.
    ''' </summary>
    Public Property HasChanged() As Boolean
        Get
            Return _hasChanged
        End Get
        Set(ByVal value As Boolean)
            _hasChanged = value
            If value = True Then
                If Me.ChangeSeverity = SeverityLevel.None Then
                    Me.ChangeSeverity = SeverityLevel.Minor
                End If
            ElseIf value = False Then
                Me.ChangeSeverity = SeverityLevel.None
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set once when the object is created, so ItemGuid stays stable whatever Identity is.
    ''' </summary>
    Private _guid As Guid = Guid.NewGuid()
    Private _hasChanged As Boolean = False
    Private _mgrGuid As Guid
    Private _sev As SeverityLevel

    Public ReadOnly Property ItemGuid() As Guid
        Get
            Return _guid
        End Get
    End Property

    Public MustOverride ReadOnly Property Identity() As Integer

    Public Overrides Function ToString() As String
        ' A subclass named Invoice with Identity 12 gives "Invoice:12".
        Return String.Format("{0}:{1}", Me.GetType.Name, Me.Identity)
    End Function

    Public Property EventSource() As String
        Get
            Return _EventSource
        End Get
        Set(value As String)
            _EventSource = value
        End Set
    End Property
    Private _EventSource As String


    ''' <summary>
    ''' Subclasses set this in Dispose(Boolean); IsDisposed reports it.
    ''' </summary>
    Protected Friend disposedValue As Boolean ' To detect redundant calls

    Public ReadOnly Property IsDisposed() As Boolean
        Get
            Return disposedValue
        End Get
    End Property

    Public Sub AddHandler_Disposed(ByVal handler As DisposedHandler)
        AddHandler Disposed, handler
    End Sub

    Public Sub RemoveHandler_Disposed(ByVal handler As DisposedHandler)
        RemoveHandler Disposed, handler
    End Sub

    ''' <summary>
    ''' Handlers are cleared and finalization is suppressed before Disposed is raised, and the
    ''' subclass cleanup in Dispose(True) runs after the event.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose

        cEventHelper.RemoveAllEventHandlers(Me)
        GC.SuppressFinalize(Me)
        'DO NOT CHANGE THIS SEQUENCE!!
        RaiseEvent Disposed(Me)
        Dispose(True)

    End Sub

    Protected MustOverride Overloads Sub Dispose(ByVal disposing As Boolean)

    Public MustOverride Property DataSource() As Object


End Class
