Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblProjectStatus. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblProjectStatus")>  _
Partial Public Class tblProjectStatus
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldStatusID As Integer
    
    Private _BudgetRate As System.Nullable(Of Double)
    
    Private _CanAssign As System.Nullable(Of Boolean)
    
    Private _CostDollars As System.Nullable(Of Double)
    
    Private _ModifiedByID As System.Nullable(Of Integer)
    
    Private _ModifiedDate As System.Nullable(Of Date)
    
    Private _OriginalTimeEstimate As System.Nullable(Of Double)
    
    Private _WorkCodeID As System.Nullable(Of Integer)
    
    Private _fldCreatedDate As System.Nullable(Of Date)
    
    Private _fldPriority As System.Nullable(Of Integer)
    
    Private _fldSentToTimeCard As System.Nullable(Of Boolean)
    
    Private _fldStatusActualDollars As System.Nullable(Of Double)
    
    Private _fldStatusBeginDate As System.Nullable(Of Date)
    
    Private _fldStatusBeginTime As System.Nullable(Of Date)
    
    Private _fldStatusBudgetDollars As System.Nullable(Of Double)
    
    Private _fldStatusBudgetHours As System.Nullable(Of Double)
    
    Private _fldStatusCaseFlag As System.Nullable(Of Boolean)
    
    Private _fldStatusCompleted As System.Nullable(Of Boolean)
    
    Private _fldStatusCompletedBy As System.Nullable(Of Integer)
    
    Private _fldStatusCompletedDate As System.Nullable(Of Date)
    
    Private _fldStatusCreatedByID As System.Nullable(Of Integer)
    
    Private _fldStatusDescriptionID As System.Nullable(Of Integer)
    
    Private _fldStatusEmployeeID As System.Nullable(Of Integer)
    
    Private _fldStatusEndDate As System.Nullable(Of Date)
    
    Private _fldStatusEndTime As System.Nullable(Of Date)
    
    Private _fldStatusLocationID As System.Nullable(Of Integer)
    
    Private _fldStatusNote As String
    
    Private _fldStatusPopup As System.Nullable(Of Boolean)
    
    Private _fldStatusPopupValue As System.Nullable(Of Integer)
    
    Private _fldStatusReminderOn As System.Nullable(Of Boolean)
    
    Private _fldStatusReminderUnit As System.Nullable(Of Integer)
    
    Private _fldStatusReminderValue As System.Nullable(Of Integer)
    
    Private _fldStatusReturnVersion As String
    
    Private _fldStatusTimeActual As System.Nullable(Of Double)
    
    Private _fldStatusTimeEstimate As System.Nullable(Of Double)
    
    Private _fldStatusXerox As System.Nullable(Of Boolean)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStatusID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStatusID() As Integer
        Get
            Return Me._fldStatusID
        End Get
        Set
            If ((Me._fldStatusID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldStatusID = value
                Me.SendPropertyChanged("fldStatusID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_BudgetRate", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property BudgetRate() As System.Nullable(Of Double)
        Get
            Return Me._BudgetRate
        End Get
        Set
            If (Me._BudgetRate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._BudgetRate = value
                Me.SendPropertyChanged("BudgetRate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CanAssign", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property CanAssign() As System.Nullable(Of Boolean)
        Get
            Return Me._CanAssign
        End Get
        Set
            If (Me._CanAssign.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._CanAssign = value
                Me.SendPropertyChanged("CanAssign")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CostDollars", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property CostDollars() As System.Nullable(Of Double)
        Get
            Return Me._CostDollars
        End Get
        Set
            If (Me._CostDollars.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._CostDollars = value
                Me.SendPropertyChanged("CostDollars")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ModifiedByID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ModifiedByID() As System.Nullable(Of Integer)
        Get
            Return Me._ModifiedByID
        End Get
        Set
            If (Me._ModifiedByID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ModifiedByID = value
                Me.SendPropertyChanged("ModifiedByID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ModifiedDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ModifiedDate() As System.Nullable(Of Date)
        Get
            Return Me._ModifiedDate
        End Get
        Set
            If (Me._ModifiedDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ModifiedDate = value
                Me.SendPropertyChanged("ModifiedDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_OriginalTimeEstimate", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property OriginalTimeEstimate() As System.Nullable(Of Double)
        Get
            Return Me._OriginalTimeEstimate
        End Get
        Set
            If (Me._OriginalTimeEstimate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._OriginalTimeEstimate = value
                Me.SendPropertyChanged("OriginalTimeEstimate")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSentToTimeCard", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldSentToTimeCard() As System.Nullable(Of Boolean)
        Get
            Return Me._fldSentToTimeCard
        End Get
        Set
            If (Me._fldSentToTimeCard.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldSentToTimeCard = value
                Me.SendPropertyChanged("fldSentToTimeCard")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStatusActualDollars", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStatusActualDollars() As System.Nullable(Of Double)
        Get
            Return Me._fldStatusActualDollars
        End Get
        Set
            If (Me._fldStatusActualDollars.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStatusActualDollars = value
                Me.SendPropertyChanged("fldStatusActualDollars")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStatusBeginDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStatusBeginDate() As System.Nullable(Of Date)
        Get
            Return Me._fldStatusBeginDate
        End Get
        Set
            If (Me._fldStatusBeginDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStatusBeginDate = value
                Me.SendPropertyChanged("fldStatusBeginDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStatusBeginTime", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStatusBeginTime() As System.Nullable(Of Date)
        Get
            Return Me._fldStatusBeginTime
        End Get
        Set
            If (Me._fldStatusBeginTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStatusBeginTime = value
                Me.SendPropertyChanged("fldStatusBeginTime")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStatusBudgetDollars", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStatusBudgetDollars() As System.Nullable(Of Double)
        Get
            Return Me._fldStatusBudgetDollars
        End Get
        Set
            If (Me._fldStatusBudgetDollars.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStatusBudgetDollars = value
                Me.SendPropertyChanged("fldStatusBudgetDollars")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStatusBudgetHours", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStatusBudgetHours() As System.Nullable(Of Double)
        Get
            Return Me._fldStatusBudgetHours
        End Get
        Set
            If (Me._fldStatusBudgetHours.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStatusBudgetHours = value
                Me.SendPropertyChanged("fldStatusBudgetHours")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStatusCaseFlag", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStatusCaseFlag() As System.Nullable(Of Boolean)
        Get
            Return Me._fldStatusCaseFlag
        End Get
        Set
            If (Me._fldStatusCaseFlag.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStatusCaseFlag = value
                Me.SendPropertyChanged("fldStatusCaseFlag")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStatusCompleted", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStatusCompleted() As System.Nullable(Of Boolean)
        Get
            Return Me._fldStatusCompleted
        End Get
        Set
            If (Me._fldStatusCompleted.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStatusCompleted = value
                Me.SendPropertyChanged("fldStatusCompleted")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStatusCompletedBy", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStatusCompletedBy() As System.Nullable(Of Integer)
        Get
            Return Me._fldStatusCompletedBy
        End Get
        Set
            If (Me._fldStatusCompletedBy.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStatusCompletedBy = value
                Me.SendPropertyChanged("fldStatusCompletedBy")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStatusCompletedDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStatusCompletedDate() As System.Nullable(Of Date)
        Get
            Return Me._fldStatusCompletedDate
        End Get
        Set
            If (Me._fldStatusCompletedDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStatusCompletedDate = value
                Me.SendPropertyChanged("fldStatusCompletedDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStatusCreatedByID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStatusCreatedByID() As System.Nullable(Of Integer)
        Get
            Return Me._fldStatusCreatedByID
        End Get
        Set
            If (Me._fldStatusCreatedByID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStatusCreatedByID = value
                Me.SendPropertyChanged("fldStatusCreatedByID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStatusDescriptionID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStatusDescriptionID() As System.Nullable(Of Integer)
        Get
            Return Me._fldStatusDescriptionID
        End Get
        Set
            If (Me._fldStatusDescriptionID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStatusDescriptionID = value
                Me.SendPropertyChanged("fldStatusDescriptionID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStatusEmployeeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStatusEmployeeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldStatusEmployeeID
        End Get
        Set
            If (Me._fldStatusEmployeeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStatusEmployeeID = value
                Me.SendPropertyChanged("fldStatusEmployeeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStatusEndDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStatusEndDate() As System.Nullable(Of Date)
        Get
            Return Me._fldStatusEndDate
        End Get
        Set
            If (Me._fldStatusEndDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStatusEndDate = value
                Me.SendPropertyChanged("fldStatusEndDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStatusEndTime", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStatusEndTime() As System.Nullable(Of Date)
        Get
            Return Me._fldStatusEndTime
        End Get
        Set
            If (Me._fldStatusEndTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStatusEndTime = value
                Me.SendPropertyChanged("fldStatusEndTime")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStatusLocationID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStatusLocationID() As System.Nullable(Of Integer)
        Get
            Return Me._fldStatusLocationID
        End Get
        Set
            If (Me._fldStatusLocationID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStatusLocationID = value
                Me.SendPropertyChanged("fldStatusLocationID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStatusNote", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStatusNote() As String
        Get
            Return Me._fldStatusNote
        End Get
        Set
            If (String.Equals(Me._fldStatusNote, value) = false) Then
                Me.SendPropertyChanging
                Me._fldStatusNote = value
                Me.SendPropertyChanged("fldStatusNote")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStatusPopup", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStatusPopup() As System.Nullable(Of Boolean)
        Get
            Return Me._fldStatusPopup
        End Get
        Set
            If (Me._fldStatusPopup.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStatusPopup = value
                Me.SendPropertyChanged("fldStatusPopup")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStatusPopupValue", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStatusPopupValue() As System.Nullable(Of Integer)
        Get
            Return Me._fldStatusPopupValue
        End Get
        Set
            If (Me._fldStatusPopupValue.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStatusPopupValue = value
                Me.SendPropertyChanged("fldStatusPopupValue")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStatusReminderOn", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStatusReminderOn() As System.Nullable(Of Boolean)
        Get
            Return Me._fldStatusReminderOn
        End Get
        Set
            If (Me._fldStatusReminderOn.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStatusReminderOn = value
                Me.SendPropertyChanged("fldStatusReminderOn")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStatusReminderUnit", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStatusReminderUnit() As System.Nullable(Of Integer)
        Get
            Return Me._fldStatusReminderUnit
        End Get
        Set
            If (Me._fldStatusReminderUnit.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStatusReminderUnit = value
                Me.SendPropertyChanged("fldStatusReminderUnit")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStatusReminderValue", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStatusReminderValue() As System.Nullable(Of Integer)
        Get
            Return Me._fldStatusReminderValue
        End Get
        Set
            If (Me._fldStatusReminderValue.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStatusReminderValue = value
                Me.SendPropertyChanged("fldStatusReminderValue")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStatusReturnVersion", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStatusReturnVersion() As String
        Get
            Return Me._fldStatusReturnVersion
        End Get
        Set
            If (String.Equals(Me._fldStatusReturnVersion, value) = false) Then
                Me.SendPropertyChanging
                Me._fldStatusReturnVersion = value
                Me.SendPropertyChanged("fldStatusReturnVersion")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStatusTimeActual", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStatusTimeActual() As System.Nullable(Of Double)
        Get
            Return Me._fldStatusTimeActual
        End Get
        Set
            If (Me._fldStatusTimeActual.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStatusTimeActual = value
                Me.SendPropertyChanged("fldStatusTimeActual")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStatusTimeEstimate", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStatusTimeEstimate() As System.Nullable(Of Double)
        Get
            Return Me._fldStatusTimeEstimate
        End Get
        Set
            If (Me._fldStatusTimeEstimate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStatusTimeEstimate = value
                Me.SendPropertyChanged("fldStatusTimeEstimate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStatusXerox", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStatusXerox() As System.Nullable(Of Boolean)
        Get
            Return Me._fldStatusXerox
        End Get
        Set
            If (Me._fldStatusXerox.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStatusXerox = value
                Me.SendPropertyChanged("fldStatusXerox")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, tblProjectStatus.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
