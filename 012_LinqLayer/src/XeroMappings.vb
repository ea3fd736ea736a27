' Maps rows of dbo.XeroMappings for LINQ to SQL. Each row ties a 40-character XeroID string to
' optional item and type numbers, a name and a last-modified time. Setters follow the same
' sequence: compare, raise PropertyChanging, assign, raise PropertyChanged. A tracking DataContext
' relies on that sequence to record edits. Storage points each Column at its field, so
' materialized rows skip the setters and raise no events.
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.ComponentModel

<Table(Name:="dbo.XeroMappings")>
Public Class XeroMappings
    Implements INotifyPropertyChanging, INotifyPropertyChanged

#Region "PROPERTIES"
    Private _id As Integer
    ''' <summary>
    ''' IsDbGenerated keeps id out of inserts, and AutoSync.OnInsert copies the database's number
    ''' back, so a new object reads 0 until SubmitChanges.
    ''' </summary>
    <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True, UpdateCheck:=UpdateCheck.Never)>
    Public Property id() As Integer
        Get
            Return Me._id
        End Get
        Set(ByVal value As Integer)
            If Me._id <> value Then
                Me.SendPropertyChanging()
                Me._id = value
                Me.SendPropertyChanged("id")
            End If
        End Set
    End Property

    Private _XeroID As String
    ''' <summary>
    ''' UpdateCheck.Never leaves this column out of the update's WHERE clause, as with every non-key
    ''' column here. The setter does not check the 40-character limit.
    ''' </summary>
    <Column(Storage:="_XeroID", DbType:="NVarChar(40)", UpdateCheck:=UpdateCheck.Never)>
    Public Property XeroID() As String
        Get
            Return Me._XeroID
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._XeroID, value) = False) Then
                Me.SendPropertyChanging()
                Me._XeroID = value
                Me.SendPropertyChanged("XeroID")
            End If
        End Set
    End Property

    Private _ItemID As Nullable(Of Integer)
    <Column(Storage:="_ItemID", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
    Public Property ItemID() As Nullable(Of Integer)
        Get
            Return Me._ItemID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' Nothing and 0 compare unequal, so setting 0 on an unset ItemID raises both events
            ' and stores 0.
            If Not Me._ItemID.Equals(value) Then
                Me.SendPropertyChanging()
                Me._ItemID = value
                Me.SendPropertyChanged("ItemID")
            End If
        End Set
    End Property

    Private _TypeID As Nullable(Of Integer)
    <Column(Storage:="_TypeID", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
    Public Property TypeID() As Nullable(Of Integer)
        Get
            Return Me._TypeID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            If Not Me._TypeID.Equals(value) Then
                Me.SendPropertyChanging()
                Me._TypeID = value
                Me.SendPropertyChanged("TypeID")
            End If
        End Set
    End Property

    Private _LastModified As Nullable(Of DateTime)
    ''' <summary>
    ''' DateTime.Equals compares ticks only. Replacing a value with one of equal ticks but a
    ''' different Kind raises no events and leaves the old Kind stored.
    ''' </summary>
    <Column(Storage:="_LastModified", DbType:="DateTime", UpdateCheck:=UpdateCheck.Never)>
    Public Property LastModified() As Nullable(Of DateTime)
        Get
            Return Me._LastModified
        End Get
        Set(ByVal value As Nullable(Of DateTime))
            ' Nullable comparison treats Nothing and any date as different, so the first
            ' assignment on a new object always raises both events.
            If Not Me._LastModified.Equals(value) Then
                Me.SendPropertyChanging()
                Me._LastModified = value
                Me.SendPropertyChanged("LastModified")
            End If
        End Set
    End Property

    Private _Name As String
    <Column(Storage:="_Name", DbType:="NVarChar(150)", UpdateCheck:=UpdateCheck.Never)>
    Public Property Name() As String
        Get
            Return Me._Name
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Name, value) = False) Then
                Me.SendPropertyChanging()
                Me._Name = value
                Me.SendPropertyChanged("Name")
            End If
        End Set
    End Property
#End Region

#Region "CONSTRUCTORS"
#End Region

#Region "PROPERTIES CHANGE TRACKING"
    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private Shared emptyChangingEventArgs As New PropertyChangingEventArgs(String.Empty)
    ''' <summary>
    ''' Must fire while the old value is still in the field, so a tracking DataContext can copy the
    ''' original state.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If (Not PropertyChangingEvent Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Raised only when a handler is attached, after the field already holds the new value.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
        If (Not PropertyChangedEvent Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub
#End Region

End Class
