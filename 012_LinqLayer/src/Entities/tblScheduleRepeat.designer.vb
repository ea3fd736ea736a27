Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblScheduleRepeat. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblScheduleRepeat")>  _
Partial Public Class tblScheduleRepeat
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldScheduleRepeatID As Integer
    
    Private _IsAllDay As System.Nullable(Of Boolean)
    
    Private _fldCreatedDate As System.Nullable(Of Date)
    
    Private _fldCreatedStaffID As System.Nullable(Of Integer)
    
    Private _fldDisplayAs As String
    
    Private _fldLocationID As System.Nullable(Of Integer)
    
    Private _fldScheduleContactID As System.Nullable(Of Integer)
    
    Private _fldScheduleEmployeeID As System.Nullable(Of Integer)
    
    Private _fldScheduleProjectID As System.Nullable(Of Integer)
    
    Private _fldScheduleTypeID As System.Nullable(Of Integer)
    
    Private _fldStatusID As System.Nullable(Of Integer)
    
    Private _fldWorkCodeID As System.Nullable(Of Integer)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleRepeatID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleRepeatID() As Integer
        Get
            Return Me._fldScheduleRepeatID
        End Get
        Set
            If ((Me._fldScheduleRepeatID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleRepeatID = value
                Me.SendPropertyChanged("fldScheduleRepeatID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IsAllDay", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property IsAllDay() As System.Nullable(Of Boolean)
        Get
            Return Me._IsAllDay
        End Get
        Set
            If (Me._IsAllDay.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._IsAllDay = value
                Me.SendPropertyChanged("IsAllDay")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCreatedDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCreatedDate() As System.Nullable(Of Date)
        Get
            Return Me._fldCreatedDate
        End Get
        Set
            If (Me._fldCreatedDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCreatedDate = value
                Me.SendPropertyChanged("fldCreatedDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCreatedStaffID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCreatedStaffID() As System.Nullable(Of Integer)
        Get
            Return Me._fldCreatedStaffID
        End Get
        Set
            If (Me._fldCreatedStaffID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCreatedStaffID = value
                Me.SendPropertyChanged("fldCreatedStaffID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDisplayAs", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDisplayAs() As String
        Get
            Return Me._fldDisplayAs
        End Get
        Set
            If (String.Equals(Me._fldDisplayAs, value) = false) Then
                Me.SendPropertyChanging
                Me._fldDisplayAs = value
                Me.SendPropertyChanged("fldDisplayAs")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldLocationID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldLocationID() As System.Nullable(Of Integer)
        Get
            Return Me._fldLocationID
        End Get
        Set
            If (Me._fldLocationID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldLocationID = value
                Me.SendPropertyChanged("fldLocationID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleContactID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleContactID() As System.Nullable(Of Integer)
        Get
            Return Me._fldScheduleContactID
        End Get
        Set
            If (Me._fldScheduleContactID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleContactID = value
                Me.SendPropertyChanged("fldScheduleContactID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleEmployeeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleEmployeeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldScheduleEmployeeID
        End Get
        Set
            If (Me._fldScheduleEmployeeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleEmployeeID = value
                Me.SendPropertyChanged("fldScheduleEmployeeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleProjectID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleProjectID() As System.Nullable(Of Integer)
        Get
            Return Me._fldScheduleProjectID
        End Get
        Set
            If (Me._fldScheduleProjectID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleProjectID = value
                Me.SendPropertyChanged("fldScheduleProjectID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleTypeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleTypeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldScheduleTypeID
        End Get
        Set
            If (Me._fldScheduleTypeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleTypeID = value
                Me.SendPropertyChanged("fldScheduleTypeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStatusID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStatusID() As System.Nullable(Of Integer)
        Get
            Return Me._fldStatusID
        End Get
        Set
            If (Me._fldStatusID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStatusID = value
                Me.SendPropertyChanged("fldStatusID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldWorkCodeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldWorkCodeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldWorkCodeID
        End Get
        Set
            If (Me._fldWorkCodeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldWorkCodeID = value
                Me.SendPropertyChanged("fldWorkCodeID")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, tblScheduleRepeat.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
