Imports System
Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Linq.Expressions


<Global.System.Data.Linq.Mapping.TableAttribute(Name:="StaffAvailability")>  _
Public Class StaffAvailabilityTable
	Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
	
	Private _AvailabilityID As Integer
	
	Private _DayOfMonth As System.Nullable(Of Integer)
	
	Private _DayOfWeekMask As System.Nullable(Of Integer)
	
	Private _Duration As System.Nullable(Of Integer)
	
	Private _Instance As System.Nullable(Of Integer)
	
	Private _Interval As System.Nullable(Of Integer)
	
	Private _MonthOfYear As System.Nullable(Of Integer)
	
	Private _PatternEndDate As System.Nullable(Of Date)
	
	Private _PatternStartDate As System.Nullable(Of Date)
	
	Private _StartTime As System.Nullable(Of Date)
	
	Private _RecurrenceType As System.Nullable(Of Integer)
	
	Private _EmployeeID As System.Nullable(Of Integer)
	
	Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
	
	Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	
	Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
	
	Public Sub New()
		MyBase.New
	End Sub
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AvailabilityID", DbType:="Int", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
	Public Property AvailabilityID() As Integer
		Get
			Return Me._AvailabilityID
		End Get
		Set
			If ((Me._AvailabilityID = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._AvailabilityID = value
				Me.SendPropertyChanged("AvailabilityID")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DayOfMonth", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
	Public Property DayOfMonth() As System.Nullable(Of Integer)
		Get
			Return Me._DayOfMonth
		End Get
		Set
			If (Me._DayOfMonth.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._DayOfMonth = value
				Me.SendPropertyChanged("DayOfMonth")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DayOfWeekMask", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
	Public Property DayOfWeekMask() As System.Nullable(Of Integer)
		Get
			Return Me._DayOfWeekMask
		End Get
		Set
			If (Me._DayOfWeekMask.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._DayOfWeekMask = value
				Me.SendPropertyChanged("DayOfWeekMask")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Duration", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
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
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Instance", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
	Public Property Instance() As System.Nullable(Of Integer)
		Get
			Return Me._Instance
		End Get
		Set
			If (Me._Instance.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._Instance = value
				Me.SendPropertyChanged("Instance")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Interval", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
	Public Property Interval() As System.Nullable(Of Integer)
		Get
			Return Me._Interval
		End Get
		Set
			If (Me._Interval.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._Interval = value
				Me.SendPropertyChanged("Interval")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_MonthOfYear", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
	Public Property MonthOfYear() As System.Nullable(Of Integer)
		Get
			Return Me._MonthOfYear
		End Get
		Set
			If (Me._MonthOfYear.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._MonthOfYear = value
				Me.SendPropertyChanged("MonthOfYear")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PatternEndDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
	Public Property PatternEndDate() As System.Nullable(Of Date)
		Get
			Return Me._PatternEndDate
		End Get
		Set
			If (Me._PatternEndDate.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._PatternEndDate = value
				Me.SendPropertyChanged("PatternEndDate")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PatternStartDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
	Public Property PatternStartDate() As System.Nullable(Of Date)
		Get
			Return Me._PatternStartDate
		End Get
		Set
			If (Me._PatternStartDate.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._PatternStartDate = value
				Me.SendPropertyChanged("PatternStartDate")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_StartTime", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
	Public Property StartTime() As System.Nullable(Of Date)
		Get
			Return Me._StartTime
		End Get
		Set
			If (Me._StartTime.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._StartTime = value
				Me.SendPropertyChanged("StartTime")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_RecurrenceType", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
	Public Property RecurrenceType() As System.Nullable(Of Integer)
		Get
			Return Me._RecurrenceType
		End Get
		Set
			If (Me._RecurrenceType.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._RecurrenceType = value
				Me.SendPropertyChanged("RecurrenceType")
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
	
	Protected Overridable Sub SendPropertyChanging()
		If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
					= true) Then
			RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
		End If
	End Sub
	
	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
		If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
					= true) Then
			RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
		End If
	End Sub
End Class
