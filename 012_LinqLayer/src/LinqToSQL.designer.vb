Option Strict Off
Option Explicit On

<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.valTblScheduleColor")>  _
Public Class valTblScheduleColor
	Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
	
	Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
	
	Private _fldScheduleColorID As Integer
	
	Private _fldScheduleColorDescription As String
	
	Private _fldScheduleColorNumber As System.Nullable(Of Integer)
	
	Private _fldCurrent As System.Nullable(Of Boolean)
	
	Private _fldPortalEventsCategoryID As System.Nullable(Of Integer)
	
	Private _fldPortalAction As System.Nullable(Of Integer)
	
	Private _TelerikColorID As System.Nullable(Of Integer)
	
	Private _fldAutoRecur As System.Nullable(Of Boolean)
	
	Private _fldSortOrder As System.Nullable(Of Double)
	
	Private _WorkCodeID As System.Nullable(Of Integer)
	
	Private _ScheduleOnly As System.Nullable(Of Boolean)
	
	Private _ExcludeSchedule As System.Nullable(Of Boolean)
	
	Private _Private As Global.System.Data.Linq.Link(Of System.Nullable(Of Boolean))
	
	Private _PrivateStaffID As Global.System.Data.Linq.Link(Of String)
	
	Private _PermanentNote As Global.System.Data.Linq.Link(Of System.Nullable(Of Boolean))
	
	Private _fldShowOnPortal As System.Nullable(Of Boolean)
	
	Private _LongDescription As String
	
	Private _tblSchedules As Global.System.Data.Linq.EntitySet(Of tblSchedule)
	
	Private _tblToDos As Global.System.Data.Linq.EntitySet(Of tblToDo)
	
	<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
	Public Sub New()
		MyBase.New
		Me._tblSchedules = New Global.System.Data.Linq.EntitySet(Of tblSchedule)(AddressOf Me.attach_tblSchedules, AddressOf Me.detach_tblSchedules)
		Me._tblToDos = New Global.System.Data.Linq.EntitySet(Of tblToDo)(AddressOf Me.attach_tblToDos, AddressOf Me.detach_tblToDos)
	End Sub
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleColorID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
	Public Property fldScheduleColorID() As Integer
		Get
			Return Me._fldScheduleColorID
		End Get
		Set
			If ((Me._fldScheduleColorID = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._fldScheduleColorID = value
				Me.SendPropertyChanged("fldScheduleColorID")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleColorDescription", DbType:="NVarChar(150)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
	Public Property fldScheduleColorDescription() As String
		Get
			Return Me._fldScheduleColorDescription
		End Get
		Set
			If (String.Equals(Me._fldScheduleColorDescription, value) = false) Then
				Me.SendPropertyChanging
				Me._fldScheduleColorDescription = value
				Me.SendPropertyChanged("fldScheduleColorDescription")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleColorNumber", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
	Public Property fldScheduleColorNumber() As System.Nullable(Of Integer)
		Get
			Return Me._fldScheduleColorNumber
		End Get
		Set
			If (Me._fldScheduleColorNumber.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldScheduleColorNumber = value
				Me.SendPropertyChanged("fldScheduleColorNumber")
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
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPortalEventsCategoryID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
	Public Property fldPortalEventsCategoryID() As System.Nullable(Of Integer)
		Get
			Return Me._fldPortalEventsCategoryID
		End Get
		Set
			If (Me._fldPortalEventsCategoryID.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldPortalEventsCategoryID = value
				Me.SendPropertyChanged("fldPortalEventsCategoryID")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPortalAction", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
	Public Property fldPortalAction() As System.Nullable(Of Integer)
		Get
			Return Me._fldPortalAction
		End Get
		Set
			If (Me._fldPortalAction.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldPortalAction = value
				Me.SendPropertyChanged("fldPortalAction")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_TelerikColorID", DbType:="int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
	Public Property TelerikColorID() As System.Nullable(Of Integer)
		Get
			Return Me._TelerikColorID
		End Get
		Set
			If (Me._TelerikColorID.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._TelerikColorID = value
				Me.SendPropertyChanged("TelerikColorID")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAutoRecur", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
	Public Property fldAutoRecur() As System.Nullable(Of Boolean)
		Get
			Return Me._fldAutoRecur
		End Get
		Set
			If (Me._fldAutoRecur.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldAutoRecur = value
				Me.SendPropertyChanged("fldAutoRecur")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSortOrder", DbType:="float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
	Public Property fldSortOrder() As System.Nullable(Of Double)
		Get
			Return Me._fldSortOrder
		End Get
		Set
			If (Me._fldSortOrder.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldSortOrder = value
				Me.SendPropertyChanged("fldSortOrder")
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
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ScheduleOnly", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
	Public Property ScheduleOnly() As System.Nullable(Of Boolean)
		Get
			Return Me._ScheduleOnly
		End Get
		Set
			If (Me._ScheduleOnly.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._ScheduleOnly = value
				Me.SendPropertyChanged("ScheduleOnly")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ExcludeSchedule", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
	Public Property ExcludeSchedule() As System.Nullable(Of Boolean)
		Get
			Return Me._ExcludeSchedule
		End Get
		Set
			If (Me._ExcludeSchedule.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._ExcludeSchedule = value
				Me.SendPropertyChanged("ExcludeSchedule")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Name:="Private", Storage:="_Private", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
	Public Property [Private]() As System.Nullable(Of Boolean)
		Get
			Return Me._Private.Value
		End Get
		Set
			If (Me._Private.Value.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._Private.Value = value
				Me.SendPropertyChanged("[Private]")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PrivateStaffID", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
	Public Property PrivateStaffID() As String
		Get
			Return Me._PrivateStaffID.Value
		End Get
		Set
			If (String.Equals(Me._PrivateStaffID.Value, value) = false) Then
				Me.SendPropertyChanging
				Me._PrivateStaffID.Value = value
				Me.SendPropertyChanged("PrivateStaffID")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PermanentNote", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
	Public Property PermanentNote() As System.Nullable(Of Boolean)
		Get
			Return Me._PermanentNote.Value
		End Get
		Set
			If (Me._PermanentNote.Value.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._PermanentNote.Value = value
				Me.SendPropertyChanged("PermanentNote")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldShowOnPortal", DbType:="bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
	Public Property fldShowOnPortal() As System.Nullable(Of Boolean)
		Get
			Return Me._fldShowOnPortal
		End Get
		Set
			If (Me._fldShowOnPortal.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldShowOnPortal = value
				Me.SendPropertyChanged("fldShowOnPortal")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LongDescription", DbType:="nvarchar(255)", CanBeNull:=false, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
	Public Property LongDescription() As String
		Get
			Return Me._LongDescription
		End Get
		Set
			If (String.Equals(Me._LongDescription, value) = false) Then
				Me.SendPropertyChanging
				Me._LongDescription = value
				Me.SendPropertyChanged("LongDescription")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="valTblScheduleColor_tblSchedule", Storage:="_tblSchedules", ThisKey:="fldScheduleColorID", OtherKey:="fldScheduleTypeID")>  _
	Public Property tblSchedules() As Global.System.Data.Linq.EntitySet(Of tblSchedule)
		Get
			Return Me._tblSchedules
		End Get
		Set
			Me._tblSchedules.Assign(value)
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="valTblScheduleColor_tblToDo", Storage:="_tblToDos", ThisKey:="fldScheduleColorID", OtherKey:="fldEventTypeID")>  _
	Public Property tblToDos() As Global.System.Data.Linq.EntitySet(Of tblToDo)
		Get
			Return Me._tblToDos
		End Get
		Set
			Me._tblToDos.Assign(value)
		End Set
	End Property
	
	Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
	
	Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	
	Protected Overridable Sub SendPropertyChanging()
		If ((Me.PropertyChangingEvent Is Nothing)  _
					= false) Then
			RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
		End If
	End Sub
	
	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
		If ((Me.PropertyChangedEvent Is Nothing)  _
					= false) Then
			RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
		End If
	End Sub
	
	Private Sub attach_tblSchedules(ByVal entity As tblSchedule)
		Me.SendPropertyChanging
		entity.valTblScheduleColor = Me
	End Sub
	
	Private Sub detach_tblSchedules(ByVal entity As tblSchedule)
		Me.SendPropertyChanging
		entity.valTblScheduleColor = Nothing
	End Sub
	
	Private Sub attach_tblToDos(ByVal entity As tblToDo)
		Me.SendPropertyChanging
		entity.valTblScheduleColor = Me
	End Sub
	
	Private Sub detach_tblToDos(ByVal entity As tblToDo)
		Me.SendPropertyChanging
		entity.valTblScheduleColor = Nothing
	End Sub
End Class

<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.valTblStates")>  _
Public Class valTblState
	Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
	
	Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
	
	Private _StateID As Integer
	
	Private _State_Province As String
	
	Private _StateName As String
	
	Private _NeedsAttention As System.Nullable(Of Boolean)
	
	Private _CountryID As System.Nullable(Of Integer)
	
	<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
	Public Sub New()
		MyBase.New
	End Sub
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_StateID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
	Public Property StateID() As Integer
		Get
			Return Me._StateID
		End Get
		Set
			If ((Me._StateID = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._StateID = value
				Me.SendPropertyChanged("StateID")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Name:="[State/Province]", Storage:="_State_Province", DbType:="NVarChar(30)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
	Public Property State_Province() As String
		Get
			Return Me._State_Province
		End Get
		Set
			If (String.Equals(Me._State_Province, value) = false) Then
				Me.SendPropertyChanging
				Me._State_Province = value
				Me.SendPropertyChanged("State_Province")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_StateName", DbType:="nvarchar(255)", CanBeNull:=false, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
	Public Property StateName() As String
		Get
			Return Me._StateName
		End Get
		Set
			If (String.Equals(Me._StateName, value) = false) Then
				Me.SendPropertyChanging
				Me._StateName = value
				Me.SendPropertyChanged("StateName")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_NeedsAttention", DbType:="bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
	Public Property NeedsAttention() As System.Nullable(Of Boolean)
		Get
			Return Me._NeedsAttention
		End Get
		Set
			If (Me._NeedsAttention.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._NeedsAttention = value
				Me.SendPropertyChanged("NeedsAttention")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CountryID", DbType:="int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
	Public Property CountryID() As System.Nullable(Of Integer)
		Get
			Return Me._CountryID
		End Get
		Set
			If (Me._CountryID.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._CountryID = value
				Me.SendPropertyChanged("CountryID")
			End If
		End Set
	End Property
	
	Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
	
	Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	
	Protected Overridable Sub SendPropertyChanging()
		If ((Me.PropertyChangingEvent Is Nothing)  _
					= false) Then
			RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
		End If
	End Sub
	
	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
		If ((Me.PropertyChangedEvent Is Nothing)  _
					= false) Then
			RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
		End If
	End Sub
End Class
