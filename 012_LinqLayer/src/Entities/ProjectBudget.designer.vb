Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.ProjectBudget. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.ProjectBudget")>  _
Partial Public Class ProjectBudget
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _ProjectBudgetID As Integer
    
    Private _AssignmentID As System.Nullable(Of Integer)
    
    Private _BeginDate As System.Nullable(Of Date)
    
    Private _BillingRate As System.Nullable(Of Double)
    
    Private _BudgetCost As System.Nullable(Of Double)
    
    Private _BudgetFee As System.Nullable(Of Double)
    
    Private _BudgetHours As System.Nullable(Of Double)
    
    Private _BudgetType As System.Nullable(Of Integer)
    
    Private _DueDate As System.Nullable(Of Date)
    
    Private _EmployeeID As System.Nullable(Of Integer)
    
    Private _EndDate As System.Nullable(Of Date)
    
    Private _ProjectID As System.Nullable(Of Integer)
    
    Private _StaffRate As System.Nullable(Of Double)
    
    Private _WorkCodeID As System.Nullable(Of Integer)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProjectBudgetID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ProjectBudgetID() As Integer
        Get
            Return Me._ProjectBudgetID
        End Get
        Set
            If ((Me._ProjectBudgetID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._ProjectBudgetID = value
                Me.SendPropertyChanged("ProjectBudgetID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AssignmentID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property AssignmentID() As System.Nullable(Of Integer)
        Get
            Return Me._AssignmentID
        End Get
        Set
            If (Me._AssignmentID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._AssignmentID = value
                Me.SendPropertyChanged("AssignmentID")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_BillingRate", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property BillingRate() As System.Nullable(Of Double)
        Get
            Return Me._BillingRate
        End Get
        Set
            If (Me._BillingRate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._BillingRate = value
                Me.SendPropertyChanged("BillingRate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_BudgetCost", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property BudgetCost() As System.Nullable(Of Double)
        Get
            Return Me._BudgetCost
        End Get
        Set
            If (Me._BudgetCost.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._BudgetCost = value
                Me.SendPropertyChanged("BudgetCost")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_BudgetFee", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property BudgetFee() As System.Nullable(Of Double)
        Get
            Return Me._BudgetFee
        End Get
        Set
            If (Me._BudgetFee.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._BudgetFee = value
                Me.SendPropertyChanged("BudgetFee")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_BudgetHours", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property BudgetHours() As System.Nullable(Of Double)
        Get
            Return Me._BudgetHours
        End Get
        Set
            If (Me._BudgetHours.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._BudgetHours = value
                Me.SendPropertyChanged("BudgetHours")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_BudgetType", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property BudgetType() As System.Nullable(Of Integer)
        Get
            Return Me._BudgetType
        End Get
        Set
            If (Me._BudgetType.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._BudgetType = value
                Me.SendPropertyChanged("BudgetType")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DueDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property DueDate() As System.Nullable(Of Date)
        Get
            Return Me._DueDate
        End Get
        Set
            If (Me._DueDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._DueDate = value
                Me.SendPropertyChanged("DueDate")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProjectID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ProjectID() As System.Nullable(Of Integer)
        Get
            Return Me._ProjectID
        End Get
        Set
            If (Me._ProjectID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ProjectID = value
                Me.SendPropertyChanged("ProjectID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_StaffRate", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property StaffRate() As System.Nullable(Of Double)
        Get
            Return Me._StaffRate
        End Get
        Set
            If (Me._StaffRate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._StaffRate = value
                Me.SendPropertyChanged("StaffRate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_WorkCodeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property WorkCodeID() As System.Nullable(Of Integer)
        Get
            Return Me._WorkCodeID
        End Get
        Set
            If (Me._WorkCodeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._WorkCodeID = value
                Me.SendPropertyChanged("WorkCodeID")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, ProjectBudget.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
