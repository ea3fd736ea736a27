Imports System
Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Linq.Expressions


<Global.System.Data.Linq.Mapping.TableAttribute(Name:="StaffAvailabilityExceptions")>
Public Class StaffAvailabilityExceptionsTable
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged

    Private _ExceptionID As Integer

    Private _OriginalDate As System.Nullable(Of Date)

    Private _OccurrenceDate As System.Nullable(Of Date)

    Private _StartTime As System.Nullable(Of Date)

    Private _Duration As System.Nullable(Of Integer)

    Private _IsDeleted As System.Nullable(Of Boolean)

    Private _AvailabilityID As System.Nullable(Of Integer)

    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)

    Public Sub New()
        MyBase.New
    End Sub

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ExceptionID", DbType:="Int", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property ExceptionID() As Integer
        Get
            Return Me._ExceptionID
        End Get
        Set
            If ((Me._ExceptionID = value) _
                        = false) Then
                Me.SendPropertyChanging
                Me._ExceptionID = value
                Me.SendPropertyChanged("ExceptionID")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_OriginalDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property OriginalDate() As System.Nullable(Of Date)
        Get
            Return Me._OriginalDate
        End Get
        Set
            If (Me._OriginalDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._OriginalDate = value
                Me.SendPropertyChanged("OriginalDate")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_OccurrenceDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property OccurrenceDate() As System.Nullable(Of Date)
        Get
            Return Me._OccurrenceDate
        End Get
        Set
            If (Me._OccurrenceDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._OccurrenceDate = value
                Me.SendPropertyChanged("OccurrenceDate")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_StartTime", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property StartTime() As System.Nullable(Of Date)
        Get
            Return Me._StartTime
        End Get
        Set
            If (Me._StartTime.Equals(value) = false) Then
                Me.SendPropertyChanging()
                Me._StartTime = value
                Me.SendPropertyChanged("StartTime")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Duration", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property Duration() As System.Nullable(Of Integer)
        Get
            Return Me._Duration
        End Get
        Set
            If (Me._Duration.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._Duration = value
                Me.SendPropertyChanged("Duration")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IsDeleted", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property IsDeleted() As System.Nullable(Of Boolean)
        Get
            Return Me._IsDeleted
        End Get
        Set
            If (Me._IsDeleted.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._IsDeleted = value
                Me.SendPropertyChanged("IsDeleted")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AvailabilityID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property AvailabilityID() As System.Nullable(Of Integer)
        Get
            Return Me._AvailabilityID
        End Get
        Set
            If (Me._AvailabilityID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._AvailabilityID = value
                Me.SendPropertyChanged("AvailabilityID")
            End If
        End Set
    End Property

    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing) _
                    = true) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing) _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
