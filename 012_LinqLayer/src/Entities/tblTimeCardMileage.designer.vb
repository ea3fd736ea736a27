Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblTimeCardMileage. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblTimeCardMileage")>  _
Partial Public Class tblTimeCardMileage
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldTCMileageID As Integer
    
    Private _fldTCMileageTimeCardID As System.Nullable(Of Integer)
    
    Private _fldTCMileageTotal As System.Nullable(Of Double)
    
    Private _fldTCMileageBillable As System.Nullable(Of Boolean)
    
    Private _fldTCMileageReimburse As System.Nullable(Of Boolean)
    
    Private _IsTaxable As System.Nullable(Of Boolean)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTCMileageID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTCMileageID() As Integer
        Get
            Return Me._fldTCMileageID
        End Get
        Set
            If ((Me._fldTCMileageID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldTCMileageID = value
                Me.SendPropertyChanged("fldTCMileageID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTCMileageTimeCardID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTCMileageTimeCardID() As System.Nullable(Of Integer)
        Get
            Return Me._fldTCMileageTimeCardID
        End Get
        Set
            If (Me._fldTCMileageTimeCardID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTCMileageTimeCardID = value
                Me.SendPropertyChanged("fldTCMileageTimeCardID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTCMileageTotal", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTCMileageTotal() As System.Nullable(Of Double)
        Get
            Return Me._fldTCMileageTotal
        End Get
        Set
            If (Me._fldTCMileageTotal.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTCMileageTotal = value
                Me.SendPropertyChanged("fldTCMileageTotal")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTCMileageBillable", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTCMileageBillable() As System.Nullable(Of Boolean)
        Get
            Return Me._fldTCMileageBillable
        End Get
        Set
            If (Me._fldTCMileageBillable.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTCMileageBillable = value
                Me.SendPropertyChanged("fldTCMileageBillable")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTCMileageReimburse", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTCMileageReimburse() As System.Nullable(Of Boolean)
        Get
            Return Me._fldTCMileageReimburse
        End Get
        Set
            If (Me._fldTCMileageReimburse.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTCMileageReimburse = value
                Me.SendPropertyChanged("fldTCMileageReimburse")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IsTaxable", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property IsTaxable() As System.Nullable(Of Boolean)
        Get
            Return Me._IsTaxable
        End Get
        Set
            If (Me._IsTaxable.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._IsTaxable = value
                Me.SendPropertyChanged("IsTaxable")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, tblTimeCardMileage.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
