Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.EmployeeInformation. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.EmployeeInformation")>  _
Partial Public Class EmployeeInformation
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _EmployeeInfoID As Integer
    
    Private _AltWorkScheduleType As System.Nullable(Of Integer)
    
    Private _EmployeeID As System.Nullable(Of Integer)
    
    Private _IsAltWorkSchedule As System.Nullable(Of Boolean)
    
    Private _ScheduleAppointmentConflictChecking As System.Nullable(Of Boolean)
    
    Private _tblEmployee As System.Data.Linq.EntityRef(Of tblEmployee)
    
    Public Sub New()
        MyBase.New
        Me._tblEmployee = CType(Nothing, System.Data.Linq.EntityRef(Of tblEmployee))
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_EmployeeInfoID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property EmployeeInfoID() As Integer
        Get
            Return Me._EmployeeInfoID
        End Get
        Set
            If ((Me._EmployeeInfoID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._EmployeeInfoID = value
                Me.SendPropertyChanged("EmployeeInfoID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AltWorkScheduleType", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property AltWorkScheduleType() As System.Nullable(Of Integer)
        Get
            Return Me._AltWorkScheduleType
        End Get
        Set
            If (Me._AltWorkScheduleType.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._AltWorkScheduleType = value
                Me.SendPropertyChanged("AltWorkScheduleType")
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
                If Me._tblEmployee.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging
                Me._EmployeeID = value
                Me.SendPropertyChanged("EmployeeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IsAltWorkSchedule", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property IsAltWorkSchedule() As System.Nullable(Of Boolean)
        Get
            Return Me._IsAltWorkSchedule
        End Get
        Set
            If (Me._IsAltWorkSchedule.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._IsAltWorkSchedule = value
                Me.SendPropertyChanged("IsAltWorkSchedule")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ScheduleAppointmentConflictChecking", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ScheduleAppointmentConflictChecking() As System.Nullable(Of Boolean)
        Get
            Return Me._ScheduleAppointmentConflictChecking
        End Get
        Set
            If (Me._ScheduleAppointmentConflictChecking.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ScheduleAppointmentConflictChecking = value
                Me.SendPropertyChanged("ScheduleAppointmentConflictChecking")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="tblEmployee_EmployeeInformation", Storage:="_tblEmployee", ThisKey:="EmployeeID", OtherKey:="fldEmployeeID", IsForeignKey:=true)>  _
    Public Property tblEmployee() As tblEmployee
        Get
            Return Me._tblEmployee.Entity
        End Get
        Set
            Dim previousValue As tblEmployee = Me._tblEmployee.Entity
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._tblEmployee.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                If ((previousValue Is Nothing)  _
                            = false) Then
                    Me._tblEmployee.Entity = Nothing
                    previousValue.EmployeeInformations.Remove(Me)
                End If
                Me._tblEmployee.Entity = value
                If ((value Is Nothing)  _
                            = false) Then
                    value.EmployeeInformations.Add(Me)
                    Me._EmployeeID = value.fldEmployeeID
                Else
                    Me._EmployeeID = CType(Nothing, System.Nullable(Of Integer))
                End If
                Me.SendPropertyChanged("tblEmployee")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, EmployeeInformation.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
