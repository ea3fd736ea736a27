Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblProject. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblProject")>  _
Partial Public Class tblProject
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldProjectID As Integer
    
    Private _NoAssignmentTimeCardPrompts As System.Nullable(Of Boolean)
    
    Private _NotUnprocessedActivityListDays As System.Nullable(Of Integer)
    
    Private _NotUnprocessedPopupDays As System.Nullable(Of Integer)
    
    Private _PortalID As System.Nullable(Of Integer)
    
    Private _StaffInChargeID As System.Nullable(Of Integer)
    
    Private _UseProjectFeeInBudget As System.Nullable(Of Boolean)
    
    Private _fldActivityListDeliveryRedAlert As System.Nullable(Of Integer)
    
    Private _fldActivityListDeliveryYellowAlert As System.Nullable(Of Integer)
    
    Private _fldActualRetailDollars As System.Nullable(Of Double)
    
    Private _fldCostAlertRedDismissed As System.Nullable(Of Boolean)
    
    Private _fldCostAlertYellowDismissed As System.Nullable(Of Boolean)
    
    Private _fldCreatedDate As System.Nullable(Of Date)
    
    Private _fldCreatedDateTime As System.Nullable(Of Date)
    
    Private _fldCurrentStatusCreatedByID As System.Nullable(Of Integer)
    
    Private _fldCurrentStatusLocationID As System.Nullable(Of Integer)
    
    Private _fldCurrentStatusRepID As System.Nullable(Of Integer)
    
    Private _fldDeliveryAlertRedDismissed As System.Nullable(Of Boolean)
    
    Private _fldDeliveryAlertYellowDismissed As System.Nullable(Of Boolean)
    
    Private _fldEstimateRetailDollars As System.Nullable(Of Double)
    
    Private _fldHoursAlertRedDismissed As System.Nullable(Of Boolean)
    
    Private _fldHoursAlertYellowDismissed As System.Nullable(Of Boolean)
    
    Private _fldLastYearCost As System.Nullable(Of Double)
    
    Private _fldLastYearDeliveryDifference As System.Nullable(Of Integer)
    
    Private _fldLastYearFee As System.Nullable(Of Double)
    
    Private _fldLastYearHours As System.Nullable(Of Double)
    
    Private _fldLastYearProjectID As System.Nullable(Of Integer)
    
    Private _fldModifiedBy As System.Nullable(Of Integer)
    
    Private _fldModifiedDate As System.Nullable(Of Date)
    
    Private _fldPriceAlertRedDismissed As System.Nullable(Of Boolean)
    
    Private _fldPriceAlertYellowDismissed As System.Nullable(Of Boolean)
    
    Private _fldPriority As System.Nullable(Of Integer)
    
    Private _fldProjDesc As String
    
    Private _fldProjecStatustNotUnprocessedTaskListOn As System.Nullable(Of Boolean)
    
    Private _fldProjecStatustUnprocessedTaskListOn As System.Nullable(Of Boolean)
    
    Private _fldProjecStatustUnprocessedTaskListValue As System.Nullable(Of Integer)
    
    Private _fldProject1stCustShippingID As System.Nullable(Of Integer)
    
    Private _fldProject1stExtention As System.Nullable(Of Boolean)
    
    Private _fldProject1stExtentionCustDate As System.Nullable(Of Date)
    
    Private _fldProject1stExtentionDueDate As System.Nullable(Of Date)
    
    Private _fldProject1stExtentionGovtDate As System.Nullable(Of Date)
    
    Private _fldProject1stGovtShippingID As System.Nullable(Of Integer)
    
    Private _fldProject2ndCustShippingID As System.Nullable(Of Integer)
    
    Private _fldProject2ndExtention As System.Nullable(Of Boolean)
    
    Private _fldProject2ndExtentionCustDate As System.Nullable(Of Date)
    
    Private _fldProject2ndExtentionDueDate As System.Nullable(Of Date)
    
    Private _fldProject2ndExtentionGovtDate As System.Nullable(Of Date)
    
    Private _fldProject2ndGovtShippingID As System.Nullable(Of Integer)
    
    Private _fldProjectActivityListRed As System.Nullable(Of Boolean)
    
    Private _fldProjectActivityListRedCost As System.Nullable(Of Double)
    
    Private _fldProjectActivityListRedCostStaff As System.Nullable(Of Integer)
    
    Private _fldProjectActivityListRedHour As System.Nullable(Of Double)
    
    Private _fldProjectActivityListRedPrice As System.Nullable(Of Double)
    
    Private _fldProjectActivityListRedPriceStaff As System.Nullable(Of Integer)
    
    Private _fldProjectActivityListYellow As System.Nullable(Of Boolean)
    
    Private _fldProjectActivityListYellowCost As System.Nullable(Of Double)
    
    Private _fldProjectActivityListYellowCostStaff As System.Nullable(Of Integer)
    
    Private _fldProjectActivityListYellowHour As System.Nullable(Of Double)
    
    Private _fldProjectActivityListYellowPrice As System.Nullable(Of Double)
    
    Private _fldProjectActivityListYellowPriceStaff As System.Nullable(Of Integer)
    
    Private _fldProjectActualDollars As System.Nullable(Of Double)
    
    Private _fldProjectActualHours As System.Nullable(Of Double)
    
    Private _fldProjectAlias As String
    
    Private _fldProjectBudgetDollars As System.Nullable(Of Double)
    
    Private _fldProjectBudgetHours As System.Nullable(Of Double)
    
    Private _fldProjectCompleteDate As System.Nullable(Of Date)
    
    Private _fldProjectCompleteRepID As System.Nullable(Of Integer)
    
    Private _fldProjectCompleted As System.Nullable(Of Boolean)
    
    Private _fldProjectContact As String
    
    Private _fldProjectContactID As System.Nullable(Of Integer)
    
    Private _fldProjectCreatedByID As System.Nullable(Of Integer)
    
    Private _fldProjectCurrentStatusID As System.Nullable(Of Integer)
    
    Private _fldProjectCustDate As System.Nullable(Of Date)
    
    Private _fldProjectCustShippingID As System.Nullable(Of Integer)
    
    Private _fldProjectDeliveryNote As String
    
    Private _fldProjectDescriptionID As System.Nullable(Of Integer)
    
    Private _fldProjectDueDate As System.Nullable(Of Date)
    
    Private _fldProjectEmployeeID As System.Nullable(Of Integer)
    
    Private _fldProjectGovtDate As System.Nullable(Of Date)
    
    Private _fldProjectGovtShippingID As System.Nullable(Of Integer)
    
    Private _fldProjectNote As String
    
    Private _fldProjectPopUpReminderRedCost As System.Nullable(Of Double)
    
    Private _fldProjectPopUpReminderRedHour As System.Nullable(Of Double)
    
    Private _fldProjectPopUpReminderRedPrice As System.Nullable(Of Double)
    
    Private _fldProjectPopup As System.Nullable(Of Boolean)
    
    Private _fldProjectPopupReminderRed As System.Nullable(Of Boolean)
    
    Private _fldProjectPopupReminderYellow As System.Nullable(Of Boolean)
    
    Private _fldProjectPopupReminderYellowCost As System.Nullable(Of Double)
    
    Private _fldProjectPopupReminderYellowHour As System.Nullable(Of Double)
    
    Private _fldProjectPopupReminderYellowPrice As System.Nullable(Of Double)
    
    Private _fldProjectPopupValue As System.Nullable(Of Integer)
    
    Private _fldProjectRateID As System.Nullable(Of Integer)
    
    Private _fldProjectReRunNumber As System.Nullable(Of Integer)
    
    Private _fldProjectReceivedDate As System.Nullable(Of Date)
    
    Private _fldProjectReminderOn As System.Nullable(Of Boolean)
    
    Private _fldProjectReminderValue As System.Nullable(Of Integer)
    
    Private _fldProjectStatusNotUnprocessedPopupOn As System.Nullable(Of Boolean)
    
    Private _fldProjectStatusUnprocessedPopupOn As System.Nullable(Of Boolean)
    
    Private _fldProjectStatusUnprocessedPopupValue As System.Nullable(Of Integer)
    
    Private _fldProjectType As System.Nullable(Of Integer)
    
    Private _fldProjectYear As System.Nullable(Of Integer)
    
    Private _fldPromisedDate As System.Nullable(Of Date)
    
    Private _fldReminderDeliveryRedAlert As System.Nullable(Of Integer)
    
    Private _fldReminderDeliveryYellowAlert As System.Nullable(Of Integer)
    
    Private _fldStaff1st As System.Nullable(Of Integer)
    
    Private _fldStaff2nd As System.Nullable(Of Integer)
    
    Private _fldStaff3rd As System.Nullable(Of Integer)
    
    Private _fldStaffEstimateHours As System.Nullable(Of Double)
    
    Private _fldYear As System.Nullable(Of Integer)
    
    Private _tblProjectStatusRelations As System.Data.Linq.EntitySet(Of tblProjectStatusRelation)
    
    Private _valTblProjectDescription As System.Data.Linq.EntityRef(Of valTblProjectDescription)
    
    Public Sub New()
        MyBase.New
        Me._tblProjectStatusRelations = New System.Data.Linq.EntitySet(Of tblProjectStatusRelation)()
        Me._valTblProjectDescription = CType(Nothing, System.Data.Linq.EntityRef(Of valTblProjectDescription))
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectID() As Integer
        Get
            Return Me._fldProjectID
        End Get
        Set
            If ((Me._fldProjectID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldProjectID = value
                Me.SendPropertyChanged("fldProjectID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_NoAssignmentTimeCardPrompts", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property NoAssignmentTimeCardPrompts() As System.Nullable(Of Boolean)
        Get
            Return Me._NoAssignmentTimeCardPrompts
        End Get
        Set
            If (Me._NoAssignmentTimeCardPrompts.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._NoAssignmentTimeCardPrompts = value
                Me.SendPropertyChanged("NoAssignmentTimeCardPrompts")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_NotUnprocessedActivityListDays", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property NotUnprocessedActivityListDays() As System.Nullable(Of Integer)
        Get
            Return Me._NotUnprocessedActivityListDays
        End Get
        Set
            If (Me._NotUnprocessedActivityListDays.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._NotUnprocessedActivityListDays = value
                Me.SendPropertyChanged("NotUnprocessedActivityListDays")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_NotUnprocessedPopupDays", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property NotUnprocessedPopupDays() As System.Nullable(Of Integer)
        Get
            Return Me._NotUnprocessedPopupDays
        End Get
        Set
            If (Me._NotUnprocessedPopupDays.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._NotUnprocessedPopupDays = value
                Me.SendPropertyChanged("NotUnprocessedPopupDays")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PortalID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PortalID() As System.Nullable(Of Integer)
        Get
            Return Me._PortalID
        End Get
        Set
            If (Me._PortalID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._PortalID = value
                Me.SendPropertyChanged("PortalID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_StaffInChargeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property StaffInChargeID() As System.Nullable(Of Integer)
        Get
            Return Me._StaffInChargeID
        End Get
        Set
            If (Me._StaffInChargeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._StaffInChargeID = value
                Me.SendPropertyChanged("StaffInChargeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_UseProjectFeeInBudget", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property UseProjectFeeInBudget() As System.Nullable(Of Boolean)
        Get
            Return Me._UseProjectFeeInBudget
        End Get
        Set
            If (Me._UseProjectFeeInBudget.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._UseProjectFeeInBudget = value
                Me.SendPropertyChanged("UseProjectFeeInBudget")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldActivityListDeliveryRedAlert", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldActivityListDeliveryRedAlert() As System.Nullable(Of Integer)
        Get
            Return Me._fldActivityListDeliveryRedAlert
        End Get
        Set
            If (Me._fldActivityListDeliveryRedAlert.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldActivityListDeliveryRedAlert = value
                Me.SendPropertyChanged("fldActivityListDeliveryRedAlert")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldActivityListDeliveryYellowAlert", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldActivityListDeliveryYellowAlert() As System.Nullable(Of Integer)
        Get
            Return Me._fldActivityListDeliveryYellowAlert
        End Get
        Set
            If (Me._fldActivityListDeliveryYellowAlert.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldActivityListDeliveryYellowAlert = value
                Me.SendPropertyChanged("fldActivityListDeliveryYellowAlert")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldActualRetailDollars", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldActualRetailDollars() As System.Nullable(Of Double)
        Get
            Return Me._fldActualRetailDollars
        End Get
        Set
            If (Me._fldActualRetailDollars.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldActualRetailDollars = value
                Me.SendPropertyChanged("fldActualRetailDollars")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCostAlertRedDismissed", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCostAlertRedDismissed() As System.Nullable(Of Boolean)
        Get
            Return Me._fldCostAlertRedDismissed
        End Get
        Set
            If (Me._fldCostAlertRedDismissed.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCostAlertRedDismissed = value
                Me.SendPropertyChanged("fldCostAlertRedDismissed")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCostAlertYellowDismissed", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCostAlertYellowDismissed() As System.Nullable(Of Boolean)
        Get
            Return Me._fldCostAlertYellowDismissed
        End Get
        Set
            If (Me._fldCostAlertYellowDismissed.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCostAlertYellowDismissed = value
                Me.SendPropertyChanged("fldCostAlertYellowDismissed")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCreatedDateTime", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCreatedDateTime() As System.Nullable(Of Date)
        Get
            Return Me._fldCreatedDateTime
        End Get
        Set
            If (Me._fldCreatedDateTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCreatedDateTime = value
                Me.SendPropertyChanged("fldCreatedDateTime")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCurrentStatusCreatedByID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCurrentStatusCreatedByID() As System.Nullable(Of Integer)
        Get
            Return Me._fldCurrentStatusCreatedByID
        End Get
        Set
            If (Me._fldCurrentStatusCreatedByID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCurrentStatusCreatedByID = value
                Me.SendPropertyChanged("fldCurrentStatusCreatedByID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCurrentStatusLocationID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCurrentStatusLocationID() As System.Nullable(Of Integer)
        Get
            Return Me._fldCurrentStatusLocationID
        End Get
        Set
            If (Me._fldCurrentStatusLocationID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCurrentStatusLocationID = value
                Me.SendPropertyChanged("fldCurrentStatusLocationID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCurrentStatusRepID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCurrentStatusRepID() As System.Nullable(Of Integer)
        Get
            Return Me._fldCurrentStatusRepID
        End Get
        Set
            If (Me._fldCurrentStatusRepID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCurrentStatusRepID = value
                Me.SendPropertyChanged("fldCurrentStatusRepID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDeliveryAlertRedDismissed", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDeliveryAlertRedDismissed() As System.Nullable(Of Boolean)
        Get
            Return Me._fldDeliveryAlertRedDismissed
        End Get
        Set
            If (Me._fldDeliveryAlertRedDismissed.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDeliveryAlertRedDismissed = value
                Me.SendPropertyChanged("fldDeliveryAlertRedDismissed")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDeliveryAlertYellowDismissed", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDeliveryAlertYellowDismissed() As System.Nullable(Of Boolean)
        Get
            Return Me._fldDeliveryAlertYellowDismissed
        End Get
        Set
            If (Me._fldDeliveryAlertYellowDismissed.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDeliveryAlertYellowDismissed = value
                Me.SendPropertyChanged("fldDeliveryAlertYellowDismissed")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldHoursAlertRedDismissed", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldHoursAlertRedDismissed() As System.Nullable(Of Boolean)
        Get
            Return Me._fldHoursAlertRedDismissed
        End Get
        Set
            If (Me._fldHoursAlertRedDismissed.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldHoursAlertRedDismissed = value
                Me.SendPropertyChanged("fldHoursAlertRedDismissed")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldHoursAlertYellowDismissed", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldHoursAlertYellowDismissed() As System.Nullable(Of Boolean)
        Get
            Return Me._fldHoursAlertYellowDismissed
        End Get
        Set
            If (Me._fldHoursAlertYellowDismissed.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldHoursAlertYellowDismissed = value
                Me.SendPropertyChanged("fldHoursAlertYellowDismissed")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldLastYearCost", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldLastYearCost() As System.Nullable(Of Double)
        Get
            Return Me._fldLastYearCost
        End Get
        Set
            If (Me._fldLastYearCost.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldLastYearCost = value
                Me.SendPropertyChanged("fldLastYearCost")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldLastYearDeliveryDifference", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldLastYearDeliveryDifference() As System.Nullable(Of Integer)
        Get
            Return Me._fldLastYearDeliveryDifference
        End Get
        Set
            If (Me._fldLastYearDeliveryDifference.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldLastYearDeliveryDifference = value
                Me.SendPropertyChanged("fldLastYearDeliveryDifference")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldLastYearFee", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldLastYearFee() As System.Nullable(Of Double)
        Get
            Return Me._fldLastYearFee
        End Get
        Set
            If (Me._fldLastYearFee.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldLastYearFee = value
                Me.SendPropertyChanged("fldLastYearFee")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldLastYearHours", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldLastYearHours() As System.Nullable(Of Double)
        Get
            Return Me._fldLastYearHours
        End Get
        Set
            If (Me._fldLastYearHours.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldLastYearHours = value
                Me.SendPropertyChanged("fldLastYearHours")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldLastYearProjectID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldLastYearProjectID() As System.Nullable(Of Integer)
        Get
            Return Me._fldLastYearProjectID
        End Get
        Set
            If (Me._fldLastYearProjectID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldLastYearProjectID = value
                Me.SendPropertyChanged("fldLastYearProjectID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldModifiedBy", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldModifiedBy() As System.Nullable(Of Integer)
        Get
            Return Me._fldModifiedBy
        End Get
        Set
            If (Me._fldModifiedBy.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldModifiedBy = value
                Me.SendPropertyChanged("fldModifiedBy")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldModifiedDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldModifiedDate() As System.Nullable(Of Date)
        Get
            Return Me._fldModifiedDate
        End Get
        Set
            If (Me._fldModifiedDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldModifiedDate = value
                Me.SendPropertyChanged("fldModifiedDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPriceAlertRedDismissed", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPriceAlertRedDismissed() As System.Nullable(Of Boolean)
        Get
            Return Me._fldPriceAlertRedDismissed
        End Get
        Set
            If (Me._fldPriceAlertRedDismissed.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPriceAlertRedDismissed = value
                Me.SendPropertyChanged("fldPriceAlertRedDismissed")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPriceAlertYellowDismissed", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPriceAlertYellowDismissed() As System.Nullable(Of Boolean)
        Get
            Return Me._fldPriceAlertYellowDismissed
        End Get
        Set
            If (Me._fldPriceAlertYellowDismissed.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPriceAlertYellowDismissed = value
                Me.SendPropertyChanged("fldPriceAlertYellowDismissed")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjDesc", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjDesc() As String
        Get
            Return Me._fldProjDesc
        End Get
        Set
            If (String.Equals(Me._fldProjDesc, value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjDesc = value
                Me.SendPropertyChanged("fldProjDesc")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjecStatustNotUnprocessedTaskListOn", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjecStatustNotUnprocessedTaskListOn() As System.Nullable(Of Boolean)
        Get
            Return Me._fldProjecStatustNotUnprocessedTaskListOn
        End Get
        Set
            If (Me._fldProjecStatustNotUnprocessedTaskListOn.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjecStatustNotUnprocessedTaskListOn = value
                Me.SendPropertyChanged("fldProjecStatustNotUnprocessedTaskListOn")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjecStatustUnprocessedTaskListOn", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjecStatustUnprocessedTaskListOn() As System.Nullable(Of Boolean)
        Get
            Return Me._fldProjecStatustUnprocessedTaskListOn
        End Get
        Set
            If (Me._fldProjecStatustUnprocessedTaskListOn.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjecStatustUnprocessedTaskListOn = value
                Me.SendPropertyChanged("fldProjecStatustUnprocessedTaskListOn")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjecStatustUnprocessedTaskListValue", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjecStatustUnprocessedTaskListValue() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjecStatustUnprocessedTaskListValue
        End Get
        Set
            If (Me._fldProjecStatustUnprocessedTaskListValue.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjecStatustUnprocessedTaskListValue = value
                Me.SendPropertyChanged("fldProjecStatustUnprocessedTaskListValue")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProject1stCustShippingID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProject1stCustShippingID() As System.Nullable(Of Integer)
        Get
            Return Me._fldProject1stCustShippingID
        End Get
        Set
            If (Me._fldProject1stCustShippingID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProject1stCustShippingID = value
                Me.SendPropertyChanged("fldProject1stCustShippingID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProject1stExtention", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProject1stExtention() As System.Nullable(Of Boolean)
        Get
            Return Me._fldProject1stExtention
        End Get
        Set
            If (Me._fldProject1stExtention.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProject1stExtention = value
                Me.SendPropertyChanged("fldProject1stExtention")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProject1stExtentionCustDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProject1stExtentionCustDate() As System.Nullable(Of Date)
        Get
            Return Me._fldProject1stExtentionCustDate
        End Get
        Set
            If (Me._fldProject1stExtentionCustDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProject1stExtentionCustDate = value
                Me.SendPropertyChanged("fldProject1stExtentionCustDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProject1stExtentionDueDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProject1stExtentionDueDate() As System.Nullable(Of Date)
        Get
            Return Me._fldProject1stExtentionDueDate
        End Get
        Set
            If (Me._fldProject1stExtentionDueDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProject1stExtentionDueDate = value
                Me.SendPropertyChanged("fldProject1stExtentionDueDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProject1stExtentionGovtDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProject1stExtentionGovtDate() As System.Nullable(Of Date)
        Get
            Return Me._fldProject1stExtentionGovtDate
        End Get
        Set
            If (Me._fldProject1stExtentionGovtDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProject1stExtentionGovtDate = value
                Me.SendPropertyChanged("fldProject1stExtentionGovtDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProject1stGovtShippingID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProject1stGovtShippingID() As System.Nullable(Of Integer)
        Get
            Return Me._fldProject1stGovtShippingID
        End Get
        Set
            If (Me._fldProject1stGovtShippingID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProject1stGovtShippingID = value
                Me.SendPropertyChanged("fldProject1stGovtShippingID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProject2ndCustShippingID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProject2ndCustShippingID() As System.Nullable(Of Integer)
        Get
            Return Me._fldProject2ndCustShippingID
        End Get
        Set
            If (Me._fldProject2ndCustShippingID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProject2ndCustShippingID = value
                Me.SendPropertyChanged("fldProject2ndCustShippingID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProject2ndExtention", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProject2ndExtention() As System.Nullable(Of Boolean)
        Get
            Return Me._fldProject2ndExtention
        End Get
        Set
            If (Me._fldProject2ndExtention.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProject2ndExtention = value
                Me.SendPropertyChanged("fldProject2ndExtention")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProject2ndExtentionCustDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProject2ndExtentionCustDate() As System.Nullable(Of Date)
        Get
            Return Me._fldProject2ndExtentionCustDate
        End Get
        Set
            If (Me._fldProject2ndExtentionCustDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProject2ndExtentionCustDate = value
                Me.SendPropertyChanged("fldProject2ndExtentionCustDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProject2ndExtentionDueDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProject2ndExtentionDueDate() As System.Nullable(Of Date)
        Get
            Return Me._fldProject2ndExtentionDueDate
        End Get
        Set
            If (Me._fldProject2ndExtentionDueDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProject2ndExtentionDueDate = value
                Me.SendPropertyChanged("fldProject2ndExtentionDueDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProject2ndExtentionGovtDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProject2ndExtentionGovtDate() As System.Nullable(Of Date)
        Get
            Return Me._fldProject2ndExtentionGovtDate
        End Get
        Set
            If (Me._fldProject2ndExtentionGovtDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProject2ndExtentionGovtDate = value
                Me.SendPropertyChanged("fldProject2ndExtentionGovtDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProject2ndGovtShippingID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProject2ndGovtShippingID() As System.Nullable(Of Integer)
        Get
            Return Me._fldProject2ndGovtShippingID
        End Get
        Set
            If (Me._fldProject2ndGovtShippingID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProject2ndGovtShippingID = value
                Me.SendPropertyChanged("fldProject2ndGovtShippingID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectActivityListRed", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectActivityListRed() As System.Nullable(Of Boolean)
        Get
            Return Me._fldProjectActivityListRed
        End Get
        Set
            If (Me._fldProjectActivityListRed.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectActivityListRed = value
                Me.SendPropertyChanged("fldProjectActivityListRed")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectActivityListRedCost", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectActivityListRedCost() As System.Nullable(Of Double)
        Get
            Return Me._fldProjectActivityListRedCost
        End Get
        Set
            If (Me._fldProjectActivityListRedCost.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectActivityListRedCost = value
                Me.SendPropertyChanged("fldProjectActivityListRedCost")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectActivityListRedCostStaff", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectActivityListRedCostStaff() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectActivityListRedCostStaff
        End Get
        Set
            If (Me._fldProjectActivityListRedCostStaff.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectActivityListRedCostStaff = value
                Me.SendPropertyChanged("fldProjectActivityListRedCostStaff")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectActivityListRedHour", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectActivityListRedHour() As System.Nullable(Of Double)
        Get
            Return Me._fldProjectActivityListRedHour
        End Get
        Set
            If (Me._fldProjectActivityListRedHour.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectActivityListRedHour = value
                Me.SendPropertyChanged("fldProjectActivityListRedHour")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectActivityListRedPrice", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectActivityListRedPrice() As System.Nullable(Of Double)
        Get
            Return Me._fldProjectActivityListRedPrice
        End Get
        Set
            If (Me._fldProjectActivityListRedPrice.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectActivityListRedPrice = value
                Me.SendPropertyChanged("fldProjectActivityListRedPrice")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectActivityListRedPriceStaff", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectActivityListRedPriceStaff() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectActivityListRedPriceStaff
        End Get
        Set
            If (Me._fldProjectActivityListRedPriceStaff.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectActivityListRedPriceStaff = value
                Me.SendPropertyChanged("fldProjectActivityListRedPriceStaff")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectActivityListYellow", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectActivityListYellow() As System.Nullable(Of Boolean)
        Get
            Return Me._fldProjectActivityListYellow
        End Get
        Set
            If (Me._fldProjectActivityListYellow.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectActivityListYellow = value
                Me.SendPropertyChanged("fldProjectActivityListYellow")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectActivityListYellowCost", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectActivityListYellowCost() As System.Nullable(Of Double)
        Get
            Return Me._fldProjectActivityListYellowCost
        End Get
        Set
            If (Me._fldProjectActivityListYellowCost.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectActivityListYellowCost = value
                Me.SendPropertyChanged("fldProjectActivityListYellowCost")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectActivityListYellowCostStaff", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectActivityListYellowCostStaff() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectActivityListYellowCostStaff
        End Get
        Set
            If (Me._fldProjectActivityListYellowCostStaff.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectActivityListYellowCostStaff = value
                Me.SendPropertyChanged("fldProjectActivityListYellowCostStaff")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectActivityListYellowHour", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectActivityListYellowHour() As System.Nullable(Of Double)
        Get
            Return Me._fldProjectActivityListYellowHour
        End Get
        Set
            If (Me._fldProjectActivityListYellowHour.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectActivityListYellowHour = value
                Me.SendPropertyChanged("fldProjectActivityListYellowHour")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectActivityListYellowPrice", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectActivityListYellowPrice() As System.Nullable(Of Double)
        Get
            Return Me._fldProjectActivityListYellowPrice
        End Get
        Set
            If (Me._fldProjectActivityListYellowPrice.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectActivityListYellowPrice = value
                Me.SendPropertyChanged("fldProjectActivityListYellowPrice")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectActivityListYellowPriceStaff", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectActivityListYellowPriceStaff() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectActivityListYellowPriceStaff
        End Get
        Set
            If (Me._fldProjectActivityListYellowPriceStaff.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectActivityListYellowPriceStaff = value
                Me.SendPropertyChanged("fldProjectActivityListYellowPriceStaff")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectActualDollars", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectActualDollars() As System.Nullable(Of Double)
        Get
            Return Me._fldProjectActualDollars
        End Get
        Set
            If (Me._fldProjectActualDollars.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectActualDollars = value
                Me.SendPropertyChanged("fldProjectActualDollars")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectActualHours", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectActualHours() As System.Nullable(Of Double)
        Get
            Return Me._fldProjectActualHours
        End Get
        Set
            If (Me._fldProjectActualHours.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectActualHours = value
                Me.SendPropertyChanged("fldProjectActualHours")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectAlias", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectAlias() As String
        Get
            Return Me._fldProjectAlias
        End Get
        Set
            If (String.Equals(Me._fldProjectAlias, value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectAlias = value
                Me.SendPropertyChanged("fldProjectAlias")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectBudgetDollars", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectBudgetDollars() As System.Nullable(Of Double)
        Get
            Return Me._fldProjectBudgetDollars
        End Get
        Set
            If (Me._fldProjectBudgetDollars.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectBudgetDollars = value
                Me.SendPropertyChanged("fldProjectBudgetDollars")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectBudgetHours", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectBudgetHours() As System.Nullable(Of Double)
        Get
            Return Me._fldProjectBudgetHours
        End Get
        Set
            If (Me._fldProjectBudgetHours.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectBudgetHours = value
                Me.SendPropertyChanged("fldProjectBudgetHours")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectCompleteDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectCompleteDate() As System.Nullable(Of Date)
        Get
            Return Me._fldProjectCompleteDate
        End Get
        Set
            If (Me._fldProjectCompleteDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectCompleteDate = value
                Me.SendPropertyChanged("fldProjectCompleteDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectCompleteRepID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectCompleteRepID() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectCompleteRepID
        End Get
        Set
            If (Me._fldProjectCompleteRepID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectCompleteRepID = value
                Me.SendPropertyChanged("fldProjectCompleteRepID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectCompleted", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectCompleted() As System.Nullable(Of Boolean)
        Get
            Return Me._fldProjectCompleted
        End Get
        Set
            If (Me._fldProjectCompleted.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectCompleted = value
                Me.SendPropertyChanged("fldProjectCompleted")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectContact", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectContact() As String
        Get
            Return Me._fldProjectContact
        End Get
        Set
            If (String.Equals(Me._fldProjectContact, value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectContact = value
                Me.SendPropertyChanged("fldProjectContact")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectContactID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectContactID() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectContactID
        End Get
        Set
            If (Me._fldProjectContactID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectContactID = value
                Me.SendPropertyChanged("fldProjectContactID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectCreatedByID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectCreatedByID() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectCreatedByID
        End Get
        Set
            If (Me._fldProjectCreatedByID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectCreatedByID = value
                Me.SendPropertyChanged("fldProjectCreatedByID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectCurrentStatusID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectCurrentStatusID() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectCurrentStatusID
        End Get
        Set
            If (Me._fldProjectCurrentStatusID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectCurrentStatusID = value
                Me.SendPropertyChanged("fldProjectCurrentStatusID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectCustDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectCustDate() As System.Nullable(Of Date)
        Get
            Return Me._fldProjectCustDate
        End Get
        Set
            If (Me._fldProjectCustDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectCustDate = value
                Me.SendPropertyChanged("fldProjectCustDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectCustShippingID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectCustShippingID() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectCustShippingID
        End Get
        Set
            If (Me._fldProjectCustShippingID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectCustShippingID = value
                Me.SendPropertyChanged("fldProjectCustShippingID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectDeliveryNote", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectDeliveryNote() As String
        Get
            Return Me._fldProjectDeliveryNote
        End Get
        Set
            If (String.Equals(Me._fldProjectDeliveryNote, value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectDeliveryNote = value
                Me.SendPropertyChanged("fldProjectDeliveryNote")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectDescriptionID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectDescriptionID() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectDescriptionID
        End Get
        Set
            If (Me._fldProjectDescriptionID.Equals(value) = false) Then
                If Me._valTblProjectDescription.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException
                End If
                Me.SendPropertyChanging
                Me._fldProjectDescriptionID = value
                Me.SendPropertyChanged("fldProjectDescriptionID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectDueDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectDueDate() As System.Nullable(Of Date)
        Get
            Return Me._fldProjectDueDate
        End Get
        Set
            If (Me._fldProjectDueDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectDueDate = value
                Me.SendPropertyChanged("fldProjectDueDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectEmployeeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectEmployeeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectEmployeeID
        End Get
        Set
            If (Me._fldProjectEmployeeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectEmployeeID = value
                Me.SendPropertyChanged("fldProjectEmployeeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectGovtDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectGovtDate() As System.Nullable(Of Date)
        Get
            Return Me._fldProjectGovtDate
        End Get
        Set
            If (Me._fldProjectGovtDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectGovtDate = value
                Me.SendPropertyChanged("fldProjectGovtDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectGovtShippingID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectGovtShippingID() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectGovtShippingID
        End Get
        Set
            If (Me._fldProjectGovtShippingID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectGovtShippingID = value
                Me.SendPropertyChanged("fldProjectGovtShippingID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectNote", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectNote() As String
        Get
            Return Me._fldProjectNote
        End Get
        Set
            If (String.Equals(Me._fldProjectNote, value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectNote = value
                Me.SendPropertyChanged("fldProjectNote")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectPopUpReminderRedCost", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectPopUpReminderRedCost() As System.Nullable(Of Double)
        Get
            Return Me._fldProjectPopUpReminderRedCost
        End Get
        Set
            If (Me._fldProjectPopUpReminderRedCost.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectPopUpReminderRedCost = value
                Me.SendPropertyChanged("fldProjectPopUpReminderRedCost")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectPopUpReminderRedHour", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectPopUpReminderRedHour() As System.Nullable(Of Double)
        Get
            Return Me._fldProjectPopUpReminderRedHour
        End Get
        Set
            If (Me._fldProjectPopUpReminderRedHour.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectPopUpReminderRedHour = value
                Me.SendPropertyChanged("fldProjectPopUpReminderRedHour")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectPopUpReminderRedPrice", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectPopUpReminderRedPrice() As System.Nullable(Of Double)
        Get
            Return Me._fldProjectPopUpReminderRedPrice
        End Get
        Set
            If (Me._fldProjectPopUpReminderRedPrice.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectPopUpReminderRedPrice = value
                Me.SendPropertyChanged("fldProjectPopUpReminderRedPrice")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectPopup", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectPopup() As System.Nullable(Of Boolean)
        Get
            Return Me._fldProjectPopup
        End Get
        Set
            If (Me._fldProjectPopup.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectPopup = value
                Me.SendPropertyChanged("fldProjectPopup")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectPopupReminderRed", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectPopupReminderRed() As System.Nullable(Of Boolean)
        Get
            Return Me._fldProjectPopupReminderRed
        End Get
        Set
            If (Me._fldProjectPopupReminderRed.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectPopupReminderRed = value
                Me.SendPropertyChanged("fldProjectPopupReminderRed")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectPopupReminderYellow", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectPopupReminderYellow() As System.Nullable(Of Boolean)
        Get
            Return Me._fldProjectPopupReminderYellow
        End Get
        Set
            If (Me._fldProjectPopupReminderYellow.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectPopupReminderYellow = value
                Me.SendPropertyChanged("fldProjectPopupReminderYellow")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectPopupReminderYellowCost", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectPopupReminderYellowCost() As System.Nullable(Of Double)
        Get
            Return Me._fldProjectPopupReminderYellowCost
        End Get
        Set
            If (Me._fldProjectPopupReminderYellowCost.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectPopupReminderYellowCost = value
                Me.SendPropertyChanged("fldProjectPopupReminderYellowCost")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectPopupReminderYellowHour", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectPopupReminderYellowHour() As System.Nullable(Of Double)
        Get
            Return Me._fldProjectPopupReminderYellowHour
        End Get
        Set
            If (Me._fldProjectPopupReminderYellowHour.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectPopupReminderYellowHour = value
                Me.SendPropertyChanged("fldProjectPopupReminderYellowHour")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectPopupReminderYellowPrice", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectPopupReminderYellowPrice() As System.Nullable(Of Double)
        Get
            Return Me._fldProjectPopupReminderYellowPrice
        End Get
        Set
            If (Me._fldProjectPopupReminderYellowPrice.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectPopupReminderYellowPrice = value
                Me.SendPropertyChanged("fldProjectPopupReminderYellowPrice")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectPopupValue", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectPopupValue() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectPopupValue
        End Get
        Set
            If (Me._fldProjectPopupValue.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectPopupValue = value
                Me.SendPropertyChanged("fldProjectPopupValue")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectRateID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectRateID() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectRateID
        End Get
        Set
            If (Me._fldProjectRateID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectRateID = value
                Me.SendPropertyChanged("fldProjectRateID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectReRunNumber", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectReRunNumber() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectReRunNumber
        End Get
        Set
            If (Me._fldProjectReRunNumber.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectReRunNumber = value
                Me.SendPropertyChanged("fldProjectReRunNumber")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectReceivedDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectReceivedDate() As System.Nullable(Of Date)
        Get
            Return Me._fldProjectReceivedDate
        End Get
        Set
            If (Me._fldProjectReceivedDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectReceivedDate = value
                Me.SendPropertyChanged("fldProjectReceivedDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectReminderOn", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectReminderOn() As System.Nullable(Of Boolean)
        Get
            Return Me._fldProjectReminderOn
        End Get
        Set
            If (Me._fldProjectReminderOn.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectReminderOn = value
                Me.SendPropertyChanged("fldProjectReminderOn")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectReminderValue", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectReminderValue() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectReminderValue
        End Get
        Set
            If (Me._fldProjectReminderValue.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectReminderValue = value
                Me.SendPropertyChanged("fldProjectReminderValue")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectStatusNotUnprocessedPopupOn", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectStatusNotUnprocessedPopupOn() As System.Nullable(Of Boolean)
        Get
            Return Me._fldProjectStatusNotUnprocessedPopupOn
        End Get
        Set
            If (Me._fldProjectStatusNotUnprocessedPopupOn.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectStatusNotUnprocessedPopupOn = value
                Me.SendPropertyChanged("fldProjectStatusNotUnprocessedPopupOn")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectStatusUnprocessedPopupOn", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectStatusUnprocessedPopupOn() As System.Nullable(Of Boolean)
        Get
            Return Me._fldProjectStatusUnprocessedPopupOn
        End Get
        Set
            If (Me._fldProjectStatusUnprocessedPopupOn.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectStatusUnprocessedPopupOn = value
                Me.SendPropertyChanged("fldProjectStatusUnprocessedPopupOn")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectStatusUnprocessedPopupValue", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectStatusUnprocessedPopupValue() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectStatusUnprocessedPopupValue
        End Get
        Set
            If (Me._fldProjectStatusUnprocessedPopupValue.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectStatusUnprocessedPopupValue = value
                Me.SendPropertyChanged("fldProjectStatusUnprocessedPopupValue")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectType", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectType() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectType
        End Get
        Set
            If (Me._fldProjectType.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectType = value
                Me.SendPropertyChanged("fldProjectType")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectYear", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectYear() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectYear
        End Get
        Set
            If (Me._fldProjectYear.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectYear = value
                Me.SendPropertyChanged("fldProjectYear")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPromisedDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPromisedDate() As System.Nullable(Of Date)
        Get
            Return Me._fldPromisedDate
        End Get
        Set
            If (Me._fldPromisedDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPromisedDate = value
                Me.SendPropertyChanged("fldPromisedDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldReminderDeliveryRedAlert", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldReminderDeliveryRedAlert() As System.Nullable(Of Integer)
        Get
            Return Me._fldReminderDeliveryRedAlert
        End Get
        Set
            If (Me._fldReminderDeliveryRedAlert.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldReminderDeliveryRedAlert = value
                Me.SendPropertyChanged("fldReminderDeliveryRedAlert")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldReminderDeliveryYellowAlert", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldReminderDeliveryYellowAlert() As System.Nullable(Of Integer)
        Get
            Return Me._fldReminderDeliveryYellowAlert
        End Get
        Set
            If (Me._fldReminderDeliveryYellowAlert.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldReminderDeliveryYellowAlert = value
                Me.SendPropertyChanged("fldReminderDeliveryYellowAlert")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStaff1st", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStaff1st() As System.Nullable(Of Integer)
        Get
            Return Me._fldStaff1st
        End Get
        Set
            If (Me._fldStaff1st.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStaff1st = value
                Me.SendPropertyChanged("fldStaff1st")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStaff2nd", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStaff2nd() As System.Nullable(Of Integer)
        Get
            Return Me._fldStaff2nd
        End Get
        Set
            If (Me._fldStaff2nd.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStaff2nd = value
                Me.SendPropertyChanged("fldStaff2nd")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStaff3rd", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStaff3rd() As System.Nullable(Of Integer)
        Get
            Return Me._fldStaff3rd
        End Get
        Set
            If (Me._fldStaff3rd.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStaff3rd = value
                Me.SendPropertyChanged("fldStaff3rd")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStaffEstimateHours", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStaffEstimateHours() As System.Nullable(Of Double)
        Get
            Return Me._fldStaffEstimateHours
        End Get
        Set
            If (Me._fldStaffEstimateHours.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStaffEstimateHours = value
                Me.SendPropertyChanged("fldStaffEstimateHours")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldYear", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldYear() As System.Nullable(Of Integer)
        Get
            Return Me._fldYear
        End Get
        Set
            If (Me._fldYear.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldYear = value
                Me.SendPropertyChanged("fldYear")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="tblProject_tblProjectStatusRelation", Storage:="_tblProjectStatusRelations", ThisKey:="fldProjectID", OtherKey:="fldProjectID")>  _
    Public Property tblProjectStatusRelations() As System.Data.Linq.EntitySet(Of tblProjectStatusRelation)
        Get
            Return Me._tblProjectStatusRelations
        End Get
        Set
            Me._tblProjectStatusRelations.Assign(value)
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="valTblProjectDescription_tblProject", Storage:="_valTblProjectDescription", ThisKey:="fldProjectDescriptionID", OtherKey:="fldProjectDescID", IsForeignKey:=true)>  _
    Public Property valTblProjectDescription() As valTblProjectDescription
        Get
            Return Me._valTblProjectDescription.Entity
        End Get
        Set
            Dim previousValue As valTblProjectDescription = Me._valTblProjectDescription.Entity
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._valTblProjectDescription.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                If ((previousValue Is Nothing)  _
                            = false) Then
                    Me._valTblProjectDescription.Entity = Nothing
                    previousValue.tblProjects.Remove(Me)
                End If
                Me._valTblProjectDescription.Entity = value
                If ((value Is Nothing)  _
                            = false) Then
                    value.tblProjects.Add(Me)
                    Me._fldProjectDescriptionID = value.fldProjectDescID
                Else
                    Me._fldProjectDescriptionID = CType(Nothing, System.Nullable(Of Integer))
                End If
                Me.SendPropertyChanged("valTblProjectDescription")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, tblProject.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
