Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblEmployees. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblEmployees")>  _
Partial Public Class tblEmployee
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldEmployeeID As Integer
    
    Private _AllowNoteToTC As System.Nullable(Of Boolean)
    
    Private _BudgetSystem As System.Nullable(Of Boolean)
    
    Private _BudgetUpdate As System.Nullable(Of Boolean)
    
    Private _DashboardNote As String
    
    Private _DocumentRemove As System.Nullable(Of Boolean)
    
    Private _EmailReminderScheduleTypes As String
    
    Private _EnableLacerteSync As System.Nullable(Of Boolean)
    
    Private _FirstInitialLastName As String
    
    Private _fldActivityListManager As System.Nullable(Of Boolean)
    
    Private _fldAddressLine1 As String
    
    Private _fldAddressLine2 As String
    
    Private _fldAdmin As System.Nullable(Of Boolean)
    
    Private _fldAllowAdd As System.Nullable(Of Boolean)
    
    Private _fldAllowCallToTC As System.Nullable(Of Boolean)
    
    Private _fldAllowDel As System.Nullable(Of Boolean)
    
    Private _fldAllowEdit As System.Nullable(Of Boolean)
    
    Private _fldAllowPrivateContacts As System.Nullable(Of Boolean)
    
    Private _fldAllowProjectToTC As System.Nullable(Of Boolean)
    
    Private _fldAllowProjNoteToTC As System.Nullable(Of Boolean)
    
    Private _fldAllowReviewToTC As System.Nullable(Of Boolean)
    
    Private _fldAllowScheduleToTC As System.Nullable(Of Boolean)
    
    Private _fldAllowStatusToTC As System.Nullable(Of Boolean)
    
    Private _fldAllowToDoToTC As System.Nullable(Of Boolean)
    
    Private _fldAltAdd As System.Nullable(Of Boolean)
    
    Private _fldAltDel As System.Nullable(Of Boolean)
    
    Private _fldAltEdit As System.Nullable(Of Boolean)
    
    Private _fldAlwaysConnectToQuickBooks As System.Nullable(Of Boolean)
    
    Private _fldAppointmentManager As System.Nullable(Of Boolean)
    
    Private _fldAttorney As System.Nullable(Of Boolean)
    
    Private _fldAudit As String
    
    Private _fldBeginningBalance As System.Nullable(Of Decimal)
    
    Private _fldBillingInvoicing As System.Nullable(Of Boolean)
    
    Private _fldBillingInvoicingReadOnly As System.Nullable(Of Boolean)
    
    Private _fldBillingManager As System.Nullable(Of Boolean)
    
    Private _fldBillingReceivables As System.Nullable(Of Boolean)
    
    Private _fldBillingReports As System.Nullable(Of Boolean)
    
    Private _fldBillingWIP As System.Nullable(Of Boolean)
    
    Private _fldBirthdate As System.Nullable(Of Date)
    
    Private _fldCallsAdd As System.Nullable(Of Boolean)
    
    Private _fldCallsDel As System.Nullable(Of Boolean)
    
    Private _fldCallsEdit As System.Nullable(Of Boolean)
    
    Private _fldCallsHistory As System.Nullable(Of Boolean)
    
    Private _fldCallsTimeCard As System.Nullable(Of Boolean)
    
    Private _fldCallsTransfer As System.Nullable(Of Boolean)
    
    Private _fldCity As String
    
    Private _fldCompanyID As System.Nullable(Of Integer)
    
    Private _fldComputerName As String
    
    Private _fldContactAdd As System.Nullable(Of Boolean)
    
    Private _fldContactClientServices As System.Nullable(Of Boolean)
    
    Private _fldContactDel As System.Nullable(Of Boolean)
    
    Private _fldContactEdit As System.Nullable(Of Boolean)
    
    Private _fldContactFinancialInfo As System.Nullable(Of Boolean)
    
    Private _fldContactManager As System.Nullable(Of Boolean)
    
    Private _fldContactReports As System.Nullable(Of Boolean)
    
    Private _fldCreatedDate As System.Nullable(Of Date)
    
    Private _fldCurrent As System.Nullable(Of Boolean)
    
    Private _fldCurrentlyLoggedIn As System.Nullable(Of Boolean)
    
    Private _fldDateLastEmployed As System.Nullable(Of Date)
    
    Private _fldDefaultApptWorkCodeID As System.Nullable(Of Integer)
    
    Private _fldDefaultCallWorkCodeID As System.Nullable(Of Integer)
    
    Private _fldDefaultTab As System.Nullable(Of Integer)
    
    Private _fldDefaultToDoWorkCodeID As System.Nullable(Of Integer)
    
    Private _fldDisplayBalloonsForNewEvents As System.Nullable(Of Boolean)
    
    Private _fldDocumentAdd As System.Nullable(Of Boolean)
    
    Private _fldDocumentCopyFile As System.Nullable(Of Boolean)
    
    Private _fldDocumentCreate As System.Nullable(Of Boolean)
    
    Private _fldDocumentDelete As System.Nullable(Of Boolean)
    
    Private _fldDocumentDetails As System.Nullable(Of Boolean)
    
    Private _fldDocumentEmail As System.Nullable(Of Boolean)
    
    Private _fldDocumentManager As System.Nullable(Of Boolean)
    
    Private _fldDocumentPostStatus As System.Nullable(Of Boolean)
    
    Private _fldDocumentReports As System.Nullable(Of Boolean)
    
    Private _fldDocumentReviewManager As System.Nullable(Of Boolean)
    
    Private _fldDocumentTimeCard As System.Nullable(Of Boolean)
    
    Private _fldEmailAddress As String
    
    Private _fldEmployeeBurden As System.Nullable(Of Decimal)
    
    Private _fldEmployeeHireDate As System.Nullable(Of Date)
    
    Private _fldEmployeeLastReview As System.Nullable(Of Date)
    
    Private _fldEmployeeNotes As String
    
    Private _fldEmployeeSpouseName As String
    
    Private _fldEmployeeSpouseWorkPhone As String
    
    Private _fldEmployeeWCDefaultID As System.Nullable(Of Integer)
    
    Private _fldEmpPopupCall As System.Nullable(Of Boolean)
    
    Private _fldEmpPopupEmail As System.Nullable(Of Boolean)
    
    Private _fldEmpPopupEstimate As System.Nullable(Of Boolean)
    
    Private _fldEmpPopupProject As System.Nullable(Of Boolean)
    
    Private _fldEmpPopupReview As System.Nullable(Of Boolean)
    
    Private _fldEmpPopupSched As System.Nullable(Of Boolean)
    
    Private _fldEmpPopupStatus As System.Nullable(Of Boolean)
    
    Private _fldEmpPopupTodo As System.Nullable(Of Boolean)
    
    Private _fldESignatureFormLetterRequests As System.Nullable(Of Boolean)
    
    Private _fldESignatureRequests As System.Nullable(Of Boolean)
    
    Private _fldExchangeAuthStatus As System.Nullable(Of Integer)
    
    Private _fldExchangeCalendarSettings As String
    
    Private _fldExchangeContactLastSyncDate As System.Nullable(Of Date)
    
    Private _fldExchangeContactSettings As System.Xml.Linq.XElement
    
    Private _fldExchangeContactSyncWatermark As String
    
    Private _fldExchangeMailSettings As String
    
    Private _fldExchangeServerURL As String
    
    Private _fldExchangeTaskSettings As String
    
    Private _fldExchangeUserLogin As String
    
    Private _fldExchangeUserOAuthExpirationDate As System.Nullable(Of Date)
    
    Private _fldExchangeUserOAuthToken As String
    
    Private _fldExchangeUserPassword As String
    
    Private _fldExchangeUserUniqueID As String
    
    Private _fldFax As String
    
    Private _fldFirstName As String
    
    Private _fldHomePhone As String
    
    Private _fldImagerAutoSize As System.Nullable(Of Integer)
    
    Private _fldImagerHeight As System.Nullable(Of Integer)
    
    Private _fldImagerShowToolbar As System.Nullable(Of Boolean)
    
    Private _fldImagerWidth As System.Nullable(Of Integer)
    
    Private _fldInitials As String
    
    Private _fldIPAddress As String
    
    Private _fldIsSalary As System.Nullable(Of Boolean)
    
    Private _fldLastName As String
    
    Private _fldLinkAdd As System.Nullable(Of Boolean)
    
    Private _fldLinkDel As System.Nullable(Of Boolean)
    
    Private _fldLoginAutomatically As System.Nullable(Of Boolean)
    
    Private _fldLoginName As String
    
    Private _fldMiddleInitial As String
    
    Private _fldMobileAccess As System.Nullable(Of Boolean)
    
    Private _fldMobilePhone As String
    
    Private _fldModifiedDate As System.Nullable(Of Date)
    
    Private _fldNotesAdd As System.Nullable(Of Boolean)
    
    Private _fldNotesDel As System.Nullable(Of Boolean)
    
    Private _fldNotesEdit As System.Nullable(Of Boolean)
    
    Private _fldNotesHistory As System.Nullable(Of Boolean)
    
    Private _fldNotesTimeCard As System.Nullable(Of Boolean)
    
    Private _fldOfficer As System.Nullable(Of Boolean)
    
    Private _fldOutlookSyncAutoEnabled As System.Nullable(Of Boolean)
    
    Private _fldOutlookSyncCalls As System.Nullable(Of Boolean)
    
    Private _fldOutlookSyncCallsCompleted As System.Nullable(Of Boolean)
    
    Private _fldOutlookSyncCategories As System.Nullable(Of Boolean)
    
    Private _fldOutlookSyncContacts As System.Nullable(Of Boolean)
    
    Private _fldOutlookSyncContactsAccountManager As System.Nullable(Of Boolean)
    
    Private _fldOutlookSyncEmail As System.Nullable(Of Boolean)
    
    Private _fldOutlookSyncFrom As System.Nullable(Of Boolean)
    
    Private _fldOutlookSyncInterval As System.Nullable(Of Integer)
    
    Private _fldOutlookSyncSchedule As System.Nullable(Of Boolean)
    
    Private _fldOutlookSyncScheduleCompleted As System.Nullable(Of Boolean)
    
    Private _fldOutlookSyncTo As System.Nullable(Of Boolean)
    
    Private _fldOutlookSyncToDos As System.Nullable(Of Boolean)
    
    Private _fldOutlookSyncToDosCompleted As System.Nullable(Of Boolean)
    
    Private _fldOwner As System.Nullable(Of Boolean)
    
    Private _fldPager As String
    
    Private _fldPalmPilotAccountManagerFlag As System.Nullable(Of Boolean)
    
    Private _fldPassword As String
    
    Private _fldPersonalAdd As System.Nullable(Of Boolean)
    
    Private _fldPersonalDel As System.Nullable(Of Boolean)
    
    Private _fldPersonalEdit As System.Nullable(Of Boolean)
    
    Private _fldPhoneExt As System.Nullable(Of Integer)
    
    Private _fldPortalManager As System.Nullable(Of Boolean)
    
    Private _fldPortalUpdateContacts As System.Nullable(Of Boolean)
    
    Private _fldPortalUpdateDocuments As System.Nullable(Of Boolean)
    
    Private _fldPortalUpdateInvoices As System.Nullable(Of Boolean)
    
    Private _fldPortalUpdateProjects As System.Nullable(Of Boolean)
    
    Private _fldPortalUserID As System.Nullable(Of Integer)
    
    Private _fldPreferredLocation As System.Nullable(Of Integer)
    
    Private _fldProjectAdd As System.Nullable(Of Boolean)
    
    Private _fldProjectDel As System.Nullable(Of Boolean)
    
    Private _fldProjectDelivery As System.Nullable(Of Boolean)
    
    Private _fldProjectEdit As System.Nullable(Of Boolean)
    
    Private _fldProjectEstimateProcessing As System.Nullable(Of Boolean)
    
    Private _fldProjectList As System.Nullable(Of Boolean)
    
    Private _fldProjectManage As System.Nullable(Of Boolean)
    
    Private _fldProjectManager As System.Nullable(Of Boolean)
    
    Private _fldProjectPostStatus As System.Nullable(Of Boolean)
    
    Private _fldProjectReports As System.Nullable(Of Boolean)
    
    Private _fldProjectStatusHistory As System.Nullable(Of Boolean)
    
    Private _fldProjectTimeCard As System.Nullable(Of Boolean)
    
    Private _fldQBDirty As System.Nullable(Of Boolean)
    
    Private _fldQBEditSequence As String
    
    Private _fldQBErrorDescription As String
    
    Private _fldQBListID As String
    
    Private _fldRecordsAdd As System.Nullable(Of Boolean)
    
    Private _fldRecordsBox As System.Nullable(Of Boolean)
    
    Private _fldRecordsDel As System.Nullable(Of Boolean)
    
    Private _fldRecordsEdit As System.Nullable(Of Boolean)
    
    Private _fldRecordsManage As System.Nullable(Of Boolean)
    
    Private _fldRecordsManager As System.Nullable(Of Boolean)
    
    Private _fldRecordsReports As System.Nullable(Of Boolean)
    
    Private _fldScheduleAdd As System.Nullable(Of Boolean)
    
    Private _fldScheduleDel As System.Nullable(Of Boolean)
    
    Private _fldScheduleDurationHr As System.Nullable(Of Integer)
    
    Private _fldScheduleDurationMin As System.Nullable(Of Integer)
    
    Private _fldScheduleEdit As System.Nullable(Of Boolean)
    
    Private _fldScheduleHistory As System.Nullable(Of Boolean)
    
    Private _fldScheduleMultiple As System.Nullable(Of Boolean)
    
    Private _fldScheduleReports As System.Nullable(Of Boolean)
    
    Private _fldScheduleTimeCard As System.Nullable(Of Boolean)
    
    Private _fldScheduleTransfer As System.Nullable(Of Boolean)
    
    Private _fldScheduleTypeID As System.Nullable(Of Integer)
    
    Private _fldShowProjectCost As System.Nullable(Of Boolean)
    
    Private _fldShowTips As System.Nullable(Of Boolean)
    
    Private _fldSignatureGraphic As System.Data.Linq.Binary
    
    Private _fldSignatureText As String
    
    Private _fldSocialSecurityNum As String
    
    Private _fldSortOrder As System.Nullable(Of Double)
    
    Private _fldStaffNumber As String
    
    Private _fldState As String
    
    Private _fldStatutory As System.Nullable(Of Boolean)
    
    Private _fldStorageInitialLocation As System.Nullable(Of Integer)
    
    Private _fldSubContractor As System.Nullable(Of Boolean)
    
    Private _fldSuperAdmin As System.Nullable(Of Boolean)
    
    Private _fldSuperUser As System.Nullable(Of Boolean)
    
    Private _fldTimeCardInsertLongWorkCodeDescription As System.Nullable(Of Boolean)
    
    Private _fldTimeCardSummaryListExpandCombos As System.Nullable(Of Boolean)
    
    Private _fldTimeCardSummaryListExpandNotes As System.Nullable(Of Boolean)
    
    Private _fldTimeCardSummaryListPopulateTime As System.Nullable(Of Boolean)
    
    Private _fldTimeCardSummaryListShowAcctNumber As System.Nullable(Of Boolean)
    
    Private _fldTimeCardSummaryListShowBillableTime As System.Nullable(Of Boolean)
    
    Private _fldTimeCardSummaryListShowDate As System.Nullable(Of Boolean)
    
    Private _fldTimeCardSummaryListShowNotes As System.Nullable(Of Boolean)
    
    Private _fldTimeCardSummaryListShowProject As System.Nullable(Of Boolean)
    
    Private _fldTimeCardSummaryListShowRate As System.Nullable(Of Boolean)
    
    Private _fldTimeCardSummaryListShowStartEndTimes As System.Nullable(Of Boolean)
    
    Private _fldTimeCardSummaryListShowStatus As System.Nullable(Of Boolean)
    
    Private _fldTimeCardSummaryListShowWorkCode As System.Nullable(Of Boolean)
    
    Private _fldTimeCardSummaryListShowWorkCodeDescription As System.Nullable(Of Boolean)
    
    Private _fldTimeKeeper As System.Nullable(Of Boolean)
    
    Private _fldTimeSheetPrintGroupByProjects As System.Nullable(Of Boolean)
    
    Private _fldTimeSheetPrintInterval As System.Nullable(Of Integer)
    
    Private _fldTimeSheetPrintSubTotalsByDate As System.Nullable(Of Boolean)
    
    Private _fldTitle As String
    
    Private _fldToDosAdd As System.Nullable(Of Boolean)
    
    Private _fldToDosDel As System.Nullable(Of Boolean)
    
    Private _fldToDosEdit As System.Nullable(Of Boolean)
    
    Private _fldToDosHistory As System.Nullable(Of Boolean)
    
    Private _fldToDosTimeCard As System.Nullable(Of Boolean)
    
    Private _fldToDosTransfer As System.Nullable(Of Boolean)
    
    Private _fldTokenKey As System.Nullable(Of System.Guid)
    
    Private _fldWorkPhone As String
    
    Private _fldZip As String
    
    Private _FullName As String
    
    Private _GlobalRate As System.Nullable(Of Double)
    
    Private _HRManager As System.Nullable(Of Boolean)
    
    Private _LastFirstName As String
    
    Private _NumberSortOrder As System.Nullable(Of Double)
    
    Private _OTisPTO As System.Nullable(Of Boolean)
    
    Private _PortalEmail As String
    
    Private _PortalPassword As String
    
    Private _PreparerID As System.Nullable(Of Integer)
    
    Private _ProFileUse As System.Nullable(Of Boolean)
    
    Private _ProjectCompletion As System.Nullable(Of Boolean)
    
    Private _ProjectDateEdit As System.Nullable(Of Boolean)
    
    Private _ProjectEditWorkList As System.Nullable(Of Boolean)
    
    Private _ProjectNoteAdd As System.Nullable(Of Boolean)
    
    Private _ProjectNoteDelete As System.Nullable(Of Boolean)
    
    Private _ProjectNoteEdit As System.Nullable(Of Boolean)
    
    Private _QBOId As String
    
    Private _QBOSyncToken As String
    
    Private _ScheduleManage As System.Nullable(Of Boolean)
    
    Private _SendEmailReminders As System.Nullable(Of Boolean)
    
    Private _SetupBilling As System.Nullable(Of Boolean)
    
    Private _SetupContacts As System.Nullable(Of Boolean)
    
    Private _SetupDocuments As System.Nullable(Of Boolean)
    
    Private _SetupMyCompanyInfo As System.Nullable(Of Boolean)
    
    Private _SetupOutlookSync As System.Nullable(Of Boolean)
    
    Private _SetupProjects As System.Nullable(Of Boolean)
    
    Private _SetupSchedule As System.Nullable(Of Boolean)
    
    Private _SetupStaff As System.Nullable(Of Boolean)
    
    Private _Signature As String
    
    Private _StaffBudget As System.Nullable(Of Boolean)
    
    Private _StaffInformation As System.Nullable(Of Boolean)
    
    Private _SystemManager As System.Nullable(Of Boolean)
    
    Private _SystemSetup As System.Nullable(Of Boolean)
    
    Private _WorkWeek As System.Nullable(Of Integer)
    
    Private _tblMyCompanyInfo2s As System.Data.Linq.EntitySet(Of tblMyCompanyInfo2)
    
    Private _tblNotes As System.Data.Linq.EntitySet(Of tblNote)
    
    Private _EmployeeInformations As System.Data.Linq.EntitySet(Of EmployeeInformation)
    
    Private _tblMyCompanyInfo As System.Data.Linq.EntityRef(Of tblMyCompanyInfo)
    
    Public Sub New()
        MyBase.New
        Me._tblMyCompanyInfo2s = New System.Data.Linq.EntitySet(Of tblMyCompanyInfo2)(AddressOf Me.attach_tblMyCompanyInfo2s, AddressOf Me.detach_tblMyCompanyInfo2s)
        Me._tblNotes = New System.Data.Linq.EntitySet(Of tblNote)(AddressOf Me.attach_tblNotes, AddressOf Me.detach_tblNotes)
        Me._EmployeeInformations = New System.Data.Linq.EntitySet(Of EmployeeInformation)(AddressOf Me.attach_EmployeeInformations, AddressOf Me.detach_EmployeeInformations)
        Me._tblMyCompanyInfo = CType(Nothing, System.Data.Linq.EntityRef(Of tblMyCompanyInfo))
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmployeeID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmployeeID() As Integer
        Get
            Return Me._fldEmployeeID
        End Get
        Set
            If ((Me._fldEmployeeID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldEmployeeID = value
                Me.SendPropertyChanged("fldEmployeeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AllowNoteToTC", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property AllowNoteToTC() As System.Nullable(Of Boolean)
        Get
            Return Me._AllowNoteToTC
        End Get
        Set
            If (Me._AllowNoteToTC.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._AllowNoteToTC = value
                Me.SendPropertyChanged("AllowNoteToTC")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_BudgetSystem", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property BudgetSystem() As System.Nullable(Of Boolean)
        Get
            Return Me._BudgetSystem
        End Get
        Set
            If (Me._BudgetSystem.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._BudgetSystem = value
                Me.SendPropertyChanged("BudgetSystem")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_BudgetUpdate", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property BudgetUpdate() As System.Nullable(Of Boolean)
        Get
            Return Me._BudgetUpdate
        End Get
        Set
            If (Me._BudgetUpdate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._BudgetUpdate = value
                Me.SendPropertyChanged("BudgetUpdate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DashboardNote", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property DashboardNote() As String
        Get
            Return Me._DashboardNote
        End Get
        Set
            If (String.Equals(Me._DashboardNote, value) = false) Then
                Me.SendPropertyChanging
                Me._DashboardNote = value
                Me.SendPropertyChanged("DashboardNote")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DocumentRemove", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property DocumentRemove() As System.Nullable(Of Boolean)
        Get
            Return Me._DocumentRemove
        End Get
        Set
            If (Me._DocumentRemove.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._DocumentRemove = value
                Me.SendPropertyChanged("DocumentRemove")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_EmailReminderScheduleTypes", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property EmailReminderScheduleTypes() As String
        Get
            Return Me._EmailReminderScheduleTypes
        End Get
        Set
            If (String.Equals(Me._EmailReminderScheduleTypes, value) = false) Then
                Me.SendPropertyChanging
                Me._EmailReminderScheduleTypes = value
                Me.SendPropertyChanged("EmailReminderScheduleTypes")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_EnableLacerteSync", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property EnableLacerteSync() As System.Nullable(Of Boolean)
        Get
            Return Me._EnableLacerteSync
        End Get
        Set
            If (Me._EnableLacerteSync.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._EnableLacerteSync = value
                Me.SendPropertyChanged("EnableLacerteSync")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_FirstInitialLastName", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property FirstInitialLastName() As String
        Get
            Return Me._FirstInitialLastName
        End Get
        Set
            If (String.Equals(Me._FirstInitialLastName, value) = false) Then
                Me.SendPropertyChanging
                Me._FirstInitialLastName = value
                Me.SendPropertyChanged("FirstInitialLastName")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldActivityListManager", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldActivityListManager() As System.Nullable(Of Boolean)
        Get
            Return Me._fldActivityListManager
        End Get
        Set
            If (Me._fldActivityListManager.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldActivityListManager = value
                Me.SendPropertyChanged("fldActivityListManager")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAddressLine1", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAddressLine1() As String
        Get
            Return Me._fldAddressLine1
        End Get
        Set
            If (String.Equals(Me._fldAddressLine1, value) = false) Then
                Me.SendPropertyChanging
                Me._fldAddressLine1 = value
                Me.SendPropertyChanged("fldAddressLine1")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAddressLine2", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAddressLine2() As String
        Get
            Return Me._fldAddressLine2
        End Get
        Set
            If (String.Equals(Me._fldAddressLine2, value) = false) Then
                Me.SendPropertyChanging
                Me._fldAddressLine2 = value
                Me.SendPropertyChanged("fldAddressLine2")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAdmin", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAdmin() As System.Nullable(Of Boolean)
        Get
            Return Me._fldAdmin
        End Get
        Set
            If (Me._fldAdmin.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldAdmin = value
                Me.SendPropertyChanged("fldAdmin")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAllowAdd", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAllowAdd() As System.Nullable(Of Boolean)
        Get
            Return Me._fldAllowAdd
        End Get
        Set
            If (Me._fldAllowAdd.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldAllowAdd = value
                Me.SendPropertyChanged("fldAllowAdd")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAllowCallToTC", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAllowCallToTC() As System.Nullable(Of Boolean)
        Get
            Return Me._fldAllowCallToTC
        End Get
        Set
            If (Me._fldAllowCallToTC.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldAllowCallToTC = value
                Me.SendPropertyChanged("fldAllowCallToTC")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAllowDel", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAllowDel() As System.Nullable(Of Boolean)
        Get
            Return Me._fldAllowDel
        End Get
        Set
            If (Me._fldAllowDel.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldAllowDel = value
                Me.SendPropertyChanged("fldAllowDel")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAllowEdit", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAllowEdit() As System.Nullable(Of Boolean)
        Get
            Return Me._fldAllowEdit
        End Get
        Set
            If (Me._fldAllowEdit.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldAllowEdit = value
                Me.SendPropertyChanged("fldAllowEdit")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAllowPrivateContacts", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAllowPrivateContacts() As System.Nullable(Of Boolean)
        Get
            Return Me._fldAllowPrivateContacts
        End Get
        Set
            If (Me._fldAllowPrivateContacts.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldAllowPrivateContacts = value
                Me.SendPropertyChanged("fldAllowPrivateContacts")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAllowProjectToTC", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAllowProjectToTC() As System.Nullable(Of Boolean)
        Get
            Return Me._fldAllowProjectToTC
        End Get
        Set
            If (Me._fldAllowProjectToTC.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldAllowProjectToTC = value
                Me.SendPropertyChanged("fldAllowProjectToTC")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAllowProjNoteToTC", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAllowProjNoteToTC() As System.Nullable(Of Boolean)
        Get
            Return Me._fldAllowProjNoteToTC
        End Get
        Set
            If (Me._fldAllowProjNoteToTC.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldAllowProjNoteToTC = value
                Me.SendPropertyChanged("fldAllowProjNoteToTC")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAllowReviewToTC", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAllowReviewToTC() As System.Nullable(Of Boolean)
        Get
            Return Me._fldAllowReviewToTC
        End Get
        Set
            If (Me._fldAllowReviewToTC.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldAllowReviewToTC = value
                Me.SendPropertyChanged("fldAllowReviewToTC")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAllowScheduleToTC", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAllowScheduleToTC() As System.Nullable(Of Boolean)
        Get
            Return Me._fldAllowScheduleToTC
        End Get
        Set
            If (Me._fldAllowScheduleToTC.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldAllowScheduleToTC = value
                Me.SendPropertyChanged("fldAllowScheduleToTC")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAllowStatusToTC", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAllowStatusToTC() As System.Nullable(Of Boolean)
        Get
            Return Me._fldAllowStatusToTC
        End Get
        Set
            If (Me._fldAllowStatusToTC.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldAllowStatusToTC = value
                Me.SendPropertyChanged("fldAllowStatusToTC")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAllowToDoToTC", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAllowToDoToTC() As System.Nullable(Of Boolean)
        Get
            Return Me._fldAllowToDoToTC
        End Get
        Set
            If (Me._fldAllowToDoToTC.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldAllowToDoToTC = value
                Me.SendPropertyChanged("fldAllowToDoToTC")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAltAdd", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAltAdd() As System.Nullable(Of Boolean)
        Get
            Return Me._fldAltAdd
        End Get
        Set
            If (Me._fldAltAdd.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldAltAdd = value
                Me.SendPropertyChanged("fldAltAdd")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAltDel", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAltDel() As System.Nullable(Of Boolean)
        Get
            Return Me._fldAltDel
        End Get
        Set
            If (Me._fldAltDel.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldAltDel = value
                Me.SendPropertyChanged("fldAltDel")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAltEdit", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAltEdit() As System.Nullable(Of Boolean)
        Get
            Return Me._fldAltEdit
        End Get
        Set
            If (Me._fldAltEdit.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldAltEdit = value
                Me.SendPropertyChanged("fldAltEdit")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAlwaysConnectToQuickBooks", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAlwaysConnectToQuickBooks() As System.Nullable(Of Boolean)
        Get
            Return Me._fldAlwaysConnectToQuickBooks
        End Get
        Set
            If (Me._fldAlwaysConnectToQuickBooks.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldAlwaysConnectToQuickBooks = value
                Me.SendPropertyChanged("fldAlwaysConnectToQuickBooks")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAppointmentManager", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAppointmentManager() As System.Nullable(Of Boolean)
        Get
            Return Me._fldAppointmentManager
        End Get
        Set
            If (Me._fldAppointmentManager.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldAppointmentManager = value
                Me.SendPropertyChanged("fldAppointmentManager")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAttorney", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAttorney() As System.Nullable(Of Boolean)
        Get
            Return Me._fldAttorney
        End Get
        Set
            If (Me._fldAttorney.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldAttorney = value
                Me.SendPropertyChanged("fldAttorney")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAudit", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAudit() As String
        Get
            Return Me._fldAudit
        End Get
        Set
            If (String.Equals(Me._fldAudit, value) = false) Then
                Me.SendPropertyChanging
                Me._fldAudit = value
                Me.SendPropertyChanged("fldAudit")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldBeginningBalance", DbType:="Money", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldBeginningBalance() As System.Nullable(Of Decimal)
        Get
            Return Me._fldBeginningBalance
        End Get
        Set
            If (Me._fldBeginningBalance.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldBeginningBalance = value
                Me.SendPropertyChanged("fldBeginningBalance")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldBillingInvoicing", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldBillingInvoicing() As System.Nullable(Of Boolean)
        Get
            Return Me._fldBillingInvoicing
        End Get
        Set
            If (Me._fldBillingInvoicing.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldBillingInvoicing = value
                Me.SendPropertyChanged("fldBillingInvoicing")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldBillingInvoicingReadOnly", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldBillingInvoicingReadOnly() As System.Nullable(Of Boolean)
        Get
            Return Me._fldBillingInvoicingReadOnly
        End Get
        Set
            If (Me._fldBillingInvoicingReadOnly.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldBillingInvoicingReadOnly = value
                Me.SendPropertyChanged("fldBillingInvoicingReadOnly")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldBillingManager", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldBillingManager() As System.Nullable(Of Boolean)
        Get
            Return Me._fldBillingManager
        End Get
        Set
            If (Me._fldBillingManager.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldBillingManager = value
                Me.SendPropertyChanged("fldBillingManager")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldBillingReceivables", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldBillingReceivables() As System.Nullable(Of Boolean)
        Get
            Return Me._fldBillingReceivables
        End Get
        Set
            If (Me._fldBillingReceivables.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldBillingReceivables = value
                Me.SendPropertyChanged("fldBillingReceivables")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldBillingReports", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldBillingReports() As System.Nullable(Of Boolean)
        Get
            Return Me._fldBillingReports
        End Get
        Set
            If (Me._fldBillingReports.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldBillingReports = value
                Me.SendPropertyChanged("fldBillingReports")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldBillingWIP", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldBillingWIP() As System.Nullable(Of Boolean)
        Get
            Return Me._fldBillingWIP
        End Get
        Set
            If (Me._fldBillingWIP.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldBillingWIP = value
                Me.SendPropertyChanged("fldBillingWIP")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldBirthdate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldBirthdate() As System.Nullable(Of Date)
        Get
            Return Me._fldBirthdate
        End Get
        Set
            If (Me._fldBirthdate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldBirthdate = value
                Me.SendPropertyChanged("fldBirthdate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCallsAdd", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCallsAdd() As System.Nullable(Of Boolean)
        Get
            Return Me._fldCallsAdd
        End Get
        Set
            If (Me._fldCallsAdd.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCallsAdd = value
                Me.SendPropertyChanged("fldCallsAdd")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCallsDel", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCallsDel() As System.Nullable(Of Boolean)
        Get
            Return Me._fldCallsDel
        End Get
        Set
            If (Me._fldCallsDel.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCallsDel = value
                Me.SendPropertyChanged("fldCallsDel")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCallsEdit", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCallsEdit() As System.Nullable(Of Boolean)
        Get
            Return Me._fldCallsEdit
        End Get
        Set
            If (Me._fldCallsEdit.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCallsEdit = value
                Me.SendPropertyChanged("fldCallsEdit")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCallsHistory", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCallsHistory() As System.Nullable(Of Boolean)
        Get
            Return Me._fldCallsHistory
        End Get
        Set
            If (Me._fldCallsHistory.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCallsHistory = value
                Me.SendPropertyChanged("fldCallsHistory")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCallsTimeCard", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCallsTimeCard() As System.Nullable(Of Boolean)
        Get
            Return Me._fldCallsTimeCard
        End Get
        Set
            If (Me._fldCallsTimeCard.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCallsTimeCard = value
                Me.SendPropertyChanged("fldCallsTimeCard")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCallsTransfer", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCallsTransfer() As System.Nullable(Of Boolean)
        Get
            Return Me._fldCallsTransfer
        End Get
        Set
            If (Me._fldCallsTransfer.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCallsTransfer = value
                Me.SendPropertyChanged("fldCallsTransfer")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCity", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCity() As String
        Get
            Return Me._fldCity
        End Get
        Set
            If (String.Equals(Me._fldCity, value) = false) Then
                Me.SendPropertyChanging
                Me._fldCity = value
                Me.SendPropertyChanged("fldCity")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCompanyID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCompanyID() As System.Nullable(Of Integer)
        Get
            Return Me._fldCompanyID
        End Get
        Set
            If (Me._fldCompanyID.Equals(value) = false) Then
                If Me._tblMyCompanyInfo.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging
                Me._fldCompanyID = value
                Me.SendPropertyChanged("fldCompanyID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldComputerName", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldComputerName() As String
        Get
            Return Me._fldComputerName
        End Get
        Set
            If (String.Equals(Me._fldComputerName, value) = false) Then
                Me.SendPropertyChanging
                Me._fldComputerName = value
                Me.SendPropertyChanged("fldComputerName")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldContactAdd", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldContactAdd() As System.Nullable(Of Boolean)
        Get
            Return Me._fldContactAdd
        End Get
        Set
            If (Me._fldContactAdd.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldContactAdd = value
                Me.SendPropertyChanged("fldContactAdd")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldContactClientServices", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldContactClientServices() As System.Nullable(Of Boolean)
        Get
            Return Me._fldContactClientServices
        End Get
        Set
            If (Me._fldContactClientServices.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldContactClientServices = value
                Me.SendPropertyChanged("fldContactClientServices")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldContactDel", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldContactDel() As System.Nullable(Of Boolean)
        Get
            Return Me._fldContactDel
        End Get
        Set
            If (Me._fldContactDel.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldContactDel = value
                Me.SendPropertyChanged("fldContactDel")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldContactEdit", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldContactEdit() As System.Nullable(Of Boolean)
        Get
            Return Me._fldContactEdit
        End Get
        Set
            If (Me._fldContactEdit.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldContactEdit = value
                Me.SendPropertyChanged("fldContactEdit")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldContactFinancialInfo", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldContactFinancialInfo() As System.Nullable(Of Boolean)
        Get
            Return Me._fldContactFinancialInfo
        End Get
        Set
            If (Me._fldContactFinancialInfo.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldContactFinancialInfo = value
                Me.SendPropertyChanged("fldContactFinancialInfo")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldContactManager", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldContactManager() As System.Nullable(Of Boolean)
        Get
            Return Me._fldContactManager
        End Get
        Set
            If (Me._fldContactManager.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldContactManager = value
                Me.SendPropertyChanged("fldContactManager")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldContactReports", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldContactReports() As System.Nullable(Of Boolean)
        Get
            Return Me._fldContactReports
        End Get
        Set
            If (Me._fldContactReports.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldContactReports = value
                Me.SendPropertyChanged("fldContactReports")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCurrentlyLoggedIn", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCurrentlyLoggedIn() As System.Nullable(Of Boolean)
        Get
            Return Me._fldCurrentlyLoggedIn
        End Get
        Set
            If (Me._fldCurrentlyLoggedIn.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCurrentlyLoggedIn = value
                Me.SendPropertyChanged("fldCurrentlyLoggedIn")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDateLastEmployed", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDateLastEmployed() As System.Nullable(Of Date)
        Get
            Return Me._fldDateLastEmployed
        End Get
        Set
            If (Me._fldDateLastEmployed.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDateLastEmployed = value
                Me.SendPropertyChanged("fldDateLastEmployed")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDefaultApptWorkCodeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDefaultApptWorkCodeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldDefaultApptWorkCodeID
        End Get
        Set
            If (Me._fldDefaultApptWorkCodeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDefaultApptWorkCodeID = value
                Me.SendPropertyChanged("fldDefaultApptWorkCodeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDefaultCallWorkCodeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDefaultCallWorkCodeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldDefaultCallWorkCodeID
        End Get
        Set
            If (Me._fldDefaultCallWorkCodeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDefaultCallWorkCodeID = value
                Me.SendPropertyChanged("fldDefaultCallWorkCodeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDefaultTab", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDefaultTab() As System.Nullable(Of Integer)
        Get
            Return Me._fldDefaultTab
        End Get
        Set
            If (Me._fldDefaultTab.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDefaultTab = value
                Me.SendPropertyChanged("fldDefaultTab")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDefaultToDoWorkCodeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDefaultToDoWorkCodeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldDefaultToDoWorkCodeID
        End Get
        Set
            If (Me._fldDefaultToDoWorkCodeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDefaultToDoWorkCodeID = value
                Me.SendPropertyChanged("fldDefaultToDoWorkCodeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDisplayBalloonsForNewEvents", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDisplayBalloonsForNewEvents() As System.Nullable(Of Boolean)
        Get
            Return Me._fldDisplayBalloonsForNewEvents
        End Get
        Set
            If (Me._fldDisplayBalloonsForNewEvents.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDisplayBalloonsForNewEvents = value
                Me.SendPropertyChanged("fldDisplayBalloonsForNewEvents")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentAdd", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentAdd() As System.Nullable(Of Boolean)
        Get
            Return Me._fldDocumentAdd
        End Get
        Set
            If (Me._fldDocumentAdd.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentAdd = value
                Me.SendPropertyChanged("fldDocumentAdd")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentCopyFile", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentCopyFile() As System.Nullable(Of Boolean)
        Get
            Return Me._fldDocumentCopyFile
        End Get
        Set
            If (Me._fldDocumentCopyFile.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentCopyFile = value
                Me.SendPropertyChanged("fldDocumentCopyFile")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentCreate", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentCreate() As System.Nullable(Of Boolean)
        Get
            Return Me._fldDocumentCreate
        End Get
        Set
            If (Me._fldDocumentCreate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentCreate = value
                Me.SendPropertyChanged("fldDocumentCreate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentDelete", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentDelete() As System.Nullable(Of Boolean)
        Get
            Return Me._fldDocumentDelete
        End Get
        Set
            If (Me._fldDocumentDelete.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentDelete = value
                Me.SendPropertyChanged("fldDocumentDelete")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentDetails", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentDetails() As System.Nullable(Of Boolean)
        Get
            Return Me._fldDocumentDetails
        End Get
        Set
            If (Me._fldDocumentDetails.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentDetails = value
                Me.SendPropertyChanged("fldDocumentDetails")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentEmail", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentEmail() As System.Nullable(Of Boolean)
        Get
            Return Me._fldDocumentEmail
        End Get
        Set
            If (Me._fldDocumentEmail.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentEmail = value
                Me.SendPropertyChanged("fldDocumentEmail")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentManager", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentManager() As System.Nullable(Of Boolean)
        Get
            Return Me._fldDocumentManager
        End Get
        Set
            If (Me._fldDocumentManager.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentManager = value
                Me.SendPropertyChanged("fldDocumentManager")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentPostStatus", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentPostStatus() As System.Nullable(Of Boolean)
        Get
            Return Me._fldDocumentPostStatus
        End Get
        Set
            If (Me._fldDocumentPostStatus.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentPostStatus = value
                Me.SendPropertyChanged("fldDocumentPostStatus")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentReports", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentReports() As System.Nullable(Of Boolean)
        Get
            Return Me._fldDocumentReports
        End Get
        Set
            If (Me._fldDocumentReports.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentReports = value
                Me.SendPropertyChanged("fldDocumentReports")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentReviewManager", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentReviewManager() As System.Nullable(Of Boolean)
        Get
            Return Me._fldDocumentReviewManager
        End Get
        Set
            If (Me._fldDocumentReviewManager.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentReviewManager = value
                Me.SendPropertyChanged("fldDocumentReviewManager")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentTimeCard", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentTimeCard() As System.Nullable(Of Boolean)
        Get
            Return Me._fldDocumentTimeCard
        End Get
        Set
            If (Me._fldDocumentTimeCard.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentTimeCard = value
                Me.SendPropertyChanged("fldDocumentTimeCard")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmailAddress", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmailAddress() As String
        Get
            Return Me._fldEmailAddress
        End Get
        Set
            If (String.Equals(Me._fldEmailAddress, value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmailAddress = value
                Me.SendPropertyChanged("fldEmailAddress")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmployeeBurden", DbType:="Money", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmployeeBurden() As System.Nullable(Of Decimal)
        Get
            Return Me._fldEmployeeBurden
        End Get
        Set
            If (Me._fldEmployeeBurden.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmployeeBurden = value
                Me.SendPropertyChanged("fldEmployeeBurden")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmployeeHireDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmployeeHireDate() As System.Nullable(Of Date)
        Get
            Return Me._fldEmployeeHireDate
        End Get
        Set
            If (Me._fldEmployeeHireDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmployeeHireDate = value
                Me.SendPropertyChanged("fldEmployeeHireDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmployeeLastReview", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmployeeLastReview() As System.Nullable(Of Date)
        Get
            Return Me._fldEmployeeLastReview
        End Get
        Set
            If (Me._fldEmployeeLastReview.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmployeeLastReview = value
                Me.SendPropertyChanged("fldEmployeeLastReview")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmployeeNotes", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmployeeNotes() As String
        Get
            Return Me._fldEmployeeNotes
        End Get
        Set
            If (String.Equals(Me._fldEmployeeNotes, value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmployeeNotes = value
                Me.SendPropertyChanged("fldEmployeeNotes")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmployeeSpouseName", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmployeeSpouseName() As String
        Get
            Return Me._fldEmployeeSpouseName
        End Get
        Set
            If (String.Equals(Me._fldEmployeeSpouseName, value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmployeeSpouseName = value
                Me.SendPropertyChanged("fldEmployeeSpouseName")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmployeeSpouseWorkPhone", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmployeeSpouseWorkPhone() As String
        Get
            Return Me._fldEmployeeSpouseWorkPhone
        End Get
        Set
            If (String.Equals(Me._fldEmployeeSpouseWorkPhone, value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmployeeSpouseWorkPhone = value
                Me.SendPropertyChanged("fldEmployeeSpouseWorkPhone")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmployeeWCDefaultID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmployeeWCDefaultID() As System.Nullable(Of Integer)
        Get
            Return Me._fldEmployeeWCDefaultID
        End Get
        Set
            If (Me._fldEmployeeWCDefaultID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmployeeWCDefaultID = value
                Me.SendPropertyChanged("fldEmployeeWCDefaultID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmpPopupCall", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmpPopupCall() As System.Nullable(Of Boolean)
        Get
            Return Me._fldEmpPopupCall
        End Get
        Set
            If (Me._fldEmpPopupCall.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmpPopupCall = value
                Me.SendPropertyChanged("fldEmpPopupCall")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmpPopupEmail", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmpPopupEmail() As System.Nullable(Of Boolean)
        Get
            Return Me._fldEmpPopupEmail
        End Get
        Set
            If (Me._fldEmpPopupEmail.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmpPopupEmail = value
                Me.SendPropertyChanged("fldEmpPopupEmail")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmpPopupEstimate", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmpPopupEstimate() As System.Nullable(Of Boolean)
        Get
            Return Me._fldEmpPopupEstimate
        End Get
        Set
            If (Me._fldEmpPopupEstimate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmpPopupEstimate = value
                Me.SendPropertyChanged("fldEmpPopupEstimate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmpPopupProject", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmpPopupProject() As System.Nullable(Of Boolean)
        Get
            Return Me._fldEmpPopupProject
        End Get
        Set
            If (Me._fldEmpPopupProject.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmpPopupProject = value
                Me.SendPropertyChanged("fldEmpPopupProject")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmpPopupReview", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmpPopupReview() As System.Nullable(Of Boolean)
        Get
            Return Me._fldEmpPopupReview
        End Get
        Set
            If (Me._fldEmpPopupReview.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmpPopupReview = value
                Me.SendPropertyChanged("fldEmpPopupReview")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmpPopupSched", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmpPopupSched() As System.Nullable(Of Boolean)
        Get
            Return Me._fldEmpPopupSched
        End Get
        Set
            If (Me._fldEmpPopupSched.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmpPopupSched = value
                Me.SendPropertyChanged("fldEmpPopupSched")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmpPopupStatus", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmpPopupStatus() As System.Nullable(Of Boolean)
        Get
            Return Me._fldEmpPopupStatus
        End Get
        Set
            If (Me._fldEmpPopupStatus.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmpPopupStatus = value
                Me.SendPropertyChanged("fldEmpPopupStatus")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmpPopupTodo", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmpPopupTodo() As System.Nullable(Of Boolean)
        Get
            Return Me._fldEmpPopupTodo
        End Get
        Set
            If (Me._fldEmpPopupTodo.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmpPopupTodo = value
                Me.SendPropertyChanged("fldEmpPopupTodo")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldESignatureFormLetterRequests", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldESignatureFormLetterRequests() As System.Nullable(Of Boolean)
        Get
            Return Me._fldESignatureFormLetterRequests
        End Get
        Set
            If (Me._fldESignatureFormLetterRequests.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldESignatureFormLetterRequests = value
                Me.SendPropertyChanged("fldESignatureFormLetterRequests")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldESignatureRequests", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldESignatureRequests() As System.Nullable(Of Boolean)
        Get
            Return Me._fldESignatureRequests
        End Get
        Set
            If (Me._fldESignatureRequests.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldESignatureRequests = value
                Me.SendPropertyChanged("fldESignatureRequests")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldExchangeAuthStatus", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldExchangeAuthStatus() As System.Nullable(Of Integer)
        Get
            Return Me._fldExchangeAuthStatus
        End Get
        Set
            If (Me._fldExchangeAuthStatus.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldExchangeAuthStatus = value
                Me.SendPropertyChanged("fldExchangeAuthStatus")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldExchangeCalendarSettings", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldExchangeCalendarSettings() As String
        Get
            Return Me._fldExchangeCalendarSettings
        End Get
        Set
            If (String.Equals(Me._fldExchangeCalendarSettings, value) = false) Then
                Me.SendPropertyChanging
                Me._fldExchangeCalendarSettings = value
                Me.SendPropertyChanged("fldExchangeCalendarSettings")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldExchangeContactLastSyncDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldExchangeContactLastSyncDate() As System.Nullable(Of Date)
        Get
            Return Me._fldExchangeContactLastSyncDate
        End Get
        Set
            If (Me._fldExchangeContactLastSyncDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldExchangeContactLastSyncDate = value
                Me.SendPropertyChanged("fldExchangeContactLastSyncDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldExchangeContactSettings", DbType:="Xml", CanBeNull:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldExchangeContactSettings() As System.Xml.Linq.XElement
        Get
            Return Me._fldExchangeContactSettings
        End Get
        Set
            If (Object.Equals(Me._fldExchangeContactSettings, value) = false) Then
                Me.SendPropertyChanging
                Me._fldExchangeContactSettings = value
                Me.SendPropertyChanged("fldExchangeContactSettings")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldExchangeContactSyncWatermark", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldExchangeContactSyncWatermark() As String
        Get
            Return Me._fldExchangeContactSyncWatermark
        End Get
        Set
            If (String.Equals(Me._fldExchangeContactSyncWatermark, value) = false) Then
                Me.SendPropertyChanging
                Me._fldExchangeContactSyncWatermark = value
                Me.SendPropertyChanged("fldExchangeContactSyncWatermark")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldExchangeMailSettings", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldExchangeMailSettings() As String
        Get
            Return Me._fldExchangeMailSettings
        End Get
        Set
            If (String.Equals(Me._fldExchangeMailSettings, value) = false) Then
                Me.SendPropertyChanging
                Me._fldExchangeMailSettings = value
                Me.SendPropertyChanged("fldExchangeMailSettings")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldExchangeServerURL", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldExchangeServerURL() As String
        Get
            Return Me._fldExchangeServerURL
        End Get
        Set
            If (String.Equals(Me._fldExchangeServerURL, value) = false) Then
                Me.SendPropertyChanging
                Me._fldExchangeServerURL = value
                Me.SendPropertyChanged("fldExchangeServerURL")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldExchangeTaskSettings", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldExchangeTaskSettings() As String
        Get
            Return Me._fldExchangeTaskSettings
        End Get
        Set
            If (String.Equals(Me._fldExchangeTaskSettings, value) = false) Then
                Me.SendPropertyChanging
                Me._fldExchangeTaskSettings = value
                Me.SendPropertyChanged("fldExchangeTaskSettings")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldExchangeUserLogin", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldExchangeUserLogin() As String
        Get
            Return Me._fldExchangeUserLogin
        End Get
        Set
            If (String.Equals(Me._fldExchangeUserLogin, value) = false) Then
                Me.SendPropertyChanging
                Me._fldExchangeUserLogin = value
                Me.SendPropertyChanged("fldExchangeUserLogin")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldExchangeUserOAuthExpirationDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldExchangeUserOAuthExpirationDate() As System.Nullable(Of Date)
        Get
            Return Me._fldExchangeUserOAuthExpirationDate
        End Get
        Set
            If (Me._fldExchangeUserOAuthExpirationDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldExchangeUserOAuthExpirationDate = value
                Me.SendPropertyChanged("fldExchangeUserOAuthExpirationDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldExchangeUserOAuthToken", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldExchangeUserOAuthToken() As String
        Get
            Return Me._fldExchangeUserOAuthToken
        End Get
        Set
            If (String.Equals(Me._fldExchangeUserOAuthToken, value) = false) Then
                Me.SendPropertyChanging
                Me._fldExchangeUserOAuthToken = value
                Me.SendPropertyChanged("fldExchangeUserOAuthToken")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldExchangeUserPassword", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldExchangeUserPassword() As String
        Get
            Return Me._fldExchangeUserPassword
        End Get
        Set
            If (String.Equals(Me._fldExchangeUserPassword, value) = false) Then
                Me.SendPropertyChanging
                Me._fldExchangeUserPassword = value
                Me.SendPropertyChanged("fldExchangeUserPassword")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldExchangeUserUniqueID", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldExchangeUserUniqueID() As String
        Get
            Return Me._fldExchangeUserUniqueID
        End Get
        Set
            If (String.Equals(Me._fldExchangeUserUniqueID, value) = false) Then
                Me.SendPropertyChanging
                Me._fldExchangeUserUniqueID = value
                Me.SendPropertyChanged("fldExchangeUserUniqueID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldFax", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldFax() As String
        Get
            Return Me._fldFax
        End Get
        Set
            If (String.Equals(Me._fldFax, value) = false) Then
                Me.SendPropertyChanging
                Me._fldFax = value
                Me.SendPropertyChanged("fldFax")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldFirstName", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldFirstName() As String
        Get
            Return Me._fldFirstName
        End Get
        Set
            If (String.Equals(Me._fldFirstName, value) = false) Then
                Me.SendPropertyChanging
                Me._fldFirstName = value
                Me.SendPropertyChanged("fldFirstName")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldHomePhone", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldHomePhone() As String
        Get
            Return Me._fldHomePhone
        End Get
        Set
            If (String.Equals(Me._fldHomePhone, value) = false) Then
                Me.SendPropertyChanging
                Me._fldHomePhone = value
                Me.SendPropertyChanged("fldHomePhone")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldImagerAutoSize", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldImagerAutoSize() As System.Nullable(Of Integer)
        Get
            Return Me._fldImagerAutoSize
        End Get
        Set
            If (Me._fldImagerAutoSize.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldImagerAutoSize = value
                Me.SendPropertyChanged("fldImagerAutoSize")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldImagerHeight", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldImagerHeight() As System.Nullable(Of Integer)
        Get
            Return Me._fldImagerHeight
        End Get
        Set
            If (Me._fldImagerHeight.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldImagerHeight = value
                Me.SendPropertyChanged("fldImagerHeight")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldImagerShowToolbar", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldImagerShowToolbar() As System.Nullable(Of Boolean)
        Get
            Return Me._fldImagerShowToolbar
        End Get
        Set
            If (Me._fldImagerShowToolbar.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldImagerShowToolbar = value
                Me.SendPropertyChanged("fldImagerShowToolbar")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldImagerWidth", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldImagerWidth() As System.Nullable(Of Integer)
        Get
            Return Me._fldImagerWidth
        End Get
        Set
            If (Me._fldImagerWidth.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldImagerWidth = value
                Me.SendPropertyChanged("fldImagerWidth")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInitials", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInitials() As String
        Get
            Return Me._fldInitials
        End Get
        Set
            If (String.Equals(Me._fldInitials, value) = false) Then
                Me.SendPropertyChanging
                Me._fldInitials = value
                Me.SendPropertyChanged("fldInitials")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldIPAddress", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldIPAddress() As String
        Get
            Return Me._fldIPAddress
        End Get
        Set
            If (String.Equals(Me._fldIPAddress, value) = false) Then
                Me.SendPropertyChanging
                Me._fldIPAddress = value
                Me.SendPropertyChanged("fldIPAddress")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldIsSalary", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldIsSalary() As System.Nullable(Of Boolean)
        Get
            Return Me._fldIsSalary
        End Get
        Set
            If (Me._fldIsSalary.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldIsSalary = value
                Me.SendPropertyChanged("fldIsSalary")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldLastName", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldLastName() As String
        Get
            Return Me._fldLastName
        End Get
        Set
            If (String.Equals(Me._fldLastName, value) = false) Then
                Me.SendPropertyChanging
                Me._fldLastName = value
                Me.SendPropertyChanged("fldLastName")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldLinkAdd", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldLinkAdd() As System.Nullable(Of Boolean)
        Get
            Return Me._fldLinkAdd
        End Get
        Set
            If (Me._fldLinkAdd.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldLinkAdd = value
                Me.SendPropertyChanged("fldLinkAdd")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldLinkDel", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldLinkDel() As System.Nullable(Of Boolean)
        Get
            Return Me._fldLinkDel
        End Get
        Set
            If (Me._fldLinkDel.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldLinkDel = value
                Me.SendPropertyChanged("fldLinkDel")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldLoginAutomatically", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldLoginAutomatically() As System.Nullable(Of Boolean)
        Get
            Return Me._fldLoginAutomatically
        End Get
        Set
            If (Me._fldLoginAutomatically.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldLoginAutomatically = value
                Me.SendPropertyChanged("fldLoginAutomatically")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldLoginName", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldLoginName() As String
        Get
            Return Me._fldLoginName
        End Get
        Set
            If (String.Equals(Me._fldLoginName, value) = false) Then
                Me.SendPropertyChanging
                Me._fldLoginName = value
                Me.SendPropertyChanged("fldLoginName")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldMiddleInitial", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldMiddleInitial() As String
        Get
            Return Me._fldMiddleInitial
        End Get
        Set
            If (String.Equals(Me._fldMiddleInitial, value) = false) Then
                Me.SendPropertyChanging
                Me._fldMiddleInitial = value
                Me.SendPropertyChanged("fldMiddleInitial")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldMobileAccess", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldMobileAccess() As System.Nullable(Of Boolean)
        Get
            Return Me._fldMobileAccess
        End Get
        Set
            If (Me._fldMobileAccess.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldMobileAccess = value
                Me.SendPropertyChanged("fldMobileAccess")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldMobilePhone", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldMobilePhone() As String
        Get
            Return Me._fldMobilePhone
        End Get
        Set
            If (String.Equals(Me._fldMobilePhone, value) = false) Then
                Me.SendPropertyChanging
                Me._fldMobilePhone = value
                Me.SendPropertyChanged("fldMobilePhone")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldNotesAdd", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldNotesAdd() As System.Nullable(Of Boolean)
        Get
            Return Me._fldNotesAdd
        End Get
        Set
            If (Me._fldNotesAdd.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldNotesAdd = value
                Me.SendPropertyChanged("fldNotesAdd")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldNotesDel", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldNotesDel() As System.Nullable(Of Boolean)
        Get
            Return Me._fldNotesDel
        End Get
        Set
            If (Me._fldNotesDel.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldNotesDel = value
                Me.SendPropertyChanged("fldNotesDel")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldNotesEdit", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldNotesEdit() As System.Nullable(Of Boolean)
        Get
            Return Me._fldNotesEdit
        End Get
        Set
            If (Me._fldNotesEdit.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldNotesEdit = value
                Me.SendPropertyChanged("fldNotesEdit")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldNotesHistory", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldNotesHistory() As System.Nullable(Of Boolean)
        Get
            Return Me._fldNotesHistory
        End Get
        Set
            If (Me._fldNotesHistory.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldNotesHistory = value
                Me.SendPropertyChanged("fldNotesHistory")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldNotesTimeCard", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldNotesTimeCard() As System.Nullable(Of Boolean)
        Get
            Return Me._fldNotesTimeCard
        End Get
        Set
            If (Me._fldNotesTimeCard.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldNotesTimeCard = value
                Me.SendPropertyChanged("fldNotesTimeCard")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldOfficer", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldOfficer() As System.Nullable(Of Boolean)
        Get
            Return Me._fldOfficer
        End Get
        Set
            If (Me._fldOfficer.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldOfficer = value
                Me.SendPropertyChanged("fldOfficer")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldOutlookSyncAutoEnabled", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldOutlookSyncAutoEnabled() As System.Nullable(Of Boolean)
        Get
            Return Me._fldOutlookSyncAutoEnabled
        End Get
        Set
            If (Me._fldOutlookSyncAutoEnabled.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldOutlookSyncAutoEnabled = value
                Me.SendPropertyChanged("fldOutlookSyncAutoEnabled")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldOutlookSyncCalls", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldOutlookSyncCalls() As System.Nullable(Of Boolean)
        Get
            Return Me._fldOutlookSyncCalls
        End Get
        Set
            If (Me._fldOutlookSyncCalls.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldOutlookSyncCalls = value
                Me.SendPropertyChanged("fldOutlookSyncCalls")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldOutlookSyncCallsCompleted", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldOutlookSyncCallsCompleted() As System.Nullable(Of Boolean)
        Get
            Return Me._fldOutlookSyncCallsCompleted
        End Get
        Set
            If (Me._fldOutlookSyncCallsCompleted.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldOutlookSyncCallsCompleted = value
                Me.SendPropertyChanged("fldOutlookSyncCallsCompleted")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldOutlookSyncCategories", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldOutlookSyncCategories() As System.Nullable(Of Boolean)
        Get
            Return Me._fldOutlookSyncCategories
        End Get
        Set
            If (Me._fldOutlookSyncCategories.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldOutlookSyncCategories = value
                Me.SendPropertyChanged("fldOutlookSyncCategories")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldOutlookSyncContacts", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldOutlookSyncContacts() As System.Nullable(Of Boolean)
        Get
            Return Me._fldOutlookSyncContacts
        End Get
        Set
            If (Me._fldOutlookSyncContacts.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldOutlookSyncContacts = value
                Me.SendPropertyChanged("fldOutlookSyncContacts")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldOutlookSyncContactsAccountManager", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldOutlookSyncContactsAccountManager() As System.Nullable(Of Boolean)
        Get
            Return Me._fldOutlookSyncContactsAccountManager
        End Get
        Set
            If (Me._fldOutlookSyncContactsAccountManager.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldOutlookSyncContactsAccountManager = value
                Me.SendPropertyChanged("fldOutlookSyncContactsAccountManager")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldOutlookSyncEmail", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldOutlookSyncEmail() As System.Nullable(Of Boolean)
        Get
            Return Me._fldOutlookSyncEmail
        End Get
        Set
            If (Me._fldOutlookSyncEmail.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldOutlookSyncEmail = value
                Me.SendPropertyChanged("fldOutlookSyncEmail")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldOutlookSyncFrom", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldOutlookSyncFrom() As System.Nullable(Of Boolean)
        Get
            Return Me._fldOutlookSyncFrom
        End Get
        Set
            If (Me._fldOutlookSyncFrom.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldOutlookSyncFrom = value
                Me.SendPropertyChanged("fldOutlookSyncFrom")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldOutlookSyncInterval", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldOutlookSyncInterval() As System.Nullable(Of Integer)
        Get
            Return Me._fldOutlookSyncInterval
        End Get
        Set
            If (Me._fldOutlookSyncInterval.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldOutlookSyncInterval = value
                Me.SendPropertyChanged("fldOutlookSyncInterval")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldOutlookSyncSchedule", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldOutlookSyncSchedule() As System.Nullable(Of Boolean)
        Get
            Return Me._fldOutlookSyncSchedule
        End Get
        Set
            If (Me._fldOutlookSyncSchedule.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldOutlookSyncSchedule = value
                Me.SendPropertyChanged("fldOutlookSyncSchedule")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldOutlookSyncScheduleCompleted", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldOutlookSyncScheduleCompleted() As System.Nullable(Of Boolean)
        Get
            Return Me._fldOutlookSyncScheduleCompleted
        End Get
        Set
            If (Me._fldOutlookSyncScheduleCompleted.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldOutlookSyncScheduleCompleted = value
                Me.SendPropertyChanged("fldOutlookSyncScheduleCompleted")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldOutlookSyncTo", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldOutlookSyncTo() As System.Nullable(Of Boolean)
        Get
            Return Me._fldOutlookSyncTo
        End Get
        Set
            If (Me._fldOutlookSyncTo.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldOutlookSyncTo = value
                Me.SendPropertyChanged("fldOutlookSyncTo")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldOutlookSyncToDos", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldOutlookSyncToDos() As System.Nullable(Of Boolean)
        Get
            Return Me._fldOutlookSyncToDos
        End Get
        Set
            If (Me._fldOutlookSyncToDos.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldOutlookSyncToDos = value
                Me.SendPropertyChanged("fldOutlookSyncToDos")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldOutlookSyncToDosCompleted", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldOutlookSyncToDosCompleted() As System.Nullable(Of Boolean)
        Get
            Return Me._fldOutlookSyncToDosCompleted
        End Get
        Set
            If (Me._fldOutlookSyncToDosCompleted.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldOutlookSyncToDosCompleted = value
                Me.SendPropertyChanged("fldOutlookSyncToDosCompleted")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldOwner", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldOwner() As System.Nullable(Of Boolean)
        Get
            Return Me._fldOwner
        End Get
        Set
            If (Me._fldOwner.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldOwner = value
                Me.SendPropertyChanged("fldOwner")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPager", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPager() As String
        Get
            Return Me._fldPager
        End Get
        Set
            If (String.Equals(Me._fldPager, value) = false) Then
                Me.SendPropertyChanging
                Me._fldPager = value
                Me.SendPropertyChanged("fldPager")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPalmPilotAccountManagerFlag", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPalmPilotAccountManagerFlag() As System.Nullable(Of Boolean)
        Get
            Return Me._fldPalmPilotAccountManagerFlag
        End Get
        Set
            If (Me._fldPalmPilotAccountManagerFlag.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPalmPilotAccountManagerFlag = value
                Me.SendPropertyChanged("fldPalmPilotAccountManagerFlag")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPassword", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPassword() As String
        Get
            Return Me._fldPassword
        End Get
        Set
            If (String.Equals(Me._fldPassword, value) = false) Then
                Me.SendPropertyChanging
                Me._fldPassword = value
                Me.SendPropertyChanged("fldPassword")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPersonalAdd", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPersonalAdd() As System.Nullable(Of Boolean)
        Get
            Return Me._fldPersonalAdd
        End Get
        Set
            If (Me._fldPersonalAdd.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPersonalAdd = value
                Me.SendPropertyChanged("fldPersonalAdd")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPersonalDel", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPersonalDel() As System.Nullable(Of Boolean)
        Get
            Return Me._fldPersonalDel
        End Get
        Set
            If (Me._fldPersonalDel.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPersonalDel = value
                Me.SendPropertyChanged("fldPersonalDel")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPersonalEdit", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPersonalEdit() As System.Nullable(Of Boolean)
        Get
            Return Me._fldPersonalEdit
        End Get
        Set
            If (Me._fldPersonalEdit.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPersonalEdit = value
                Me.SendPropertyChanged("fldPersonalEdit")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPhoneExt", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPhoneExt() As System.Nullable(Of Integer)
        Get
            Return Me._fldPhoneExt
        End Get
        Set
            If (Me._fldPhoneExt.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPhoneExt = value
                Me.SendPropertyChanged("fldPhoneExt")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPortalManager", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPortalManager() As System.Nullable(Of Boolean)
        Get
            Return Me._fldPortalManager
        End Get
        Set
            If (Me._fldPortalManager.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPortalManager = value
                Me.SendPropertyChanged("fldPortalManager")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPortalUpdateContacts", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPortalUpdateContacts() As System.Nullable(Of Boolean)
        Get
            Return Me._fldPortalUpdateContacts
        End Get
        Set
            If (Me._fldPortalUpdateContacts.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPortalUpdateContacts = value
                Me.SendPropertyChanged("fldPortalUpdateContacts")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPortalUpdateDocuments", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPortalUpdateDocuments() As System.Nullable(Of Boolean)
        Get
            Return Me._fldPortalUpdateDocuments
        End Get
        Set
            If (Me._fldPortalUpdateDocuments.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPortalUpdateDocuments = value
                Me.SendPropertyChanged("fldPortalUpdateDocuments")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPortalUpdateInvoices", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPortalUpdateInvoices() As System.Nullable(Of Boolean)
        Get
            Return Me._fldPortalUpdateInvoices
        End Get
        Set
            If (Me._fldPortalUpdateInvoices.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPortalUpdateInvoices = value
                Me.SendPropertyChanged("fldPortalUpdateInvoices")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPortalUpdateProjects", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPortalUpdateProjects() As System.Nullable(Of Boolean)
        Get
            Return Me._fldPortalUpdateProjects
        End Get
        Set
            If (Me._fldPortalUpdateProjects.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPortalUpdateProjects = value
                Me.SendPropertyChanged("fldPortalUpdateProjects")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPortalUserID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPortalUserID() As System.Nullable(Of Integer)
        Get
            Return Me._fldPortalUserID
        End Get
        Set
            If (Me._fldPortalUserID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPortalUserID = value
                Me.SendPropertyChanged("fldPortalUserID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPreferredLocation", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPreferredLocation() As System.Nullable(Of Integer)
        Get
            Return Me._fldPreferredLocation
        End Get
        Set
            If (Me._fldPreferredLocation.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPreferredLocation = value
                Me.SendPropertyChanged("fldPreferredLocation")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectAdd", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectAdd() As System.Nullable(Of Boolean)
        Get
            Return Me._fldProjectAdd
        End Get
        Set
            If (Me._fldProjectAdd.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectAdd = value
                Me.SendPropertyChanged("fldProjectAdd")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectDel", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectDel() As System.Nullable(Of Boolean)
        Get
            Return Me._fldProjectDel
        End Get
        Set
            If (Me._fldProjectDel.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectDel = value
                Me.SendPropertyChanged("fldProjectDel")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectDelivery", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectDelivery() As System.Nullable(Of Boolean)
        Get
            Return Me._fldProjectDelivery
        End Get
        Set
            If (Me._fldProjectDelivery.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectDelivery = value
                Me.SendPropertyChanged("fldProjectDelivery")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectEdit", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectEdit() As System.Nullable(Of Boolean)
        Get
            Return Me._fldProjectEdit
        End Get
        Set
            If (Me._fldProjectEdit.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectEdit = value
                Me.SendPropertyChanged("fldProjectEdit")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectEstimateProcessing", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectEstimateProcessing() As System.Nullable(Of Boolean)
        Get
            Return Me._fldProjectEstimateProcessing
        End Get
        Set
            If (Me._fldProjectEstimateProcessing.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectEstimateProcessing = value
                Me.SendPropertyChanged("fldProjectEstimateProcessing")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectList", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectList() As System.Nullable(Of Boolean)
        Get
            Return Me._fldProjectList
        End Get
        Set
            If (Me._fldProjectList.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectList = value
                Me.SendPropertyChanged("fldProjectList")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectManage", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectManage() As System.Nullable(Of Boolean)
        Get
            Return Me._fldProjectManage
        End Get
        Set
            If (Me._fldProjectManage.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectManage = value
                Me.SendPropertyChanged("fldProjectManage")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectManager", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectManager() As System.Nullable(Of Boolean)
        Get
            Return Me._fldProjectManager
        End Get
        Set
            If (Me._fldProjectManager.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectManager = value
                Me.SendPropertyChanged("fldProjectManager")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectPostStatus", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectPostStatus() As System.Nullable(Of Boolean)
        Get
            Return Me._fldProjectPostStatus
        End Get
        Set
            If (Me._fldProjectPostStatus.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectPostStatus = value
                Me.SendPropertyChanged("fldProjectPostStatus")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectReports", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectReports() As System.Nullable(Of Boolean)
        Get
            Return Me._fldProjectReports
        End Get
        Set
            If (Me._fldProjectReports.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectReports = value
                Me.SendPropertyChanged("fldProjectReports")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectStatusHistory", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectStatusHistory() As System.Nullable(Of Boolean)
        Get
            Return Me._fldProjectStatusHistory
        End Get
        Set
            If (Me._fldProjectStatusHistory.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectStatusHistory = value
                Me.SendPropertyChanged("fldProjectStatusHistory")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectTimeCard", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectTimeCard() As System.Nullable(Of Boolean)
        Get
            Return Me._fldProjectTimeCard
        End Get
        Set
            If (Me._fldProjectTimeCard.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectTimeCard = value
                Me.SendPropertyChanged("fldProjectTimeCard")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldQBDirty", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldQBDirty() As System.Nullable(Of Boolean)
        Get
            Return Me._fldQBDirty
        End Get
        Set
            If (Me._fldQBDirty.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldQBDirty = value
                Me.SendPropertyChanged("fldQBDirty")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldQBEditSequence", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldQBEditSequence() As String
        Get
            Return Me._fldQBEditSequence
        End Get
        Set
            If (String.Equals(Me._fldQBEditSequence, value) = false) Then
                Me.SendPropertyChanging
                Me._fldQBEditSequence = value
                Me.SendPropertyChanged("fldQBEditSequence")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldQBErrorDescription", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldQBErrorDescription() As String
        Get
            Return Me._fldQBErrorDescription
        End Get
        Set
            If (String.Equals(Me._fldQBErrorDescription, value) = false) Then
                Me.SendPropertyChanging
                Me._fldQBErrorDescription = value
                Me.SendPropertyChanged("fldQBErrorDescription")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldQBListID", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldQBListID() As String
        Get
            Return Me._fldQBListID
        End Get
        Set
            If (String.Equals(Me._fldQBListID, value) = false) Then
                Me.SendPropertyChanging
                Me._fldQBListID = value
                Me.SendPropertyChanged("fldQBListID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldRecordsAdd", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldRecordsAdd() As System.Nullable(Of Boolean)
        Get
            Return Me._fldRecordsAdd
        End Get
        Set
            If (Me._fldRecordsAdd.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldRecordsAdd = value
                Me.SendPropertyChanged("fldRecordsAdd")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldRecordsBox", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldRecordsBox() As System.Nullable(Of Boolean)
        Get
            Return Me._fldRecordsBox
        End Get
        Set
            If (Me._fldRecordsBox.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldRecordsBox = value
                Me.SendPropertyChanged("fldRecordsBox")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldRecordsDel", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldRecordsDel() As System.Nullable(Of Boolean)
        Get
            Return Me._fldRecordsDel
        End Get
        Set
            If (Me._fldRecordsDel.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldRecordsDel = value
                Me.SendPropertyChanged("fldRecordsDel")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldRecordsEdit", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldRecordsEdit() As System.Nullable(Of Boolean)
        Get
            Return Me._fldRecordsEdit
        End Get
        Set
            If (Me._fldRecordsEdit.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldRecordsEdit = value
                Me.SendPropertyChanged("fldRecordsEdit")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldRecordsManage", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldRecordsManage() As System.Nullable(Of Boolean)
        Get
            Return Me._fldRecordsManage
        End Get
        Set
            If (Me._fldRecordsManage.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldRecordsManage = value
                Me.SendPropertyChanged("fldRecordsManage")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldRecordsManager", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldRecordsManager() As System.Nullable(Of Boolean)
        Get
            Return Me._fldRecordsManager
        End Get
        Set
            If (Me._fldRecordsManager.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldRecordsManager = value
                Me.SendPropertyChanged("fldRecordsManager")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldRecordsReports", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldRecordsReports() As System.Nullable(Of Boolean)
        Get
            Return Me._fldRecordsReports
        End Get
        Set
            If (Me._fldRecordsReports.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldRecordsReports = value
                Me.SendPropertyChanged("fldRecordsReports")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleAdd", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleAdd() As System.Nullable(Of Boolean)
        Get
            Return Me._fldScheduleAdd
        End Get
        Set
            If (Me._fldScheduleAdd.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleAdd = value
                Me.SendPropertyChanged("fldScheduleAdd")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleDel", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleDel() As System.Nullable(Of Boolean)
        Get
            Return Me._fldScheduleDel
        End Get
        Set
            If (Me._fldScheduleDel.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleDel = value
                Me.SendPropertyChanged("fldScheduleDel")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleDurationHr", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleDurationHr() As System.Nullable(Of Integer)
        Get
            Return Me._fldScheduleDurationHr
        End Get
        Set
            If (Me._fldScheduleDurationHr.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleDurationHr = value
                Me.SendPropertyChanged("fldScheduleDurationHr")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleDurationMin", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleDurationMin() As System.Nullable(Of Integer)
        Get
            Return Me._fldScheduleDurationMin
        End Get
        Set
            If (Me._fldScheduleDurationMin.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleDurationMin = value
                Me.SendPropertyChanged("fldScheduleDurationMin")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleEdit", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleEdit() As System.Nullable(Of Boolean)
        Get
            Return Me._fldScheduleEdit
        End Get
        Set
            If (Me._fldScheduleEdit.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleEdit = value
                Me.SendPropertyChanged("fldScheduleEdit")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleHistory", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleHistory() As System.Nullable(Of Boolean)
        Get
            Return Me._fldScheduleHistory
        End Get
        Set
            If (Me._fldScheduleHistory.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleHistory = value
                Me.SendPropertyChanged("fldScheduleHistory")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleMultiple", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleMultiple() As System.Nullable(Of Boolean)
        Get
            Return Me._fldScheduleMultiple
        End Get
        Set
            If (Me._fldScheduleMultiple.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleMultiple = value
                Me.SendPropertyChanged("fldScheduleMultiple")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleReports", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleReports() As System.Nullable(Of Boolean)
        Get
            Return Me._fldScheduleReports
        End Get
        Set
            If (Me._fldScheduleReports.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleReports = value
                Me.SendPropertyChanged("fldScheduleReports")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleTimeCard", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleTimeCard() As System.Nullable(Of Boolean)
        Get
            Return Me._fldScheduleTimeCard
        End Get
        Set
            If (Me._fldScheduleTimeCard.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleTimeCard = value
                Me.SendPropertyChanged("fldScheduleTimeCard")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleTransfer", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleTransfer() As System.Nullable(Of Boolean)
        Get
            Return Me._fldScheduleTransfer
        End Get
        Set
            If (Me._fldScheduleTransfer.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleTransfer = value
                Me.SendPropertyChanged("fldScheduleTransfer")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleTypeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldScheduleTypeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldScheduleTypeID
        End Get
        Set
            If (Me._fldScheduleTypeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldScheduleTypeID = value
                Me.SendPropertyChanged("fldScheduleTypeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldShowProjectCost", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldShowProjectCost() As System.Nullable(Of Boolean)
        Get
            Return Me._fldShowProjectCost
        End Get
        Set
            If (Me._fldShowProjectCost.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldShowProjectCost = value
                Me.SendPropertyChanged("fldShowProjectCost")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldShowTips", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldShowTips() As System.Nullable(Of Boolean)
        Get
            Return Me._fldShowTips
        End Get
        Set
            If (Me._fldShowTips.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldShowTips = value
                Me.SendPropertyChanged("fldShowTips")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSignatureGraphic", DbType:="Image", CanBeNull:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldSignatureGraphic() As System.Data.Linq.Binary
        Get
            Return Me._fldSignatureGraphic
        End Get
        Set
            If (Object.Equals(Me._fldSignatureGraphic, value) = false) Then
                Me.SendPropertyChanging
                Me._fldSignatureGraphic = value
                Me.SendPropertyChanged("fldSignatureGraphic")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSignatureText", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldSignatureText() As String
        Get
            Return Me._fldSignatureText
        End Get
        Set
            If (String.Equals(Me._fldSignatureText, value) = false) Then
                Me.SendPropertyChanging
                Me._fldSignatureText = value
                Me.SendPropertyChanged("fldSignatureText")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSocialSecurityNum", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldSocialSecurityNum() As String
        Get
            Return Me._fldSocialSecurityNum
        End Get
        Set
            If (String.Equals(Me._fldSocialSecurityNum, value) = false) Then
                Me.SendPropertyChanging
                Me._fldSocialSecurityNum = value
                Me.SendPropertyChanged("fldSocialSecurityNum")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSortOrder", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStaffNumber", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStaffNumber() As String
        Get
            Return Me._fldStaffNumber
        End Get
        Set
            If (String.Equals(Me._fldStaffNumber, value) = false) Then
                Me.SendPropertyChanging
                Me._fldStaffNumber = value
                Me.SendPropertyChanged("fldStaffNumber")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldState", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldState() As String
        Get
            Return Me._fldState
        End Get
        Set
            If (String.Equals(Me._fldState, value) = false) Then
                Me.SendPropertyChanging
                Me._fldState = value
                Me.SendPropertyChanged("fldState")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStatutory", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStatutory() As System.Nullable(Of Boolean)
        Get
            Return Me._fldStatutory
        End Get
        Set
            If (Me._fldStatutory.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStatutory = value
                Me.SendPropertyChanged("fldStatutory")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStorageInitialLocation", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStorageInitialLocation() As System.Nullable(Of Integer)
        Get
            Return Me._fldStorageInitialLocation
        End Get
        Set
            If (Me._fldStorageInitialLocation.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStorageInitialLocation = value
                Me.SendPropertyChanged("fldStorageInitialLocation")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSubContractor", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldSubContractor() As System.Nullable(Of Boolean)
        Get
            Return Me._fldSubContractor
        End Get
        Set
            If (Me._fldSubContractor.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldSubContractor = value
                Me.SendPropertyChanged("fldSubContractor")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSuperAdmin", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldSuperAdmin() As System.Nullable(Of Boolean)
        Get
            Return Me._fldSuperAdmin
        End Get
        Set
            If (Me._fldSuperAdmin.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldSuperAdmin = value
                Me.SendPropertyChanged("fldSuperAdmin")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSuperUser", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldSuperUser() As System.Nullable(Of Boolean)
        Get
            Return Me._fldSuperUser
        End Get
        Set
            If (Me._fldSuperUser.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldSuperUser = value
                Me.SendPropertyChanged("fldSuperUser")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardInsertLongWorkCodeDescription", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardInsertLongWorkCodeDescription() As System.Nullable(Of Boolean)
        Get
            Return Me._fldTimeCardInsertLongWorkCodeDescription
        End Get
        Set
            If (Me._fldTimeCardInsertLongWorkCodeDescription.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardInsertLongWorkCodeDescription = value
                Me.SendPropertyChanged("fldTimeCardInsertLongWorkCodeDescription")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardSummaryListExpandCombos", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardSummaryListExpandCombos() As System.Nullable(Of Boolean)
        Get
            Return Me._fldTimeCardSummaryListExpandCombos
        End Get
        Set
            If (Me._fldTimeCardSummaryListExpandCombos.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardSummaryListExpandCombos = value
                Me.SendPropertyChanged("fldTimeCardSummaryListExpandCombos")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardSummaryListExpandNotes", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardSummaryListExpandNotes() As System.Nullable(Of Boolean)
        Get
            Return Me._fldTimeCardSummaryListExpandNotes
        End Get
        Set
            If (Me._fldTimeCardSummaryListExpandNotes.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardSummaryListExpandNotes = value
                Me.SendPropertyChanged("fldTimeCardSummaryListExpandNotes")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardSummaryListPopulateTime", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardSummaryListPopulateTime() As System.Nullable(Of Boolean)
        Get
            Return Me._fldTimeCardSummaryListPopulateTime
        End Get
        Set
            If (Me._fldTimeCardSummaryListPopulateTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardSummaryListPopulateTime = value
                Me.SendPropertyChanged("fldTimeCardSummaryListPopulateTime")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardSummaryListShowAcctNumber", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardSummaryListShowAcctNumber() As System.Nullable(Of Boolean)
        Get
            Return Me._fldTimeCardSummaryListShowAcctNumber
        End Get
        Set
            If (Me._fldTimeCardSummaryListShowAcctNumber.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardSummaryListShowAcctNumber = value
                Me.SendPropertyChanged("fldTimeCardSummaryListShowAcctNumber")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardSummaryListShowBillableTime", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardSummaryListShowBillableTime() As System.Nullable(Of Boolean)
        Get
            Return Me._fldTimeCardSummaryListShowBillableTime
        End Get
        Set
            If (Me._fldTimeCardSummaryListShowBillableTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardSummaryListShowBillableTime = value
                Me.SendPropertyChanged("fldTimeCardSummaryListShowBillableTime")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardSummaryListShowDate", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardSummaryListShowDate() As System.Nullable(Of Boolean)
        Get
            Return Me._fldTimeCardSummaryListShowDate
        End Get
        Set
            If (Me._fldTimeCardSummaryListShowDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardSummaryListShowDate = value
                Me.SendPropertyChanged("fldTimeCardSummaryListShowDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardSummaryListShowNotes", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardSummaryListShowNotes() As System.Nullable(Of Boolean)
        Get
            Return Me._fldTimeCardSummaryListShowNotes
        End Get
        Set
            If (Me._fldTimeCardSummaryListShowNotes.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardSummaryListShowNotes = value
                Me.SendPropertyChanged("fldTimeCardSummaryListShowNotes")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardSummaryListShowProject", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardSummaryListShowProject() As System.Nullable(Of Boolean)
        Get
            Return Me._fldTimeCardSummaryListShowProject
        End Get
        Set
            If (Me._fldTimeCardSummaryListShowProject.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardSummaryListShowProject = value
                Me.SendPropertyChanged("fldTimeCardSummaryListShowProject")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardSummaryListShowRate", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardSummaryListShowRate() As System.Nullable(Of Boolean)
        Get
            Return Me._fldTimeCardSummaryListShowRate
        End Get
        Set
            If (Me._fldTimeCardSummaryListShowRate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardSummaryListShowRate = value
                Me.SendPropertyChanged("fldTimeCardSummaryListShowRate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardSummaryListShowStartEndTimes", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardSummaryListShowStartEndTimes() As System.Nullable(Of Boolean)
        Get
            Return Me._fldTimeCardSummaryListShowStartEndTimes
        End Get
        Set
            If (Me._fldTimeCardSummaryListShowStartEndTimes.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardSummaryListShowStartEndTimes = value
                Me.SendPropertyChanged("fldTimeCardSummaryListShowStartEndTimes")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardSummaryListShowStatus", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardSummaryListShowStatus() As System.Nullable(Of Boolean)
        Get
            Return Me._fldTimeCardSummaryListShowStatus
        End Get
        Set
            If (Me._fldTimeCardSummaryListShowStatus.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardSummaryListShowStatus = value
                Me.SendPropertyChanged("fldTimeCardSummaryListShowStatus")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardSummaryListShowWorkCode", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardSummaryListShowWorkCode() As System.Nullable(Of Boolean)
        Get
            Return Me._fldTimeCardSummaryListShowWorkCode
        End Get
        Set
            If (Me._fldTimeCardSummaryListShowWorkCode.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardSummaryListShowWorkCode = value
                Me.SendPropertyChanged("fldTimeCardSummaryListShowWorkCode")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardSummaryListShowWorkCodeDescription", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardSummaryListShowWorkCodeDescription() As System.Nullable(Of Boolean)
        Get
            Return Me._fldTimeCardSummaryListShowWorkCodeDescription
        End Get
        Set
            If (Me._fldTimeCardSummaryListShowWorkCodeDescription.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardSummaryListShowWorkCodeDescription = value
                Me.SendPropertyChanged("fldTimeCardSummaryListShowWorkCodeDescription")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeKeeper", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeKeeper() As System.Nullable(Of Boolean)
        Get
            Return Me._fldTimeKeeper
        End Get
        Set
            If (Me._fldTimeKeeper.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeKeeper = value
                Me.SendPropertyChanged("fldTimeKeeper")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeSheetPrintGroupByProjects", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeSheetPrintGroupByProjects() As System.Nullable(Of Boolean)
        Get
            Return Me._fldTimeSheetPrintGroupByProjects
        End Get
        Set
            If (Me._fldTimeSheetPrintGroupByProjects.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeSheetPrintGroupByProjects = value
                Me.SendPropertyChanged("fldTimeSheetPrintGroupByProjects")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeSheetPrintInterval", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeSheetPrintInterval() As System.Nullable(Of Integer)
        Get
            Return Me._fldTimeSheetPrintInterval
        End Get
        Set
            If (Me._fldTimeSheetPrintInterval.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeSheetPrintInterval = value
                Me.SendPropertyChanged("fldTimeSheetPrintInterval")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeSheetPrintSubTotalsByDate", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeSheetPrintSubTotalsByDate() As System.Nullable(Of Boolean)
        Get
            Return Me._fldTimeSheetPrintSubTotalsByDate
        End Get
        Set
            If (Me._fldTimeSheetPrintSubTotalsByDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeSheetPrintSubTotalsByDate = value
                Me.SendPropertyChanged("fldTimeSheetPrintSubTotalsByDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTitle", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTitle() As String
        Get
            Return Me._fldTitle
        End Get
        Set
            If (String.Equals(Me._fldTitle, value) = false) Then
                Me.SendPropertyChanging
                Me._fldTitle = value
                Me.SendPropertyChanged("fldTitle")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDosAdd", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldToDosAdd() As System.Nullable(Of Boolean)
        Get
            Return Me._fldToDosAdd
        End Get
        Set
            If (Me._fldToDosAdd.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldToDosAdd = value
                Me.SendPropertyChanged("fldToDosAdd")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDosDel", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldToDosDel() As System.Nullable(Of Boolean)
        Get
            Return Me._fldToDosDel
        End Get
        Set
            If (Me._fldToDosDel.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldToDosDel = value
                Me.SendPropertyChanged("fldToDosDel")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDosEdit", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldToDosEdit() As System.Nullable(Of Boolean)
        Get
            Return Me._fldToDosEdit
        End Get
        Set
            If (Me._fldToDosEdit.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldToDosEdit = value
                Me.SendPropertyChanged("fldToDosEdit")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDosHistory", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldToDosHistory() As System.Nullable(Of Boolean)
        Get
            Return Me._fldToDosHistory
        End Get
        Set
            If (Me._fldToDosHistory.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldToDosHistory = value
                Me.SendPropertyChanged("fldToDosHistory")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDosTimeCard", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldToDosTimeCard() As System.Nullable(Of Boolean)
        Get
            Return Me._fldToDosTimeCard
        End Get
        Set
            If (Me._fldToDosTimeCard.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldToDosTimeCard = value
                Me.SendPropertyChanged("fldToDosTimeCard")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDosTransfer", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldToDosTransfer() As System.Nullable(Of Boolean)
        Get
            Return Me._fldToDosTransfer
        End Get
        Set
            If (Me._fldToDosTransfer.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldToDosTransfer = value
                Me.SendPropertyChanged("fldToDosTransfer")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTokenKey", DbType:="UniqueIdentifier", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTokenKey() As System.Nullable(Of System.Guid)
        Get
            Return Me._fldTokenKey
        End Get
        Set
            If (Me._fldTokenKey.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTokenKey = value
                Me.SendPropertyChanged("fldTokenKey")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldWorkPhone", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldWorkPhone() As String
        Get
            Return Me._fldWorkPhone
        End Get
        Set
            If (String.Equals(Me._fldWorkPhone, value) = false) Then
                Me.SendPropertyChanging
                Me._fldWorkPhone = value
                Me.SendPropertyChanged("fldWorkPhone")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldZip", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldZip() As String
        Get
            Return Me._fldZip
        End Get
        Set
            If (String.Equals(Me._fldZip, value) = false) Then
                Me.SendPropertyChanging
                Me._fldZip = value
                Me.SendPropertyChanged("fldZip")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_FullName", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property FullName() As String
        Get
            Return Me._FullName
        End Get
        Set
            If (String.Equals(Me._FullName, value) = false) Then
                Me.SendPropertyChanging
                Me._FullName = value
                Me.SendPropertyChanged("FullName")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_GlobalRate", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property GlobalRate() As System.Nullable(Of Double)
        Get
            Return Me._GlobalRate
        End Get
        Set
            If (Me._GlobalRate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._GlobalRate = value
                Me.SendPropertyChanged("GlobalRate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_HRManager", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property HRManager() As System.Nullable(Of Boolean)
        Get
            Return Me._HRManager
        End Get
        Set
            If (Me._HRManager.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._HRManager = value
                Me.SendPropertyChanged("HRManager")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LastFirstName", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property LastFirstName() As String
        Get
            Return Me._LastFirstName
        End Get
        Set
            If (String.Equals(Me._LastFirstName, value) = false) Then
                Me.SendPropertyChanging
                Me._LastFirstName = value
                Me.SendPropertyChanged("LastFirstName")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_NumberSortOrder", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property NumberSortOrder() As System.Nullable(Of Double)
        Get
            Return Me._NumberSortOrder
        End Get
        Set
            If (Me._NumberSortOrder.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._NumberSortOrder = value
                Me.SendPropertyChanged("NumberSortOrder")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_OTisPTO", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property OTisPTO() As System.Nullable(Of Boolean)
        Get
            Return Me._OTisPTO
        End Get
        Set
            If (Me._OTisPTO.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._OTisPTO = value
                Me.SendPropertyChanged("OTisPTO")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PortalEmail", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PortalEmail() As String
        Get
            Return Me._PortalEmail
        End Get
        Set
            If (String.Equals(Me._PortalEmail, value) = false) Then
                Me.SendPropertyChanging
                Me._PortalEmail = value
                Me.SendPropertyChanged("PortalEmail")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PortalPassword", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PortalPassword() As String
        Get
            Return Me._PortalPassword
        End Get
        Set
            If (String.Equals(Me._PortalPassword, value) = false) Then
                Me.SendPropertyChanging
                Me._PortalPassword = value
                Me.SendPropertyChanged("PortalPassword")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PreparerID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PreparerID() As System.Nullable(Of Integer)
        Get
            Return Me._PreparerID
        End Get
        Set
            If (Me._PreparerID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._PreparerID = value
                Me.SendPropertyChanged("PreparerID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProFileUse", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ProFileUse() As System.Nullable(Of Boolean)
        Get
            Return Me._ProFileUse
        End Get
        Set
            If (Me._ProFileUse.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ProFileUse = value
                Me.SendPropertyChanged("ProFileUse")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProjectCompletion", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ProjectCompletion() As System.Nullable(Of Boolean)
        Get
            Return Me._ProjectCompletion
        End Get
        Set
            If (Me._ProjectCompletion.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ProjectCompletion = value
                Me.SendPropertyChanged("ProjectCompletion")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProjectDateEdit", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ProjectDateEdit() As System.Nullable(Of Boolean)
        Get
            Return Me._ProjectDateEdit
        End Get
        Set
            If (Me._ProjectDateEdit.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ProjectDateEdit = value
                Me.SendPropertyChanged("ProjectDateEdit")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProjectEditWorkList", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ProjectEditWorkList() As System.Nullable(Of Boolean)
        Get
            Return Me._ProjectEditWorkList
        End Get
        Set
            If (Me._ProjectEditWorkList.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ProjectEditWorkList = value
                Me.SendPropertyChanged("ProjectEditWorkList")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProjectNoteAdd", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ProjectNoteAdd() As System.Nullable(Of Boolean)
        Get
            Return Me._ProjectNoteAdd
        End Get
        Set
            If (Me._ProjectNoteAdd.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ProjectNoteAdd = value
                Me.SendPropertyChanged("ProjectNoteAdd")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProjectNoteDelete", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ProjectNoteDelete() As System.Nullable(Of Boolean)
        Get
            Return Me._ProjectNoteDelete
        End Get
        Set
            If (Me._ProjectNoteDelete.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ProjectNoteDelete = value
                Me.SendPropertyChanged("ProjectNoteDelete")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProjectNoteEdit", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ProjectNoteEdit() As System.Nullable(Of Boolean)
        Get
            Return Me._ProjectNoteEdit
        End Get
        Set
            If (Me._ProjectNoteEdit.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ProjectNoteEdit = value
                Me.SendPropertyChanged("ProjectNoteEdit")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QBOId", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property QBOId() As String
        Get
            Return Me._QBOId
        End Get
        Set
            If (String.Equals(Me._QBOId, value) = false) Then
                Me.SendPropertyChanging
                Me._QBOId = value
                Me.SendPropertyChanged("QBOId")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QBOSyncToken", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property QBOSyncToken() As String
        Get
            Return Me._QBOSyncToken
        End Get
        Set
            If (String.Equals(Me._QBOSyncToken, value) = false) Then
                Me.SendPropertyChanging
                Me._QBOSyncToken = value
                Me.SendPropertyChanged("QBOSyncToken")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ScheduleManage", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ScheduleManage() As System.Nullable(Of Boolean)
        Get
            Return Me._ScheduleManage
        End Get
        Set
            If (Me._ScheduleManage.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ScheduleManage = value
                Me.SendPropertyChanged("ScheduleManage")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SendEmailReminders", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property SendEmailReminders() As System.Nullable(Of Boolean)
        Get
            Return Me._SendEmailReminders
        End Get
        Set
            If (Me._SendEmailReminders.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._SendEmailReminders = value
                Me.SendPropertyChanged("SendEmailReminders")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SetupBilling", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property SetupBilling() As System.Nullable(Of Boolean)
        Get
            Return Me._SetupBilling
        End Get
        Set
            If (Me._SetupBilling.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._SetupBilling = value
                Me.SendPropertyChanged("SetupBilling")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SetupContacts", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property SetupContacts() As System.Nullable(Of Boolean)
        Get
            Return Me._SetupContacts
        End Get
        Set
            If (Me._SetupContacts.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._SetupContacts = value
                Me.SendPropertyChanged("SetupContacts")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SetupDocuments", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property SetupDocuments() As System.Nullable(Of Boolean)
        Get
            Return Me._SetupDocuments
        End Get
        Set
            If (Me._SetupDocuments.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._SetupDocuments = value
                Me.SendPropertyChanged("SetupDocuments")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SetupMyCompanyInfo", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property SetupMyCompanyInfo() As System.Nullable(Of Boolean)
        Get
            Return Me._SetupMyCompanyInfo
        End Get
        Set
            If (Me._SetupMyCompanyInfo.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._SetupMyCompanyInfo = value
                Me.SendPropertyChanged("SetupMyCompanyInfo")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SetupOutlookSync", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property SetupOutlookSync() As System.Nullable(Of Boolean)
        Get
            Return Me._SetupOutlookSync
        End Get
        Set
            If (Me._SetupOutlookSync.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._SetupOutlookSync = value
                Me.SendPropertyChanged("SetupOutlookSync")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SetupProjects", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property SetupProjects() As System.Nullable(Of Boolean)
        Get
            Return Me._SetupProjects
        End Get
        Set
            If (Me._SetupProjects.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._SetupProjects = value
                Me.SendPropertyChanged("SetupProjects")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SetupSchedule", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property SetupSchedule() As System.Nullable(Of Boolean)
        Get
            Return Me._SetupSchedule
        End Get
        Set
            If (Me._SetupSchedule.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._SetupSchedule = value
                Me.SendPropertyChanged("SetupSchedule")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SetupStaff", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property SetupStaff() As System.Nullable(Of Boolean)
        Get
            Return Me._SetupStaff
        End Get
        Set
            If (Me._SetupStaff.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._SetupStaff = value
                Me.SendPropertyChanged("SetupStaff")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Signature", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property Signature() As String
        Get
            Return Me._Signature
        End Get
        Set
            If (String.Equals(Me._Signature, value) = false) Then
                Me.SendPropertyChanging
                Me._Signature = value
                Me.SendPropertyChanged("Signature")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_StaffBudget", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property StaffBudget() As System.Nullable(Of Boolean)
        Get
            Return Me._StaffBudget
        End Get
        Set
            If (Me._StaffBudget.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._StaffBudget = value
                Me.SendPropertyChanged("StaffBudget")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_StaffInformation", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property StaffInformation() As System.Nullable(Of Boolean)
        Get
            Return Me._StaffInformation
        End Get
        Set
            If (Me._StaffInformation.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._StaffInformation = value
                Me.SendPropertyChanged("StaffInformation")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SystemManager", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property SystemManager() As System.Nullable(Of Boolean)
        Get
            Return Me._SystemManager
        End Get
        Set
            If (Me._SystemManager.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._SystemManager = value
                Me.SendPropertyChanged("SystemManager")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SystemSetup", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property SystemSetup() As System.Nullable(Of Boolean)
        Get
            Return Me._SystemSetup
        End Get
        Set
            If (Me._SystemSetup.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._SystemSetup = value
                Me.SendPropertyChanged("SystemSetup")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_WorkWeek", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property WorkWeek() As System.Nullable(Of Integer)
        Get
            Return Me._WorkWeek
        End Get
        Set
            If (Me._WorkWeek.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._WorkWeek = value
                Me.SendPropertyChanged("WorkWeek")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="tblEmployee_tblMyCompanyInfo2", Storage:="_tblMyCompanyInfo2s", ThisKey:="fldEmployeeID", OtherKey:="APXEmployeeIDNotification")>  _
    Public Property tblMyCompanyInfo2s() As System.Data.Linq.EntitySet(Of tblMyCompanyInfo2)
        Get
            Return Me._tblMyCompanyInfo2s
        End Get
        Set
            Me._tblMyCompanyInfo2s.Assign(value)
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="tblEmployee_tblNote", Storage:="_tblNotes", ThisKey:="fldEmployeeID", OtherKey:="fldEmployeeID")>  _
    Public Property tblNotes() As System.Data.Linq.EntitySet(Of tblNote)
        Get
            Return Me._tblNotes
        End Get
        Set
            Me._tblNotes.Assign(value)
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="tblEmployee_EmployeeInformation", Storage:="_EmployeeInformations", ThisKey:="fldEmployeeID", OtherKey:="EmployeeID")>  _
    Public Property EmployeeInformations() As System.Data.Linq.EntitySet(Of EmployeeInformation)
        Get
            Return Me._EmployeeInformations
        End Get
        Set
            Me._EmployeeInformations.Assign(value)
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="tblMyCompanyInfo_tblEmployee", Storage:="_tblMyCompanyInfo", ThisKey:="fldCompanyID", OtherKey:="fldCompanyID", IsForeignKey:=true)>  _
    Public Property tblMyCompanyInfo() As tblMyCompanyInfo
        Get
            Return Me._tblMyCompanyInfo.Entity
        End Get
        Set
            Dim previousValue As tblMyCompanyInfo = Me._tblMyCompanyInfo.Entity
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._tblMyCompanyInfo.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                If ((previousValue Is Nothing)  _
                            = false) Then
                    Me._tblMyCompanyInfo.Entity = Nothing
                    previousValue.tblEmployees.Remove(Me)
                End If
                Me._tblMyCompanyInfo.Entity = value
                If ((value Is Nothing)  _
                            = false) Then
                    value.tblEmployees.Add(Me)
                    Me._fldCompanyID = value.fldCompanyID
                Else
                    Me._fldCompanyID = CType(Nothing, System.Nullable(Of Integer))
                End If
                Me.SendPropertyChanged("tblMyCompanyInfo")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, tblEmployee.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
    
    Private Sub attach_tblMyCompanyInfo2s(ByVal entity As tblMyCompanyInfo2)
        Me.SendPropertyChanging
        entity.tblEmployee = Me
    End Sub
    
    Private Sub detach_tblMyCompanyInfo2s(ByVal entity As tblMyCompanyInfo2)
        Me.SendPropertyChanging
        entity.tblEmployee = Nothing
    End Sub
    
    Private Sub attach_tblNotes(ByVal entity As tblNote)
        Me.SendPropertyChanging
        entity.tblEmployee = Me
    End Sub
    
    Private Sub detach_tblNotes(ByVal entity As tblNote)
        Me.SendPropertyChanging
        entity.tblEmployee = Nothing
    End Sub
    
    Private Sub attach_EmployeeInformations(ByVal entity As EmployeeInformation)
        Me.SendPropertyChanging
        entity.tblEmployee = Me
    End Sub
    
    Private Sub detach_EmployeeInformations(ByVal entity As EmployeeInformation)
        Me.SendPropertyChanging
        entity.tblEmployee = Nothing
    End Sub
End Class
