' Maps an email log record to a LINQ to SQL entity. The DataContext fills the private fields
' directly through their Storage settings when rows load. Assignments go through setters that
' raise PropertyChanging and then PropertyChanged, so the change tracker can keep the old values
' before it marks the entity as modified. The database generates the key, and every column is left
' out of update concurrency checks.
Imports System.Data.Linq.Mapping
Imports System.ComponentModel
<Table(Name:="")>
Public Class tblEmailLog
    Implements INotifyPropertyChanging, INotifyPropertyChanged
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

    Private _fldEmailLogID As Integer
    ''' <summary>
    ''' The database assigns this key on insert. Until SubmitChanges runs it stays at the Integer
    ''' default 0, so a new log entry cannot be found by it before then.
    ''' </summary>
    <Column(Storage:="_fldEmailLogID", DbType:="int", IsPrimaryKey:=True, IsDbGenerated:=True, UpdateCheck:=UpdateCheck.Never)>
    Public Property fldEmailLogID As Integer
        Get
            Return Me._fldEmailLogID
        End Get
        Set(value As Integer)
            If (Me._fldEmailLogID <> value) Then
                Me.SendPropertyChanging()
                Me._fldEmailLogID = value
                Me.SendPropertyChanged("fldEmailLogID")
            End If
        End Set
    End Property

    Private _fldScheduleID As Integer
    <Column(Storage:="_fldScheduleID", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldScheduleID As Integer
        Get
            Return Me._fldScheduleID
        End Get
        Set(value As Integer)
            If (Me._fldScheduleID <> value) Then
                Me.SendPropertyChanging()
                Me._fldScheduleID = value
                Me.SendPropertyChanged("fldScheduleID")
            End If
        End Set
    End Property

    Private _fldDateSent As DateTime
    ''' <summary>
    ''' DateTime is a value type, so an entry whose date is never assigned holds DateTime.MinValue
    ''' (year 1). That lies below SQL Server's datetime lower bound of 1753 and would be rejected on
    ''' insert, so fldDateSent needs a value before submitting.
    ''' </summary>
    <Column(Storage:="_fldDateSent", DbType:="datetime", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldDateSent As DateTime
        Get
            Return Me._fldDateSent
        End Get
        Set(value As DateTime)
            ' The <> operator on DateTime compares ticks only, so two values that differ only in
            ' Kind count as equal and raise no events.
            If (Me._fldDateSent <> value) Then
                Me.SendPropertyChanging()
                Me._fldDateSent = value
                Me.SendPropertyChanged("fldDateSent")
            End If
        End Set
    End Property

    Private _fldSentByEmployeeID As Integer
    <Column(Storage:="_fldSentByEmployeeID", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldSentByEmployeeID As Integer
        Get
            Return Me._fldSentByEmployeeID
        End Get
        Set(value As Integer)
            If (Me._fldSentByEmployeeID <> value) Then
                Me.SendPropertyChanging()
                Me._fldSentByEmployeeID = value
                Me.SendPropertyChanged("fldSentByEmployeeID")
            End If
        End Set
    End Property

    Private _fldAutoReminderNum As Integer
    <Column(Storage:="_fldAutoReminderNum", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
    Public Property fldAutoReminderNum As Integer
        Get
            Return Me._fldAutoReminderNum
        End Get
        Set(value As Integer)
            If (Me._fldAutoReminderNum <> value) Then
                Me.SendPropertyChanging()
                Me._fldAutoReminderNum = value
                Me.SendPropertyChanged("fldAutoReminderNum")
            End If
        End Set
    End Property

    Private _fldEmailData As String
    ''' <summary>
    ''' CanBeNull False marks fldEmailData, fldEmailFrom and fldEmailTo as columns that do not
    ''' accept NULL; nvarchar(max) places no practical length limit on their text.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmailData", DbType:="nvarchar(max)", CanBeNull:=False, UpdateCheck:=UpdateCheck.Never)>
    Public Property fldEmailData() As String
        Get
            Return Me._fldEmailData
        End Get
        Set(ByVal value As String)
            ' String.Equals compares ordinally and accepts Nothing on either side, so a case-only
            ' edit raises events while Nothing to Nothing does not.
            If (Not String.Equals(Me._fldEmailData, value)) Then
                Me.SendPropertyChanging()
                Me._fldEmailData = value
                Me.SendPropertyChanged("fldEmailData")
            End If
        End Set
    End Property

    Private _fldEmailFrom As String
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmailFrom", DbType:="nvarchar(max)", CanBeNull:=False, UpdateCheck:=UpdateCheck.Never)>
    Public Property fldEmailFrom() As String
        Get
            Return Me._fldEmailFrom
        End Get
        Set(ByVal value As String)
            If (Not String.Equals(Me._fldEmailFrom, value)) Then
                Me.SendPropertyChanging()
                Me._fldEmailFrom = value
                Me.SendPropertyChanged("fldEmailFrom")
            End If
        End Set
    End Property

    Private _fldEmailTo As String
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmailTo", DbType:="nvarchar(max)", CanBeNull:=False, UpdateCheck:=UpdateCheck.Never)>
    Public Property fldEmailTo() As String
        Get
            Return Me._fldEmailTo
        End Get
        Set(ByVal value As String)
            If (Not String.Equals(Me._fldEmailTo, value)) Then
                Me.SendPropertyChanging()
                Me._fldEmailTo = value
                Me.SendPropertyChanged("fldEmailTo")
            End If
        End Set
    End Property

    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Overridable Sub SendPropertyChanging()
        ' Every raise passes the same shared args object with an empty property name, so handlers
        ' cannot tell which field is about to change.
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        ' PropertyChangedEvent is Nothing until a handler attaches; when one is attached, each
        ' change allocates args carrying the property name.
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
