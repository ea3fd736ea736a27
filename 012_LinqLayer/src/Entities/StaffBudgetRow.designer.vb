Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.StaffBudgetRow. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.StaffBudgetRow")>  _
Partial Public Class StaffBudgetRow
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _BudgetID As Integer
    
    Private _BeginDate As System.Nullable(Of Date)
    
    Private _BillableHours As System.Nullable(Of Double)
    
    Private _Cost As System.Nullable(Of Double)
    
    Private _EmployeeID As System.Nullable(Of Integer)
    
    Private _EndDate As System.Nullable(Of Date)
    
    Private _Hours As System.Nullable(Of Double)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_BudgetID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property BudgetID() As Integer
        Get
            Return Me._BudgetID
        End Get
        Set
            If ((Me._BudgetID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._BudgetID = value
                Me.SendPropertyChanged("BudgetID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_BeginDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property BeginDate() As System.Nullable(Of Date)
        Get
            Return Me._BeginDate
        End Get
        Set
            If (Me._BeginDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._BeginDate = value
                Me.SendPropertyChanged("BeginDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_BillableHours", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property BillableHours() As System.Nullable(Of Double)
        Get
            Return Me._BillableHours
        End Get
        Set
            If (Me._BillableHours.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._BillableHours = value
                Me.SendPropertyChanged("BillableHours")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Cost", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property Cost() As System.Nullable(Of Double)
        Get
            Return Me._Cost
        End Get
        Set
            If (Me._Cost.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._Cost = value
                Me.SendPropertyChanged("Cost")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_EmployeeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property EmployeeID() As System.Nullable(Of Integer)
        Get
            Return Me._EmployeeID
        End Get
        Set
            If (Me._EmployeeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._EmployeeID = value
                Me.SendPropertyChanged("EmployeeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_EndDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property EndDate() As System.Nullable(Of Date)
        Get
            Return Me._EndDate
        End Get
        Set
            If (Me._EndDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._EndDate = value
                Me.SendPropertyChanged("EndDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Hours", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property Hours() As System.Nullable(Of Double)
        Get
            Return Me._Hours
        End Get
        Set
            If (Me._Hours.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._Hours = value
                Me.SendPropertyChanged("Hours")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, StaffBudgetRow.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
