' Maps one row of a notification-settings table to an object for LINQ to SQL. The row holds an
' identity key, a notification identifier, an optional employee number and three optional on/off
' flags. Each setter compares the new value with its backing field and acts only when they differ:
' it raises PropertyChanging, stores the value, then raises PropertyChanged with the property's
' name. A tracking DataContext listens to these events to find edits for SubmitChanges. Column
' attributes name the backing fields as Storage, so rows loaded from the database fill the fields
' directly and raise no events.
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.ComponentModel

<Table(Name:="")>
Public Class NotificationSettings
    Implements INotifyPropertyChanging, INotifyPropertyChanged
#Region "PROPERTIES"
    Private _ID As Integer
    ''' <summary>
    ''' The database generates this key. AutoSync.OnInsert copies the new value back into _ID after
    ''' an insert, so a new object holds 0 until SubmitChanges runs.
    ''' </summary>
    <Column(Storage:="_ID", AutoSync:=AutoSync.OnInsert, DBType:="int", IsPrimaryKey:=True, IsDbGenerated:=True, UpdateCheck:=UpdateCheck.Never)>
    Public Property ID() As Integer
        Get
            Return Me._ID
        End Get
        Set(ByVal value As Integer)
            If Me._ID <> value Then
                Me.SendPropertyChanging()
                Me._ID = value
                Me.SendPropertyChanged("ID")
            End If
        End Set
    End Property

    Private _NotificationID As String
    <Column(Storage:="_NotificationID", DBType:="nvarchar(100)", UpdateCheck:=UpdateCheck.Never)>
    Public Property NotificationID() As String
        Get
            Return Me._NotificationID
        End Get
        Set(ByVal value As String)
            ' The shared String.Equals accepts Nothing on either side without throwing and is
            ' case-sensitive, so changing "abc" to "ABC" counts as a change and raises both
            ' events.
            If (String.Equals(Me._NotificationID, value) = False) Then
                Me.SendPropertyChanging()
                Me._NotificationID = value
                Me.SendPropertyChanged("NotificationID")
            End If
        End Set
    End Property

    Private _EmployeeID As Nullable(Of Integer)
    ''' <summary>
    ''' No UpdateCheck is given, so it defaults to Always. On update LINQ to SQL puts this column's
    ''' original value in the WHERE clause, and if the row changed elsewhere since loading,
    ''' SubmitChanges reports a conflict. The other non-key columns use Never and are left out of
    ''' that check.
    ''' </summary>
    <Column(Storage:="_EmployeeID", DBType:="int")>
    Public Property EmployeeID() As Nullable(Of Integer)
        Get
            Return Me._EmployeeID
        End Get
        Set(value As Nullable(Of Integer))
            ' Nullable Equals treats Nothing and a value as different. With _EmployeeID Nothing
            ' and value 0, HasValue differs, so both events fire and 0 is stored.
            If Not Me._EmployeeID.Equals(value) Then
                Me.SendPropertyChanging()
                Me._EmployeeID = value
                Me.SendPropertyChanged("EmployeeID")
            End If
        End Set
    End Property

    Private _IsAimiEnabled As Nullable(Of Boolean)
    <Column(Storage:="_IsAimiEnabled", DBType:="bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property IsAimiEnabled() As Nullable(Of Boolean)
        Get
            Return Me._IsAimiEnabled
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            ' Nothing, True and False are three distinct states here, so going from Nothing to
            ' False counts as a change.
            If Not Me._IsAimiEnabled.Equals(value) Then
                Me.SendPropertyChanging()
                Me._IsAimiEnabled = value
                Me.SendPropertyChanged("IsAimiEnabled")
            End If
        End Set
    End Property

    Private _IsEmailEnabled As Nullable(Of Boolean)
    <Column(Storage:="_IsEmailEnabled", DBType:="bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property IsEmailEnabled() As Nullable(Of Boolean)
        Get
            Return Me._IsEmailEnabled
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            If Not Me._IsEmailEnabled.Equals(value) Then
                Me.SendPropertyChanging()
                Me._IsEmailEnabled = value
                Me.SendPropertyChanged("IsEmailEnabled")
            End If
        End Set
    End Property

    Private _IsPersistent As Nullable(Of Boolean)
    <Column(Storage:="_IsPersistent", DBType:="bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property IsPersistent() As Nullable(Of Boolean)
        Get
            Return Me._IsPersistent
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            If Not Me._IsPersistent.Equals(value) Then
                Me.SendPropertyChanging()
                Me._IsPersistent = value
                Me.SendPropertyChanged("IsPersistent")
            End If
        End Set
    End Property

#End Region

#Region "Constructors"
#End Region

#Region "PROPERTIES CHANGE TRACKING"
    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' One shared argument object serves every instance and every raise, so nothing is allocated
    ''' per change. It names no particular property, so handlers learn only that something on the
    ''' sender is about to change.
    ''' </summary>
    Private Shared emptyChangingEventArgs As New PropertyChangingEventArgs(String.Empty)
    ''' <summary>
    ''' Must run before the field is assigned, because a tracking DataContext uses this event to
    ''' save the original values. Raising it after the assignment would leave the new value recorded
    ''' as the original.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If (Not PropertyChangingEvent Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Raised after the assignment with the public property name rather than the Storage field
    ''' name, so bindings refresh the right property.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
        If (Not PropertyChangedEvent Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub
#End Region

End Class
