<Global.System.Data.Linq.Mapping.TableAttribute()>  _
Public Class tblInvoiceNumberRanges
	Implements System.ComponentModel.INotifyPropertyChanging
	Implements System.ComponentModel.INotifyPropertyChanged
	
	
	Private _RangeID As Integer
	
	Private _BeginningNumber As System.Nullable(Of Integer)
	
	Private _EndingNumber As System.Nullable(Of Integer)
	
	Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
	
	Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	
	Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
	
	Public Sub New()
		MyBase.New
	End Sub
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_RangeID", DbType:="int", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
	Public Property RangeID() As Integer
		Get
			Return Me._RangeID
		End Get
		Set
			If ((Me._RangeID = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._RangeID = value
				Me.SendPropertyChanged("RangeID")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_BeginningNumber", DbType:="int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
	Public Property BeginningNumber() As System.Nullable(Of Integer)
		Get
			Return Me._BeginningNumber
		End Get
		Set
			If (Me._BeginningNumber.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._BeginningNumber = value
				Me.SendPropertyChanged("BeginningNumber")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_EndingNumber", DbType:="int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
	Public Property EndingNumber() As System.Nullable(Of Integer)
		Get
			Return Me._EndingNumber
		End Get
		Set
			If (Me._EndingNumber.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._EndingNumber = value
				Me.SendPropertyChanged("EndingNumber")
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
