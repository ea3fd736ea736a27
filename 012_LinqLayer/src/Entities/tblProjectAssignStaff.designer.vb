Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblProjectAssignStaff. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblProjectAssignStaff")>  _
Partial Public Class tblProjectAssignStaff
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldProjectAssignStaffID As Integer
    
    Private _fldProjectID As System.Nullable(Of Integer)
    
    Private _fldEmployeeID As System.Nullable(Of Integer)
    
    Private _fldStaffBudgetHours As System.Nullable(Of Double)
    
    Private _fldStaffBudgetDollars As System.Nullable(Of Double)
    
    Private _fldEstimateRetailDollars As System.Nullable(Of Double)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectAssignStaffID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectAssignStaffID() As Integer
        Get
            Return Me._fldProjectAssignStaffID
        End Get
        Set
            If ((Me._fldProjectAssignStaffID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldProjectAssignStaffID = value
                Me.SendPropertyChanged("fldProjectAssignStaffID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectID() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectID
        End Get
        Set
            If (Me._fldProjectID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectID = value
                Me.SendPropertyChanged("fldProjectID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmployeeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmployeeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldEmployeeID
        End Get
        Set
            If (Me._fldEmployeeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmployeeID = value
                Me.SendPropertyChanged("fldEmployeeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStaffBudgetHours", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStaffBudgetHours() As System.Nullable(Of Double)
        Get
            Return Me._fldStaffBudgetHours
        End Get
        Set
            If (Me._fldStaffBudgetHours.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStaffBudgetHours = value
                Me.SendPropertyChanged("fldStaffBudgetHours")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStaffBudgetDollars", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStaffBudgetDollars() As System.Nullable(Of Double)
        Get
            Return Me._fldStaffBudgetDollars
        End Get
        Set
            If (Me._fldStaffBudgetDollars.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStaffBudgetDollars = value
                Me.SendPropertyChanged("fldStaffBudgetDollars")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEstimateRetailDollars", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEstimateRetailDollars() As System.Nullable(Of Double)
        Get
            Return Me._fldEstimateRetailDollars
        End Get
        Set
            If (Me._fldEstimateRetailDollars.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEstimateRetailDollars = value
                Me.SendPropertyChanged("fldEstimateRetailDollars")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, tblProjectAssignStaff.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
