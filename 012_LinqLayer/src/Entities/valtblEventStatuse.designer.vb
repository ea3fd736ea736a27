Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.valtblEventStatuses. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.valtblEventStatuses")>  _
Partial Public Class valtblEventStatuse
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldEventStatusID As Integer
    
    Private _fldCancelEvent As System.Nullable(Of Boolean)
    
    Private _fldChargeClient As System.Nullable(Of Boolean)
    
    Private _fldCurrent As System.Nullable(Of Boolean)
    
    Private _fldDescription As String
    
    Private _fldPayStaff As System.Nullable(Of Boolean)
    
    Private _fldStatusCode As String
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEventStatusID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEventStatusID() As Integer
        Get
            Return Me._fldEventStatusID
        End Get
        Set
            If ((Me._fldEventStatusID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldEventStatusID = value
                Me.SendPropertyChanged("fldEventStatusID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCancelEvent", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCancelEvent() As System.Nullable(Of Boolean)
        Get
            Return Me._fldCancelEvent
        End Get
        Set
            If (Me._fldCancelEvent.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCancelEvent = value
                Me.SendPropertyChanged("fldCancelEvent")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldChargeClient", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldChargeClient() As System.Nullable(Of Boolean)
        Get
            Return Me._fldChargeClient
        End Get
        Set
            If (Me._fldChargeClient.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldChargeClient = value
                Me.SendPropertyChanged("fldChargeClient")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCurrent", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCurrent() As System.Nullable(Of Boolean)
        Get
            Return Me._fldCurrent
        End Get
        Set
            If (Me._fldCurrent.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCurrent = value
                Me.SendPropertyChanged("fldCurrent")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDescription", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDescription() As String
        Get
            Return Me._fldDescription
        End Get
        Set
            If (String.Equals(Me._fldDescription, value) = false) Then
                Me.SendPropertyChanging
                Me._fldDescription = value
                Me.SendPropertyChanged("fldDescription")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPayStaff", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPayStaff() As System.Nullable(Of Boolean)
        Get
            Return Me._fldPayStaff
        End Get
        Set
            If (Me._fldPayStaff.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPayStaff = value
                Me.SendPropertyChanged("fldPayStaff")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStatusCode", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStatusCode() As String
        Get
            Return Me._fldStatusCode
        End Get
        Set
            If (String.Equals(Me._fldStatusCode, value) = false) Then
                Me.SendPropertyChanging
                Me._fldStatusCode = value
                Me.SendPropertyChanged("fldStatusCode")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, valtblEventStatuse.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
