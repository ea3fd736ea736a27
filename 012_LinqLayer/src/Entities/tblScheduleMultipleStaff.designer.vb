Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblScheduleMultipleStaff. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblScheduleMultipleStaff")>  _
Partial Public Class tblScheduleMultipleStaff
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldScheduleMultipleStaffID As Integer
    
    Private _fldScheduleMultipleID As System.Nullable(Of Integer)
    
    Private _fldStaffID As System.Nullable(Of Integer)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleMultipleStaffID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleMultipleStaffID() As Integer
        Get
            Return Me._fldScheduleMultipleStaffID
        End Get
        Set
            If ((Me._fldScheduleMultipleStaffID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleMultipleStaffID = value
                Me.SendPropertyChanged("fldScheduleMultipleStaffID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleMultipleID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleMultipleID() As System.Nullable(Of Integer)
        Get
            Return Me._fldScheduleMultipleID
        End Get
        Set
            If (Me._fldScheduleMultipleID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleMultipleID = value
                Me.SendPropertyChanged("fldScheduleMultipleID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStaffID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStaffID() As System.Nullable(Of Integer)
        Get
            Return Me._fldStaffID
        End Get
        Set
            If (Me._fldStaffID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStaffID = value
                Me.SendPropertyChanged("fldStaffID")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, tblScheduleMultipleStaff.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
