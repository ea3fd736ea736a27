Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblEmployeeBillingRates. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblEmployeeBillingRates")>  _
Partial Public Class tblEmployeeBillingRate
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldBillingRateID As Integer
    
    Private _fldBillingRateAmount As System.Nullable(Of Decimal)
    
    Private _fldBillingRateEmployeeID As System.Nullable(Of Integer)
    
    Private _fldBillingRateTier1Amount As System.Nullable(Of Decimal)
    
    Private _fldBillingRateTier2Amount As System.Nullable(Of Decimal)
    
    Private _fldBillingRateWorkCodeID As System.Nullable(Of Integer)
    
    Private _fldStaffRate As System.Nullable(Of Decimal)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldBillingRateID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldBillingRateID() As Integer
        Get
            Return Me._fldBillingRateID
        End Get
        Set
            If ((Me._fldBillingRateID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldBillingRateID = value
                Me.SendPropertyChanged("fldBillingRateID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldBillingRateAmount", DbType:="Money", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldBillingRateAmount() As System.Nullable(Of Decimal)
        Get
            Return Me._fldBillingRateAmount
        End Get
        Set
            If (Me._fldBillingRateAmount.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldBillingRateAmount = value
                Me.SendPropertyChanged("fldBillingRateAmount")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldBillingRateEmployeeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldBillingRateEmployeeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldBillingRateEmployeeID
        End Get
        Set
            If (Me._fldBillingRateEmployeeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldBillingRateEmployeeID = value
                Me.SendPropertyChanged("fldBillingRateEmployeeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldBillingRateTier1Amount", DbType:="Money", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldBillingRateTier1Amount() As System.Nullable(Of Decimal)
        Get
            Return Me._fldBillingRateTier1Amount
        End Get
        Set
            If (Me._fldBillingRateTier1Amount.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldBillingRateTier1Amount = value
                Me.SendPropertyChanged("fldBillingRateTier1Amount")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldBillingRateTier2Amount", DbType:="Money", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldBillingRateTier2Amount() As System.Nullable(Of Decimal)
        Get
            Return Me._fldBillingRateTier2Amount
        End Get
        Set
            If (Me._fldBillingRateTier2Amount.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldBillingRateTier2Amount = value
                Me.SendPropertyChanged("fldBillingRateTier2Amount")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldBillingRateWorkCodeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldBillingRateWorkCodeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldBillingRateWorkCodeID
        End Get
        Set
            If (Me._fldBillingRateWorkCodeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldBillingRateWorkCodeID = value
                Me.SendPropertyChanged("fldBillingRateWorkCodeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStaffRate", DbType:="Money", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStaffRate() As System.Nullable(Of Decimal)
        Get
            Return Me._fldStaffRate
        End Get
        Set
            If (Me._fldStaffRate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStaffRate = value
                Me.SendPropertyChanged("fldStaffRate")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, tblEmployeeBillingRate.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
