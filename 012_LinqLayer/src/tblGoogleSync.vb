' Maps one row of the tblGoogleSync table for LINQ to SQL: an identity key, an employee ID, four
' groups of date, token, credential and account columns, and an XML settings column. Each property
' setter compares the new value with the stored one. On a real change it raises PropertyChanging,
' stores the value, then raises PropertyChanged with the property name. The DataContext's change
' tracking relies on this to detect edits and include them in SubmitChanges. Setting a property to
' its current value raises nothing and marks nothing as changed.
Imports System.Data
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Linq.Expressions
Imports System.ComponentModel
Imports System
Imports System.Xml.Linq

''' <summary>
''' With no Name given, the table name is taken from the class name, tblGoogleSync.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute()>  _
Public Class tblGoogleSync
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' One shared instance with an empty property name serves every PropertyChanging event, so no
    ''' allocation happens per change.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
    
    ''' <summary>
    ''' The backing fields below are named by each column's Storage setting. LINQ to SQL reads and
    ''' writes these fields directly when loading rows, bypassing the setters and their events.
    ''' </summary>
    Private _ID As Integer

    Private _fldEmployeeID As Integer

    ''' <summary>
    ''' Date is a value type, so an unset date field holds Date.MinValue rather than Nothing.
    ''' </summary>
    Private _fldContactSyncDate As Date

    Private _fldContactToken As String

    Private _fldContactCredential As String

    Private _fldTaskSyncDate As Date

    Private _fldTaskToken As String

    Private _fldTaskCredential As String

    Private _fldCalendarSyncDate As Date

    Private _fldCalendarToken As String

    Private _fldCalendarCredential As String

    Private _fldMailSyncDate As Date

    Private _fldMailToken As String

    Private _fldMailCredential As String

    ''' <summary>
    ''' Holds the xml column as a parsed element tree.
    ''' </summary>
    Private _fldSettings As System.Xml.Linq.XElement

    Private _fldAccountContact As String

    Private _fldAccountTask As String

    Private _fldAccountCalendar As String

    Private _fldAccountMail As String

    Public Sub New()
        MyBase.New
    End Sub

    ''' <summary>
    ''' The database generates this key on insert. After SubmitChanges, the new value is written
    ''' back into _ID.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ID", DbType:="int", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=UpdateCheck.Never)>  _
    Public Property ID() As Integer
        Get
            Return Me._ID
        End Get
        Set
            ' The check-then-notify order matters. PropertyChanging must fire before the field
            ' changes so the tracker can capture the original state.
            If ((Me._ID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._ID = value
                Me.SendPropertyChanged("ID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' UpdateCheck.Never on this and every other column leaves them all out of the optimistic
    ''' concurrency WHERE clause. The last writer wins.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmployeeID", DbType:="int", UpdateCheck:=UpdateCheck.Never)>  _
    Public Property fldEmployeeID() As Integer
        Get
            Return Me._fldEmployeeID
        End Get
        Set
            If ((Me._fldEmployeeID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldEmployeeID = value
                Me.SendPropertyChanged("fldEmployeeID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The mapping declares no CanBeNull setting here, but a Date field can never hold Nothing
    ''' anyway.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldContactSyncDate", DbType:="datetime", UpdateCheck:=UpdateCheck.Never)>  _
    Public Property fldContactSyncDate() As Date
        Get
            Return Me._fldContactSyncDate
        End Get
        Set
            ' Date equality compares ticks only, so two values that differ only in Kind count as
            ' equal and raise no events.
            If ((Me._fldContactSyncDate = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldContactSyncDate = value
                Me.SendPropertyChanged("fldContactSyncDate")
            End If
        End Set
    End Property

    ''' <summary>
    ''' CanBeNull:=False declares the column as not nullable. The setter itself still accepts
    ''' Nothing.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldContactToken", DbType:="nvarchar(MAX)", UpdateCheck:=UpdateCheck.Never, CanBeNull:=false)>  _
    Public Property fldContactToken() As String
        Get
            Return Me._fldContactToken
        End Get
        Set
            ' String.Equals is ordinal and handles Nothing on either side. A change in letter case
            ' alone counts as a change.
            If (String.Equals(Me._fldContactToken, value) = false) Then
                Me.SendPropertyChanging
                Me._fldContactToken = value
                Me.SendPropertyChanged("fldContactToken")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Follows the same compare, notify, store, notify sequence as the token property above.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldContactCredential", DbType:="nvarchar(MAX)", UpdateCheck:=UpdateCheck.Never, CanBeNull:=false)>  _
    Public Property fldContactCredential() As String
        Get
            Return Me._fldContactCredential
        End Get
        Set
            If (String.Equals(Me._fldContactCredential, value) = false) Then
                Me.SendPropertyChanging
                Me._fldContactCredential = value
                Me.SendPropertyChanged("fldContactCredential")
            End If
        End Set
    End Property

    ''' <summary>
    ''' This date, token and credential group follows the contact group field for field.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTaskSyncDate", DbType:="datetime", UpdateCheck:=UpdateCheck.Never)>  _
    Public Property fldTaskSyncDate() As Date
        Get
            Return Me._fldTaskSyncDate
        End Get
        Set
            If ((Me._fldTaskSyncDate = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldTaskSyncDate = value
                Me.SendPropertyChanged("fldTaskSyncDate")
            End If
        End Set
    End Property

    ''' <summary>
    ''' nvarchar(MAX) allows text of any length, unlike the nvarchar(150) account columns below.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTaskToken", DbType:="nvarchar(MAX)", UpdateCheck:=UpdateCheck.Never, CanBeNull:=false)>  _
    Public Property fldTaskToken() As String
        Get
            Return Me._fldTaskToken
        End Get
        Set
            If (String.Equals(Me._fldTaskToken, value) = false) Then
                Me.SendPropertyChanging
                Me._fldTaskToken = value
                Me.SendPropertyChanged("fldTaskToken")
            End If
        End Set
    End Property

    ''' <summary>
    ''' String comparison is ordinal here as well, so only an exact match suppresses the events.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTaskCredential", DbType:="nvarchar(MAX)", UpdateCheck:=UpdateCheck.Never, CanBeNull:=false)>  _
    Public Property fldTaskCredential() As String
        Get
            Return Me._fldTaskCredential
        End Get
        Set
            If (String.Equals(Me._fldTaskCredential, value) = false) Then
                Me.SendPropertyChanging
                Me._fldTaskCredential = value
                Me.SendPropertyChanged("fldTaskCredential")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Another date, token and credential group, with the same mapping settings as the task group.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCalendarSyncDate", DbType:="datetime", UpdateCheck:=UpdateCheck.Never)>  _
    Public Property fldCalendarSyncDate() As Date
        Get
            Return Me._fldCalendarSyncDate
        End Get
        Set
            If ((Me._fldCalendarSyncDate = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldCalendarSyncDate = value
                Me.SendPropertyChanged("fldCalendarSyncDate")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds nvarchar(MAX) text, declared non-nullable like the other token columns.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCalendarToken", DbType:="nvarchar(MAX)", UpdateCheck:=UpdateCheck.Never, CanBeNull:=false)>  _
    Public Property fldCalendarToken() As String
        Get
            Return Me._fldCalendarToken
        End Get
        Set
            If (String.Equals(Me._fldCalendarToken, value) = false) Then
                Me.SendPropertyChanging
                Me._fldCalendarToken = value
                Me.SendPropertyChanged("fldCalendarToken")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The name passed to SendPropertyChanged must match the property name exactly, or listeners
    ''' will not match it.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCalendarCredential", DbType:="nvarchar(MAX)", UpdateCheck:=UpdateCheck.Never, CanBeNull:=false)>  _
    Public Property fldCalendarCredential() As String
        Get
            Return Me._fldCalendarCredential
        End Get
        Set
            If (String.Equals(Me._fldCalendarCredential, value) = false) Then
                Me.SendPropertyChanging
                Me._fldCalendarCredential = value
                Me.SendPropertyChanged("fldCalendarCredential")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The last date, token and credential group, mapped like the three before it.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldMailSyncDate", DbType:="datetime", UpdateCheck:=UpdateCheck.Never)>  _
    Public Property fldMailSyncDate() As Date
        Get
            Return Me._fldMailSyncDate
        End Get
        Set
            If ((Me._fldMailSyncDate = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldMailSyncDate = value
                Me.SendPropertyChanged("fldMailSyncDate")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Uses the same ordinal String.Equals check as the other token setters.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldMailToken", DbType:="nvarchar(MAX)", UpdateCheck:=UpdateCheck.Never, CanBeNull:=false)>  _
    Public Property fldMailToken() As String
        Get
            Return Me._fldMailToken
        End Get
        Set
            If (String.Equals(Me._fldMailToken, value) = false) Then
                Me.SendPropertyChanging
                Me._fldMailToken = value
                Me.SendPropertyChanged("fldMailToken")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Assigning the same string content again raises no events and leaves the row unchanged.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldMailCredential", DbType:="nvarchar(MAX)", UpdateCheck:=UpdateCheck.Never, CanBeNull:=false)>  _
    Public Property fldMailCredential() As String
        Get
            Return Me._fldMailCredential
        End Get
        Set
            If (String.Equals(Me._fldMailCredential, value) = false) Then
                Me.SendPropertyChanging
                Me._fldMailCredential = value
                Me.SendPropertyChanged("fldMailCredential")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The xml database column is converted to and from XElement on load and submit.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSettings", DbType:="xml", UpdateCheck:=UpdateCheck.Never, CanBeNull:=false)>  _
    Public Property fldSettings() As System.Xml.Linq.XElement
        Get
            Return Me._fldSettings
        End Get
        Set
            ' XElement does not override Equals, so this is a reference comparison. An edit made
            ' inside the existing element raises no events and is not seen here. A new element
            ' with identical content counts as a change.
            If (Object.Equals(Me._fldSettings, value) = false) Then
                Me.SendPropertyChanging
                Me._fldSettings = value
                Me.SendPropertyChanged("fldSettings")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The four account columns are limited to 150 characters by their nvarchar(150) type.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAccountContact", DbType:="nvarchar(150)", UpdateCheck:=UpdateCheck.Never, CanBeNull:=false)>  _
    Public Property fldAccountContact() As String
        Get
            Return Me._fldAccountContact
        End Get
        Set
            If (String.Equals(Me._fldAccountContact, value) = false) Then
                Me.SendPropertyChanging
                Me._fldAccountContact = value
                Me.SendPropertyChanged("fldAccountContact")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same ordinal comparison and notification sequence as the other string columns.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAccountTask", DbType:="nvarchar(150)", UpdateCheck:=UpdateCheck.Never, CanBeNull:=false)>  _
    Public Property fldAccountTask() As String
        Get
            Return Me._fldAccountTask
        End Get
        Set
            If (String.Equals(Me._fldAccountTask, value) = false) Then
                Me.SendPropertyChanging
                Me._fldAccountTask = value
                Me.SendPropertyChanged("fldAccountTask")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Shares its mapping settings with the other account columns: nvarchar(150), non-nullable, no
    ''' concurrency check.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAccountCalendar", DbType:="nvarchar(150)", UpdateCheck:=UpdateCheck.Never, CanBeNull:=false)>  _
    Public Property fldAccountCalendar() As String
        Get
            Return Me._fldAccountCalendar
        End Get
        Set
            If (String.Equals(Me._fldAccountCalendar, value) = false) Then
                Me.SendPropertyChanging
                Me._fldAccountCalendar = value
                Me.SendPropertyChanged("fldAccountCalendar")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The last mapped column in the class, handled like the other account strings.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAccountMail", DbType:="nvarchar(150)", UpdateCheck:=UpdateCheck.Never, CanBeNull:=false)>  _
    Public Property fldAccountMail() As String
        Get
            Return Me._fldAccountMail
        End Get
        Set
            If (String.Equals(Me._fldAccountMail, value) = false) Then
                Me.SendPropertyChanging
                Me._fldAccountMail = value
                Me.SendPropertyChanged("fldAccountMail")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The change tracker subscribes to this event to take a snapshot of the original values before
    ''' the first edit.
    ''' </summary>
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Overridable, so a subclass can add behaviour around the change notification.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        ' Does nothing when no listener is attached, for example on an entity not attached to any
        ' DataContext.
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Each PropertyChanged call allocates new event args carrying the changed property's name,
    ''' unlike the shared args used for PropertyChanging.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
