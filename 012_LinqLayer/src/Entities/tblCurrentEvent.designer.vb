Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblCurrentEvents. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblCurrentEvents")>  _
Partial Public Class tblCurrentEvent
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldEventID As Integer
    
    Private _fldActivityListDate As System.Nullable(Of Date)
    
    Private _fldBudgetHours As System.Nullable(Of Double)
    
    Private _fldCompanyName As String
    
    Private _fldCompletedFromActivityList As System.Nullable(Of Boolean)
    
    Private _fldContactID As System.Nullable(Of Integer)
    
    Private _fldDate As System.Nullable(Of Date)
    
    Private _fldDesc As String
    
    Private _fldDismissed As System.Nullable(Of Boolean)
    
    Private _fldDisplayBalloonInEventManager As System.Nullable(Of Boolean)
    
    Private _fldDone As System.Nullable(Of Boolean)
    
    Private _fldEmployeeID As System.Nullable(Of Integer)
    
    Private _fldEntryID As String
    
    Private _fldEstimateQuarter As System.Nullable(Of Integer)
    
    Private _fldEventFrom As String
    
    Private _fldEventNotes As String
    
    Private _fldEventTypeID As System.Nullable(Of Integer)
    
    Private _fldID As System.Nullable(Of Integer)
    
    Private _fldPopupOption As System.Nullable(Of Integer)
    
    Private _fldPopupSnoozeInterval As System.Nullable(Of Integer)
    
    Private _fldPopupSnoozeUnits As System.Nullable(Of Integer)
    
    Private _fldPriority As System.Nullable(Of Integer)
    
    Private _fldReminderDate As System.Nullable(Of Date)
    
    Private _fldTime As System.Nullable(Of Date)
    
    Private _fldUnread As System.Nullable(Of Boolean)
    
    Private _fldCreatedDate As System.Nullable(Of Date)
    
    Private _tblEmployee As System.Data.Linq.EntityRef(Of tblEmployee)
    
    Public Sub New()
        MyBase.New
        Me._tblEmployee = CType(Nothing, System.Data.Linq.EntityRef(Of tblEmployee))
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEventID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEventID() As Integer
        Get
            Return Me._fldEventID
        End Get
        Set
            If ((Me._fldEventID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldEventID = value
                Me.SendPropertyChanged("fldEventID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldActivityListDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldActivityListDate() As System.Nullable(Of Date)
        Get
            Return Me._fldActivityListDate
        End Get
        Set
            If (Me._fldActivityListDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldActivityListDate = value
                Me.SendPropertyChanged("fldActivityListDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldBudgetHours", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldBudgetHours() As System.Nullable(Of Double)
        Get
            Return Me._fldBudgetHours
        End Get
        Set
            If (Me._fldBudgetHours.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldBudgetHours = value
                Me.SendPropertyChanged("fldBudgetHours")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCompanyName", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCompanyName() As String
        Get
            Return Me._fldCompanyName
        End Get
        Set
            If (String.Equals(Me._fldCompanyName, value) = false) Then
                Me.SendPropertyChanging
                Me._fldCompanyName = value
                Me.SendPropertyChanged("fldCompanyName")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCompletedFromActivityList", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCompletedFromActivityList() As System.Nullable(Of Boolean)
        Get
            Return Me._fldCompletedFromActivityList
        End Get
        Set
            If (Me._fldCompletedFromActivityList.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCompletedFromActivityList = value
                Me.SendPropertyChanged("fldCompletedFromActivityList")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldContactID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldContactID() As System.Nullable(Of Integer)
        Get
            Return Me._fldContactID
        End Get
        Set
            If (Me._fldContactID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldContactID = value
                Me.SendPropertyChanged("fldContactID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDate() As System.Nullable(Of Date)
        Get
            Return Me._fldDate
        End Get
        Set
            If (Me._fldDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDate = value
                Me.SendPropertyChanged("fldDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDesc", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDesc() As String
        Get
            Return Me._fldDesc
        End Get
        Set
            If (String.Equals(Me._fldDesc, value) = false) Then
                Me.SendPropertyChanging
                Me._fldDesc = value
                Me.SendPropertyChanged("fldDesc")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDismissed", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDismissed() As System.Nullable(Of Boolean)
        Get
            Return Me._fldDismissed
        End Get
        Set
            If (Me._fldDismissed.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDismissed = value
                Me.SendPropertyChanged("fldDismissed")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDisplayBalloonInEventManager", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDisplayBalloonInEventManager() As System.Nullable(Of Boolean)
        Get
            Return Me._fldDisplayBalloonInEventManager
        End Get
        Set
            If (Me._fldDisplayBalloonInEventManager.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDisplayBalloonInEventManager = value
                Me.SendPropertyChanged("fldDisplayBalloonInEventManager")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDone", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDone() As System.Nullable(Of Boolean)
        Get
            Return Me._fldDone
        End Get
        Set
            If (Me._fldDone.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDone = value
                Me.SendPropertyChanged("fldDone")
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
                If Me._tblEmployee.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException
                End If
                Me.SendPropertyChanging
                Me._fldEmployeeID = value
                Me.SendPropertyChanged("fldEmployeeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEntryID", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEntryID() As String
        Get
            Return Me._fldEntryID
        End Get
        Set
            If (String.Equals(Me._fldEntryID, value) = false) Then
                Me.SendPropertyChanging
                Me._fldEntryID = value
                Me.SendPropertyChanged("fldEntryID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEstimateQuarter", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEstimateQuarter() As System.Nullable(Of Integer)
        Get
            Return Me._fldEstimateQuarter
        End Get
        Set
            If (Me._fldEstimateQuarter.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEstimateQuarter = value
                Me.SendPropertyChanged("fldEstimateQuarter")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEventFrom", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEventFrom() As String
        Get
            Return Me._fldEventFrom
        End Get
        Set
            If (String.Equals(Me._fldEventFrom, value) = false) Then
                Me.SendPropertyChanging
                Me._fldEventFrom = value
                Me.SendPropertyChanged("fldEventFrom")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEventNotes", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEventNotes() As String
        Get
            Return Me._fldEventNotes
        End Get
        Set
            If (String.Equals(Me._fldEventNotes, value) = false) Then
                Me.SendPropertyChanging
                Me._fldEventNotes = value
                Me.SendPropertyChanged("fldEventNotes")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEventTypeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEventTypeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldEventTypeID
        End Get
        Set
            If (Me._fldEventTypeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEventTypeID = value
                Me.SendPropertyChanged("fldEventTypeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldID() As System.Nullable(Of Integer)
        Get
            Return Me._fldID
        End Get
        Set
            If (Me._fldID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldID = value
                Me.SendPropertyChanged("fldID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPopupOption", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPopupOption() As System.Nullable(Of Integer)
        Get
            Return Me._fldPopupOption
        End Get
        Set
            If (Me._fldPopupOption.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPopupOption = value
                Me.SendPropertyChanged("fldPopupOption")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPopupSnoozeInterval", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPopupSnoozeInterval() As System.Nullable(Of Integer)
        Get
            Return Me._fldPopupSnoozeInterval
        End Get
        Set
            If (Me._fldPopupSnoozeInterval.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPopupSnoozeInterval = value
                Me.SendPropertyChanged("fldPopupSnoozeInterval")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPopupSnoozeUnits", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPopupSnoozeUnits() As System.Nullable(Of Integer)
        Get
            Return Me._fldPopupSnoozeUnits
        End Get
        Set
            If (Me._fldPopupSnoozeUnits.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPopupSnoozeUnits = value
                Me.SendPropertyChanged("fldPopupSnoozeUnits")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPriority", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPriority() As System.Nullable(Of Integer)
        Get
            Return Me._fldPriority
        End Get
        Set
            If (Me._fldPriority.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPriority = value
                Me.SendPropertyChanged("fldPriority")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldReminderDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldReminderDate() As System.Nullable(Of Date)
        Get
            Return Me._fldReminderDate
        End Get
        Set
            If (Me._fldReminderDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldReminderDate = value
                Me.SendPropertyChanged("fldReminderDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTime", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTime() As System.Nullable(Of Date)
        Get
            Return Me._fldTime
        End Get
        Set
            If (Me._fldTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTime = value
                Me.SendPropertyChanged("fldTime")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldUnread", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldUnread() As System.Nullable(Of Boolean)
        Get
            Return Me._fldUnread
        End Get
        Set
            If (Me._fldUnread.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldUnread = value
                Me.SendPropertyChanged("fldUnread")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCreatedDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCreatedDate() As System.Nullable(Of Date)
        Get
            Return Me._fldCreatedDate
        End Get
        Set
            If (Me._fldCreatedDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCreatedDate = value
                Me.SendPropertyChanged("fldCreatedDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="tblEmployee_tblCurrentEvent", Storage:="_tblEmployee", ThisKey:="fldEmployeeID", OtherKey:="fldEmployeeID", IsForeignKey:=true)>  _
    Public Property tblEmployee() As tblEmployee
        Get
            Return Me._tblEmployee.Entity
        End Get
        Set
            Dim previousValue As tblEmployee = Me._tblEmployee.Entity
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._tblEmployee.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                Me._tblEmployee.Entity = value
                If ((value Is Nothing)  _
                            = false) Then
                    Me._fldEmployeeID = value.fldEmployeeID
                Else
                    Me._fldEmployeeID = CType(Nothing, System.Nullable(Of Integer))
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
            RaiseEvent PropertyChanging(Me, tblCurrentEvent.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
