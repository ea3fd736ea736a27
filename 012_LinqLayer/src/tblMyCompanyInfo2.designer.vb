Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping


<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblMyCompanyInfo2")>  _
Public Class tblMyCompanyInfo2
	Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
	
	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
	
	Private _fldMyCompanyInfo2ID As Integer
	
	Private _fldCompanyID As System.Nullable(Of Integer)
	
	Private _fldQBARAccountListID As String
	
	Private _fldListManage33AllowQuickAdd As System.Nullable(Of Boolean)
	
	Private _fldPortalID As System.Nullable(Of Integer)
	
	Private _fldSendEmailReminders As System.Nullable(Of Boolean)
	
	Private _fldEmailOpening As String
	
	Private _fldEmailClosing As String
	
	Private _fldEmailReminderSubject As String
	
	Private _fldConfirmationCallAppointmentTypes As String
	
	Private _fldSchedulePopupValue As System.Nullable(Of Integer)
	
	Private _fldSchedulePopupUnit As System.Nullable(Of Integer)
	
	Private _fldEmailReminderScheduleTypes As String
	
	Private _fldActivityListDeliveryYellowAlert As System.Nullable(Of Integer)
	
	Private _fldActivityListDeliveryRedAlert As System.Nullable(Of Integer)
	
	Private _fldReminderDeliveryYellowAlert As System.Nullable(Of Integer)
	
	Private _fldReminderDeliveryRedAlert As System.Nullable(Of Integer)
	
	Private _fldScheduleExcludedContactIDs As String
	
	Private _fldSchedulePostStatus As System.Nullable(Of Boolean)
	
	Private _fldInvoiceDefaultIncludeExpenseNotes As System.Nullable(Of Boolean)
	
	Private _fldInvoiceSuppressPaidInFullWatermark As System.Nullable(Of Boolean)
	
	Private _fldPortalAliasID As System.Nullable(Of Integer)
	
	Private _fldPortalAlias As String
	
	Private _fldReviewActivityListOn As System.Nullable(Of Boolean)
	
	Private _fldReviewActivityListUnit As System.Nullable(Of Integer)
	
	Private _fldReviewActivityListValue As System.Nullable(Of Integer)
	
	Private _fldReviewPopupOn As System.Nullable(Of Boolean)
	
	Private _fldReviewPopupUnit As System.Nullable(Of Integer)
	
	Private _fldReviewPopupValue As System.Nullable(Of Integer)
	
	Private _fldAllowReviewToTC As System.Nullable(Of Boolean)
	
	Private _fldAutoCreateProjectStatusOnReceived As System.Nullable(Of Boolean)
	
	Private _fldAutoCreateProjectReceivedOnStatus As System.Nullable(Of Boolean)
	
	Private _fldCopyBudgetInfo As System.Nullable(Of Boolean)
	
	Private _fldAutoFillStatusBegin As System.Nullable(Of Boolean)
	
	Private _fldDelinquencyDays As System.Nullable(Of Integer)
	
	Private _fldDelinquencyDollars As System.Nullable(Of Decimal)
	
	Private _fldQBCompanyPath As String
	
	Private _fldQBPayrollAccount As String
	
	Private _fldTemplateDirectory As String
	
	Private _fldUserAutoUpdate As System.Nullable(Of Boolean)
	
	Private _fldFinishedQBTutorial As System.Nullable(Of Boolean)
	
	Private _dFID As String
	
	Private _SendDropFolderPIN As System.Nullable(Of Boolean)
	
	Private _DropFolderNewFileEmail As String
	
	Private _MyDropFolderName As String
	
	Private _DropFolderNewFileSubject As String
	
	Private _DropFolderUsesOutlook As System.Nullable(Of Boolean)
	
	Private _InvoicesConverted As System.Nullable(Of Boolean)
	
	Private _DefaultProjectPriority As System.Nullable(Of Integer)
	
	Private _UseFederalOTLaw As System.Nullable(Of Integer)
	
	Private _InvoiceShowStaff As System.Nullable(Of Boolean)
	
	Private _otAcctNum As String
	
	Private _LetterheadWidth As System.Nullable(Of Integer)
	
	Private _LetterheadHeight As System.Nullable(Of Integer)
	
	Private _wysiwygData As String
	
	Private _RollOverBudgetActuals As System.Nullable(Of Boolean)
	
	Private _AlwaysApportionTimeCards As System.Nullable(Of Boolean)
	
	Private _fldPrepopulateDocYear As System.Nullable(Of Boolean)
	
	Private _SalesTaxDescription As String
	
	Private _DocYearMinusOne As System.Nullable(Of Boolean)
	
	Private _RolloverProjectMissingInfo As System.Nullable(Of Boolean)
	
	Private _fldProjectDueDateDaysBefore As System.Nullable(Of Integer)
	
	Private _fldCallsDaysOld As System.Nullable(Of Integer)
	
	Private _fldTimeNotBilledDaysOld As System.Nullable(Of Integer)
	
	Private _LateFeeInterval As System.Nullable(Of Integer)
	
	Private _LateFeeIntervalSwitch As System.Nullable(Of Integer)
	
	Private _fldInvoiceDefaultPrintStaff As System.Nullable(Of Boolean)
	
	Private _ApplySalesTaxBeforeDiscount As System.Nullable(Of Boolean)
	
	Private _ReturnedCheckFee As System.Nullable(Of Double)
	
	Private _ReturnedCheckDesc As String
	
	Private _fldInvoiceDefaultPrintStaffOptions As System.Nullable(Of Integer)
	
	Private _fldMissingInfoEmailSubject As String
	
	Private _fldMissingInfoEmailOpening As String
	
	Private _fldMissingInfoEmailClosing As String
	
	Private _fldDropFolderNewPasswordSubject As String
	
	Private _fldDropFolderNewPasswordOpening As String
	
	Private _fldDropFolderNewPasswordClosing As String
	
	Private _fldDropFolderNewFileClosing As String
	
	Private _fldInvoiceClosing As String
	
	Private _fldDocumentSubject As String
	
	Private _fldDocumentOpening As String
	
	Private _fldDocumentClosing As String
	
	Private _fldProjectStatusSubject As String
	
	Private _fldProjectStatusOpening As String
	
	Private _fldProjectStatusClosing As String
	
	Private _UseProjectDeadlineReminder As System.Nullable(Of Boolean)
	
	Private _AssignToPreviousStaff As System.Nullable(Of Boolean)
	
	Private _SecureTransferProtocol As System.Nullable(Of Integer)
	
	Private _HideZeroTimeCards As System.Nullable(Of Boolean)
	
	Private _MinimumLateFeeAmount As System.Nullable(Of Double)
	
	Private _ProjectPromptIfWIPExists As Boolean
	
	Private _RoundActualTime As System.Nullable(Of Integer)
	
	Private _RoundBillableTime As System.Nullable(Of Integer)
	
	Private _TimeCardDecimalsActual As System.Nullable(Of Integer)
	
	Private _PageMargin As System.Nullable(Of Integer)
	
	Private _PaymentCouponLocation As System.Nullable(Of Integer)
	
	Private _BankAccountNumber As String
	
	Private _BankRoutingNumber As String
	
	Private _BankAddress As String
	
	Private _BankCompanyAddress As String
	
	Private _PrintGrandSubtotal As System.Nullable(Of Boolean)
	
	Private _PrintSecondPageHeader As System.Nullable(Of Boolean)
	
	Private _AlwaysPrintAmountInTotals As System.Nullable(Of Boolean)
	
	Private _fldAllowProjNoteToTC As System.Nullable(Of Boolean)
	
	Private _UseAcctNumberInDocMgmt As System.Nullable(Of Boolean)
	
	Private _SummarizeExpense As System.Nullable(Of Boolean)
	
	Private _PrintExpense As System.Nullable(Of Boolean)
	
	Private _HideDollarsInWorkList As System.Nullable(Of Boolean)
	
	Private _GrandSubtotalDesc As String
	
	Private _TopMargin As System.Nullable(Of Integer)
	
	Private _RequireProjectOnlyIfExists As System.Nullable(Of Boolean)
	
	Private _AutoPopulateProjects As System.Nullable(Of Boolean)
	
	Private _AllowTimeCardCancel As System.Nullable(Of Boolean)
	
	Private _DocumentPromptForCategoryOnDragDrop As System.Nullable(Of Boolean)
	
	Private _PauseTimersOnNew As System.Nullable(Of Boolean)
	
	Private _UseWorkListItemsInBudgets As System.Nullable(Of Boolean)
	
	Private _CompleteProjectOnLastAssignment As System.Nullable(Of Boolean)
	
	Private _BalanceToday As System.Nullable(Of Boolean)
	
	Private _DocumentArchivePath As String
	
	Private _SMTPPort As System.Nullable(Of Integer)
	
	Private _SMTPSSL As System.Nullable(Of Boolean)
	
	Private _DisallowCompletedDelete As System.Nullable(Of Boolean)
	
	Private _UseProjectBudgets As System.Nullable(Of Boolean)
	
	Private _BudgetRollOverOption As System.Nullable(Of Integer)
	
	Private _FYEnding As System.Nullable(Of Date)
	
	Private _MaxLateFeeDays As System.Nullable(Of Integer)
	
	Private _CustomGraphic As System.Data.Linq.Binary
	
	Private _RequireFileNames As System.Nullable(Of Boolean)
	
	Private _NotUnprocessedPopupDays As System.Nullable(Of Integer)
	
	Private _NotUnprocessedActivityListDays As System.Nullable(Of Integer)
	
	Private _AutoSelectFirstBudgetMatch As System.Nullable(Of Boolean)
	
	Private _AutoFillStatusEnd As System.Nullable(Of Boolean)
	
	Private _PromptForFileName As System.Nullable(Of Boolean)
	
	Private _CompleteCheckListBeforeTask As System.Nullable(Of Boolean)
	
	Private _DefaultTaxRegionID As System.Nullable(Of Integer)
	
	Private _SalesTaxDescription2 As String
	
	Private _ProFileSilentUpdate As System.Nullable(Of Boolean)
	
	Private _ProFileContactTypes As String
	
	Private _ProFileUpdateClient As System.Nullable(Of Boolean)
	
	Private _ProFileDefaultCategory As String
	
	Private _ProFileDefaultDirectory As String
	
	Private _DemandForceAPIKey As String
	
	Private _DemandForceUserName As String
	
	Private _DemandForcePassword As String
	
	Private _DemandForceSyncNow As System.Nullable(Of Boolean)
	
	Private _DemandForceSyncEnabled As System.Nullable(Of Boolean)
	
	Private _AllowProjectCompleteOnTimer As System.Nullable(Of Boolean)
	
	Private _ShowAllAssignmentsInTimeCards As System.Nullable(Of Boolean)
	
	Private _ShowBudgetsInTimeCards As System.Nullable(Of Boolean)
	
	Private _ProFileUpdateCompleted As System.Nullable(Of Boolean)
	
	Private _fldCompanyCountryID As System.Nullable(Of Integer)
	
	Private _AddNoteContactSent As System.Nullable(Of Boolean)
	
	Private _AddNoteInvoiceSent As System.Nullable(Of Boolean)
	
	Private _ProFileCreateProject As System.Nullable(Of Boolean)
	
	Private _LacerteYear As System.Nullable(Of Integer)
	
	Private _SyncToLacerte As System.Nullable(Of Boolean)
	
	Private _LacerteContactTypes As String
	
	Private _LacerteSilentUpdate As System.Nullable(Of Boolean)
	
	Private _LacerteUpdateLocked As System.Nullable(Of Boolean)
	
	Private _ProFileDefaultDirectoryT2 As String
	
	Private _ProFileDefaultDirectoryT3 As String
	
	Private _ProFileDefaultDirectoryOther As String
	
	Private _LacerteExecutablePath As String
	
	Private _QuickBooksSilentUpdate As System.Nullable(Of Boolean)
	
	Private _QuickBooksSilentUpdateContacts As System.Nullable(Of Boolean)
	
	Private _QuickBooksSilentUpdateInvoices As System.Nullable(Of Boolean)
	
	Private _QuickBooksSilentUpdateTimeCards As System.Nullable(Of Boolean)
	
	Private _QuickBooksSilentUpdatePayments As System.Nullable(Of Boolean)
	
	Private _QuickBooksSilentUpdateStaff As System.Nullable(Of Boolean)
	
	Private _QuickBooksSilentUpdateGL As System.Nullable(Of Boolean)
	
	Private _QuickBooksSilentUpdateContactTypes As String
	
	Private _QuickBooksSilentUpdateEntityTypes As String
	
	Private _QuickBooksPromptUpdateContacts As System.Nullable(Of Boolean)
	
	Private _LacerteSyncUseTitleCase As System.Nullable(Of Boolean)
	
	Private _LacerteSyncImportChildren As System.Nullable(Of Boolean)
	
	Private _MakeNotesPermanent As System.Nullable(Of Boolean)
	
	Private _IncludeInFormLettersMain As System.Nullable(Of Boolean)
	
	Private _IncludeInFormLettersAlt As System.Nullable(Of Boolean)
	
	Private _CreateProjectOnLacerteClientCreation As System.Nullable(Of Boolean)
	
	Private _AllowNoteToTC As System.Nullable(Of Boolean)
	
	Private _LacerteSyncSSNFEIN As System.Nullable(Of Boolean)
	
	Private _LacerteSyncPasswordProtected As System.Nullable(Of Boolean)
	
	Private _LetterheadCustomHeight As System.Nullable(Of Integer)
	
	Private _LetterheadCustomWidth As System.Nullable(Of Integer)
	
	Private _LetterheadCustomXPosition As System.Nullable(Of Integer)
	
	Private _LetterheadCustomYPosition As System.Nullable(Of Integer)
	
	Private _LetterheadUseCustomPosition As System.Nullable(Of Boolean)
	
	Private _AddToPermanentNote As System.Nullable(Of Boolean)
	
	Private _QuickBooksSettings As System.Xml.Linq.XElement
	
	Private _InvoiceFooterSize As System.Nullable(Of Integer)
	
	Private _SelectedInvoiceNumberRangeID As System.Nullable(Of Integer)
	
	Private _fldNote2DocumentCategory As System.Nullable(Of Integer)
	
	Private _fldToDo2DocumentCategory As System.Nullable(Of Integer)
	
	Private _fldCall2DocumentCategory As System.Nullable(Of Integer)
	
	Private _fldAppt2DocumentCategory As System.Nullable(Of Integer)
	
	Private _PortalScheduleRequestDefaultEventTypeID As System.Nullable(Of Integer)
	
	Private _PortalApiKey As String
	
	Private _PortalEmailsFrom As String
	
	Private _PortalEmailsFromDisplay As String
	
	Private _ModifiedDate As System.Nullable(Of Date)
	
	Private _fldPortalDocManagementProject As System.Nullable(Of Integer)
	
	Private _fldPortalDocManagementYear As System.Nullable(Of Integer)
	
	Private _fldPortalDocManagementCategory As System.Nullable(Of Integer)
	
	Private _fldUseHTMLEmails As System.Nullable(Of Boolean)
	
	Private _fldCityStateZipFlag As System.Nullable(Of Integer)
	
	Private _SyncUpperCaseToLacerte As System.Nullable(Of Boolean)
	
	Private _ProfileExcludeInvoices As System.Nullable(Of Boolean)
	
	Private _fldCYTELORServerName As String
	
	Private _fldCYTELORServerIP As String
	
	Private _DisablePrintAsOnLacerteSync As System.Nullable(Of Boolean)
	
	Private _PrintProgressBillTitle As System.Nullable(Of Boolean)
	
	Private _CompanyGroupID As System.Nullable(Of Integer)
	
	Private _eSignDocumentPath As String
	
	Private _StatusOptionsSource As System.Nullable(Of Integer)
	
	Private _ChargeInterestMonthly As System.Nullable(Of Boolean)
	
	Private _MonthlyInterestRate As System.Nullable(Of Double)
	
	Private _GracePeriod As System.Nullable(Of Integer)
	
	Private _IncludeStatementOnInvoice As System.Nullable(Of Boolean)
	
	Private _IncludeWipReportOnInvoice As System.Nullable(Of Boolean)
	
	Private _GracePeriodUnit As System.Nullable(Of Integer)
	
	Private _NewLateFeeDoNotCalcOption As System.Nullable(Of Integer)
	
	Private _InterestPeriod As System.Nullable(Of Integer)
	
	Private _InterestPeriodUnit As System.Nullable(Of Integer)
	
	Private _VoicemailDocumentCategoryID As System.Nullable(Of Integer)
	
	Private _APXMerchantProfileID As String
	
	Private _APXMerchantID As String
	
	Private _APXRegCheckDate As System.Nullable(Of Date)
	
	Private _APXTrustMerchantProfileID As String
	
	Private _APXTrustMerchantID As String
	
	Private _APXEnabled As System.Nullable(Of Boolean)
	
	Private _AddNotePaymentSent As System.Nullable(Of Boolean)
	
	Private _fldExchangeTokenCache() As Byte
	
	Private _APXPortalEnabled As System.Nullable(Of Boolean)
	
	Private _APXExpiryDays As System.Nullable(Of Short)
	
	Private _APXMfaOptions As String
	
	Private _APXMfaRequired As System.Nullable(Of Boolean)
	
	Private _APXEmployeeIDNotification As System.Nullable(Of Integer)
	
	Private _QBOAccessToken As String
	
	Private _QBOAccessTokenCreationDateTime As System.Nullable(Of Date)
	
	Private _QBOCompanyId As String
	
	Private _QBOAccessTokenSecret As String
	
	Private _QBOAccountSettings As String
	
	Private _QBORefreshToken As String
	
	Private _QuickBooksDesktopSelected As System.Nullable(Of Boolean)
	
	Private _QuickBooksOnlineSilentUpdateContactTypes As String
	
	Private _QuickBooksOnlineSilentUpdate As System.Nullable(Of Boolean)
	
	Private _Portal2APIKey As String
	
	Private _Portal2Enabled As System.Nullable(Of Boolean)
	
	Private _APXURL As String
	
	Private _QBOCanadaEdition As System.Nullable(Of Boolean)
	
	Private _Portal2AutoDownloadEnabled As System.Nullable(Of Boolean)
	
	Private _APXPennyTest As System.Nullable(Of Boolean)
	
	Private _APXSurchargeClient As System.Nullable(Of Boolean)
	
	Private _APXSurchargeAlwaysAsk As System.Nullable(Of Boolean)
	
	Private _WIPInvoiceLockDate As System.Nullable(Of Date)
	
	Private _tblMyCompanyInfo As EntityRef(Of tblMyCompanyInfo)
	
	Private _tblEmployee As EntityRef(Of tblEmployee)
	
	Public Sub New()
		MyBase.New
		Me._tblMyCompanyInfo = CType(Nothing,EntityRef(Of tblMyCompanyInfo))
		Me._tblEmployee = CType(Nothing,EntityRef(Of tblEmployee))
	End Sub
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldMyCompanyInfo2ID", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldMyCompanyInfo2ID() As Integer
		Get
			Return Me._fldMyCompanyInfo2ID
		End Get
		Set
			If ((Me._fldMyCompanyInfo2ID = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._fldMyCompanyInfo2ID = value
				Me.SendPropertyChanged("fldMyCompanyInfo2ID")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCompanyID", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldCompanyID() As System.Nullable(Of Integer)
		Get
			Return Me._fldCompanyID
		End Get
		Set
			If (Me._fldCompanyID.Equals(value) = false) Then
				If Me._tblMyCompanyInfo.HasLoadedOrAssignedValue Then
					Throw New ForeignKeyReferenceAlreadyHasValueException()
				End If
				Me.SendPropertyChanging
				Me._fldCompanyID = value
				Me.SendPropertyChanged("fldCompanyID")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldQBARAccountListID", DbType:="NVarChar(32)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldQBARAccountListID() As String
		Get
			Return Me._fldQBARAccountListID
		End Get
		Set
			If (String.Equals(Me._fldQBARAccountListID, value) = false) Then
				Me.SendPropertyChanging
				Me._fldQBARAccountListID = value
				Me.SendPropertyChanged("fldQBARAccountListID")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldListManage33AllowQuickAdd", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldListManage33AllowQuickAdd() As System.Nullable(Of Boolean)
		Get
			Return Me._fldListManage33AllowQuickAdd
		End Get
		Set
			If (Me._fldListManage33AllowQuickAdd.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldListManage33AllowQuickAdd = value
				Me.SendPropertyChanged("fldListManage33AllowQuickAdd")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPortalID", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldPortalID() As System.Nullable(Of Integer)
		Get
			Return Me._fldPortalID
		End Get
		Set
			If (Me._fldPortalID.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldPortalID = value
				Me.SendPropertyChanged("fldPortalID")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSendEmailReminders", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldSendEmailReminders() As System.Nullable(Of Boolean)
		Get
			Return Me._fldSendEmailReminders
		End Get
		Set
			If (Me._fldSendEmailReminders.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldSendEmailReminders = value
				Me.SendPropertyChanged("fldSendEmailReminders")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmailOpening", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldEmailOpening() As String
		Get
			Return Me._fldEmailOpening
		End Get
		Set
			If (String.Equals(Me._fldEmailOpening, value) = false) Then
				Me.SendPropertyChanging
				Me._fldEmailOpening = value
				Me.SendPropertyChanged("fldEmailOpening")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmailClosing", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldEmailClosing() As String
		Get
			Return Me._fldEmailClosing
		End Get
		Set
			If (String.Equals(Me._fldEmailClosing, value) = false) Then
				Me.SendPropertyChanging
				Me._fldEmailClosing = value
				Me.SendPropertyChanged("fldEmailClosing")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmailReminderSubject", DbType:="NVarChar(255)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldEmailReminderSubject() As String
		Get
			Return Me._fldEmailReminderSubject
		End Get
		Set
			If (String.Equals(Me._fldEmailReminderSubject, value) = false) Then
				Me.SendPropertyChanging
				Me._fldEmailReminderSubject = value
				Me.SendPropertyChanged("fldEmailReminderSubject")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldConfirmationCallAppointmentTypes", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldConfirmationCallAppointmentTypes() As String
		Get
			Return Me._fldConfirmationCallAppointmentTypes
		End Get
		Set
			If (String.Equals(Me._fldConfirmationCallAppointmentTypes, value) = false) Then
				Me.SendPropertyChanging
				Me._fldConfirmationCallAppointmentTypes = value
				Me.SendPropertyChanged("fldConfirmationCallAppointmentTypes")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSchedulePopupValue", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldSchedulePopupValue() As System.Nullable(Of Integer)
		Get
			Return Me._fldSchedulePopupValue
		End Get
		Set
			If (Me._fldSchedulePopupValue.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldSchedulePopupValue = value
				Me.SendPropertyChanged("fldSchedulePopupValue")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSchedulePopupUnit", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldSchedulePopupUnit() As System.Nullable(Of Integer)
		Get
			Return Me._fldSchedulePopupUnit
		End Get
		Set
			If (Me._fldSchedulePopupUnit.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldSchedulePopupUnit = value
				Me.SendPropertyChanged("fldSchedulePopupUnit")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmailReminderScheduleTypes", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldEmailReminderScheduleTypes() As String
		Get
			Return Me._fldEmailReminderScheduleTypes
		End Get
		Set
			If (String.Equals(Me._fldEmailReminderScheduleTypes, value) = false) Then
				Me.SendPropertyChanging
				Me._fldEmailReminderScheduleTypes = value
				Me.SendPropertyChanged("fldEmailReminderScheduleTypes")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldActivityListDeliveryYellowAlert", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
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
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldActivityListDeliveryRedAlert", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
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
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldReminderDeliveryYellowAlert", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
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
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldReminderDeliveryRedAlert", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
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
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldScheduleExcludedContactIDs", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldScheduleExcludedContactIDs() As String
		Get
			Return Me._fldScheduleExcludedContactIDs
		End Get
		Set
			If (String.Equals(Me._fldScheduleExcludedContactIDs, value) = false) Then
				Me.SendPropertyChanging
				Me._fldScheduleExcludedContactIDs = value
				Me.SendPropertyChanged("fldScheduleExcludedContactIDs")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSchedulePostStatus", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldSchedulePostStatus() As System.Nullable(Of Boolean)
		Get
			Return Me._fldSchedulePostStatus
		End Get
		Set
			If (Me._fldSchedulePostStatus.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldSchedulePostStatus = value
				Me.SendPropertyChanged("fldSchedulePostStatus")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultIncludeExpenseNotes", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldInvoiceDefaultIncludeExpenseNotes() As System.Nullable(Of Boolean)
		Get
			Return Me._fldInvoiceDefaultIncludeExpenseNotes
		End Get
		Set
			If (Me._fldInvoiceDefaultIncludeExpenseNotes.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldInvoiceDefaultIncludeExpenseNotes = value
				Me.SendPropertyChanged("fldInvoiceDefaultIncludeExpenseNotes")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceSuppressPaidInFullWatermark", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldInvoiceSuppressPaidInFullWatermark() As System.Nullable(Of Boolean)
		Get
			Return Me._fldInvoiceSuppressPaidInFullWatermark
		End Get
		Set
			If (Me._fldInvoiceSuppressPaidInFullWatermark.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldInvoiceSuppressPaidInFullWatermark = value
				Me.SendPropertyChanged("fldInvoiceSuppressPaidInFullWatermark")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPortalAliasID", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldPortalAliasID() As System.Nullable(Of Integer)
		Get
			Return Me._fldPortalAliasID
		End Get
		Set
			If (Me._fldPortalAliasID.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldPortalAliasID = value
				Me.SendPropertyChanged("fldPortalAliasID")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPortalAlias", DbType:="NVarChar(250)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldPortalAlias() As String
		Get
			Return Me._fldPortalAlias
		End Get
		Set
			If (String.Equals(Me._fldPortalAlias, value) = false) Then
				Me.SendPropertyChanging
				Me._fldPortalAlias = value
				Me.SendPropertyChanged("fldPortalAlias")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldReviewActivityListOn", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldReviewActivityListOn() As System.Nullable(Of Boolean)
		Get
			Return Me._fldReviewActivityListOn
		End Get
		Set
			If (Me._fldReviewActivityListOn.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldReviewActivityListOn = value
				Me.SendPropertyChanged("fldReviewActivityListOn")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldReviewActivityListUnit", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldReviewActivityListUnit() As System.Nullable(Of Integer)
		Get
			Return Me._fldReviewActivityListUnit
		End Get
		Set
			If (Me._fldReviewActivityListUnit.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldReviewActivityListUnit = value
				Me.SendPropertyChanged("fldReviewActivityListUnit")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldReviewActivityListValue", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldReviewActivityListValue() As System.Nullable(Of Integer)
		Get
			Return Me._fldReviewActivityListValue
		End Get
		Set
			If (Me._fldReviewActivityListValue.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldReviewActivityListValue = value
				Me.SendPropertyChanged("fldReviewActivityListValue")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldReviewPopupOn", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldReviewPopupOn() As System.Nullable(Of Boolean)
		Get
			Return Me._fldReviewPopupOn
		End Get
		Set
			If (Me._fldReviewPopupOn.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldReviewPopupOn = value
				Me.SendPropertyChanged("fldReviewPopupOn")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldReviewPopupUnit", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldReviewPopupUnit() As System.Nullable(Of Integer)
		Get
			Return Me._fldReviewPopupUnit
		End Get
		Set
			If (Me._fldReviewPopupUnit.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldReviewPopupUnit = value
				Me.SendPropertyChanged("fldReviewPopupUnit")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldReviewPopupValue", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldReviewPopupValue() As System.Nullable(Of Integer)
		Get
			Return Me._fldReviewPopupValue
		End Get
		Set
			If (Me._fldReviewPopupValue.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldReviewPopupValue = value
				Me.SendPropertyChanged("fldReviewPopupValue")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAllowReviewToTC", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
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
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAutoCreateProjectStatusOnReceived", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldAutoCreateProjectStatusOnReceived() As System.Nullable(Of Boolean)
		Get
			Return Me._fldAutoCreateProjectStatusOnReceived
		End Get
		Set
			If (Me._fldAutoCreateProjectStatusOnReceived.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldAutoCreateProjectStatusOnReceived = value
				Me.SendPropertyChanged("fldAutoCreateProjectStatusOnReceived")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAutoCreateProjectReceivedOnStatus", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldAutoCreateProjectReceivedOnStatus() As System.Nullable(Of Boolean)
		Get
			Return Me._fldAutoCreateProjectReceivedOnStatus
		End Get
		Set
			If (Me._fldAutoCreateProjectReceivedOnStatus.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldAutoCreateProjectReceivedOnStatus = value
				Me.SendPropertyChanged("fldAutoCreateProjectReceivedOnStatus")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCopyBudgetInfo", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldCopyBudgetInfo() As System.Nullable(Of Boolean)
		Get
			Return Me._fldCopyBudgetInfo
		End Get
		Set
			If (Me._fldCopyBudgetInfo.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldCopyBudgetInfo = value
				Me.SendPropertyChanged("fldCopyBudgetInfo")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAutoFillStatusBegin", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldAutoFillStatusBegin() As System.Nullable(Of Boolean)
		Get
			Return Me._fldAutoFillStatusBegin
		End Get
		Set
			If (Me._fldAutoFillStatusBegin.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldAutoFillStatusBegin = value
				Me.SendPropertyChanged("fldAutoFillStatusBegin")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDelinquencyDays", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldDelinquencyDays() As System.Nullable(Of Integer)
		Get
			Return Me._fldDelinquencyDays
		End Get
		Set
			If (Me._fldDelinquencyDays.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldDelinquencyDays = value
				Me.SendPropertyChanged("fldDelinquencyDays")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDelinquencyDollars", DbType:="Money", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldDelinquencyDollars() As System.Nullable(Of Decimal)
		Get
			Return Me._fldDelinquencyDollars
		End Get
		Set
			If (Me._fldDelinquencyDollars.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldDelinquencyDollars = value
				Me.SendPropertyChanged("fldDelinquencyDollars")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldQBCompanyPath", DbType:="NVarChar(255)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldQBCompanyPath() As String
		Get
			Return Me._fldQBCompanyPath
		End Get
		Set
			If (String.Equals(Me._fldQBCompanyPath, value) = false) Then
				Me.SendPropertyChanging
				Me._fldQBCompanyPath = value
				Me.SendPropertyChanged("fldQBCompanyPath")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldQBPayrollAccount", DbType:="NVarChar(50)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldQBPayrollAccount() As String
		Get
			Return Me._fldQBPayrollAccount
		End Get
		Set
			If (String.Equals(Me._fldQBPayrollAccount, value) = false) Then
				Me.SendPropertyChanging
				Me._fldQBPayrollAccount = value
				Me.SendPropertyChanged("fldQBPayrollAccount")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTemplateDirectory", DbType:="NVarChar(255)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldTemplateDirectory() As String
		Get
			Return Me._fldTemplateDirectory
		End Get
		Set
			If (String.Equals(Me._fldTemplateDirectory, value) = false) Then
				Me.SendPropertyChanging
				Me._fldTemplateDirectory = value
				Me.SendPropertyChanged("fldTemplateDirectory")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldUserAutoUpdate", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldUserAutoUpdate() As System.Nullable(Of Boolean)
		Get
			Return Me._fldUserAutoUpdate
		End Get
		Set
			If (Me._fldUserAutoUpdate.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldUserAutoUpdate = value
				Me.SendPropertyChanged("fldUserAutoUpdate")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldFinishedQBTutorial", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldFinishedQBTutorial() As System.Nullable(Of Boolean)
		Get
			Return Me._fldFinishedQBTutorial
		End Get
		Set
			If (Me._fldFinishedQBTutorial.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldFinishedQBTutorial = value
				Me.SendPropertyChanged("fldFinishedQBTutorial")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_dFID", DbType:="NVarChar(15)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property dFID() As String
		Get
			Return Me._dFID
		End Get
		Set
			If (String.Equals(Me._dFID, value) = false) Then
				Me.SendPropertyChanging
				Me._dFID = value
				Me.SendPropertyChanged("dFID")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SendDropFolderPIN", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property SendDropFolderPIN() As System.Nullable(Of Boolean)
		Get
			Return Me._SendDropFolderPIN
		End Get
		Set
			If (Me._SendDropFolderPIN.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._SendDropFolderPIN = value
				Me.SendPropertyChanged("SendDropFolderPIN")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DropFolderNewFileEmail", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property DropFolderNewFileEmail() As String
		Get
			Return Me._DropFolderNewFileEmail
		End Get
		Set
			If (String.Equals(Me._DropFolderNewFileEmail, value) = false) Then
				Me.SendPropertyChanging
				Me._DropFolderNewFileEmail = value
				Me.SendPropertyChanged("DropFolderNewFileEmail")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_MyDropFolderName", DbType:="NVarChar(255)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property MyDropFolderName() As String
		Get
			Return Me._MyDropFolderName
		End Get
		Set
			If (String.Equals(Me._MyDropFolderName, value) = false) Then
				Me.SendPropertyChanging
				Me._MyDropFolderName = value
				Me.SendPropertyChanged("MyDropFolderName")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DropFolderNewFileSubject", DbType:="NVarChar(255)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property DropFolderNewFileSubject() As String
		Get
			Return Me._DropFolderNewFileSubject
		End Get
		Set
			If (String.Equals(Me._DropFolderNewFileSubject, value) = false) Then
				Me.SendPropertyChanging
				Me._DropFolderNewFileSubject = value
				Me.SendPropertyChanged("DropFolderNewFileSubject")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DropFolderUsesOutlook", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property DropFolderUsesOutlook() As System.Nullable(Of Boolean)
		Get
			Return Me._DropFolderUsesOutlook
		End Get
		Set
			If (Me._DropFolderUsesOutlook.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._DropFolderUsesOutlook = value
				Me.SendPropertyChanged("DropFolderUsesOutlook")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_InvoicesConverted", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property InvoicesConverted() As System.Nullable(Of Boolean)
		Get
			Return Me._InvoicesConverted
		End Get
		Set
			If (Me._InvoicesConverted.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._InvoicesConverted = value
				Me.SendPropertyChanged("InvoicesConverted")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DefaultProjectPriority", DbType:="int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property DefaultProjectPriority() As System.Nullable(Of Integer)
		Get
			Return Me._DefaultProjectPriority
		End Get
		Set
			If (Me._DefaultProjectPriority.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._DefaultProjectPriority = value
				Me.SendPropertyChanged("DefaultProjectPriority")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_UseFederalOTLaw", DbType:="int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property OTCalculationType() As System.Nullable(Of Integer)
		Get
			Return Me._UseFederalOTLaw
		End Get
		Set
			If (Me._UseFederalOTLaw.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._UseFederalOTLaw = value
				Me.SendPropertyChanged("OTCalculationType")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_InvoiceShowStaff", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property InvoiceShowStaff() As System.Nullable(Of Boolean)
		Get
			Return Me._InvoiceShowStaff
		End Get
		Set
			If (Me._InvoiceShowStaff.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._InvoiceShowStaff = value
				Me.SendPropertyChanged("InvoiceShowStaff")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_otAcctNum", DbType:="NVARCHAR(25)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property otAcctNum() As String
		Get
			Return Me._otAcctNum
		End Get
		Set
			If (String.Equals(Me._otAcctNum, value) = false) Then
				Me.SendPropertyChanging
				Me._otAcctNum = value
				Me.SendPropertyChanged("otAcctNum")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LetterheadWidth", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property LetterheadWidth() As System.Nullable(Of Integer)
		Get
			Return Me._LetterheadWidth
		End Get
		Set
			If (Me._LetterheadWidth.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._LetterheadWidth = value
				Me.SendPropertyChanged("LetterheadWidth")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LetterheadHeight", DbType:="Int")>  _
	Public Property LetterheadHeight() As System.Nullable(Of Integer)
		Get
			Return Me._LetterheadHeight
		End Get
		Set
			If (Me._LetterheadHeight.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._LetterheadHeight = value
				Me.SendPropertyChanged("LetterheadHeight")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_wysiwygData", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property wysiwygData() As String
		Get
			Return Me._wysiwygData
		End Get
		Set
			If (String.Equals(Me._wysiwygData, value) = false) Then
				Me.SendPropertyChanging
				Me._wysiwygData = value
				Me.SendPropertyChanged("wysiwygData")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_RollOverBudgetActuals", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property RollOverBudgetActuals() As System.Nullable(Of Boolean)
		Get
			Return Me._RollOverBudgetActuals
		End Get
		Set
			If (Me._RollOverBudgetActuals.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._RollOverBudgetActuals = value
				Me.SendPropertyChanged("RollOverBudgetActuals")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AlwaysApportionTimeCards", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property AlwaysApportionTimeCards() As System.Nullable(Of Boolean)
		Get
			Return Me._AlwaysApportionTimeCards
		End Get
		Set
			If (Me._AlwaysApportionTimeCards.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._AlwaysApportionTimeCards = value
				Me.SendPropertyChanged("AlwaysApportionTimeCards")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPrepopulateDocYear", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldPrepopulateDocYear() As System.Nullable(Of Boolean)
		Get
			Return Me._fldPrepopulateDocYear
		End Get
		Set
			If (Me._fldPrepopulateDocYear.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldPrepopulateDocYear = value
				Me.SendPropertyChanged("fldPrepopulateDocYear")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SalesTaxDescription", DbType:="Nvarchar(100)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property SalesTaxDescription() As String
		Get
			Return Me._SalesTaxDescription
		End Get
		Set
			If (String.Equals(Me._SalesTaxDescription, value) = false) Then
				Me.SendPropertyChanging
				Me._SalesTaxDescription = value
				Me.SendPropertyChanged("SalesTaxDescription")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DocYearMinusOne", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property DocYearMinusOne() As System.Nullable(Of Boolean)
		Get
			Return Me._DocYearMinusOne
		End Get
		Set
			If (Me._DocYearMinusOne.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._DocYearMinusOne = value
				Me.SendPropertyChanged("DocYearMinusOne")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_RolloverProjectMissingInfo", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property RolloverProjectMissingInfo() As System.Nullable(Of Boolean)
		Get
			Return Me._RolloverProjectMissingInfo
		End Get
		Set
			If (Me._RolloverProjectMissingInfo.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._RolloverProjectMissingInfo = value
				Me.SendPropertyChanged("RolloverProjectMissingInfo")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectDueDateDaysBefore", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldProjectDueDateDaysBefore() As System.Nullable(Of Integer)
		Get
			Return Me._fldProjectDueDateDaysBefore
		End Get
		Set
			If (Me._fldProjectDueDateDaysBefore.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldProjectDueDateDaysBefore = value
				Me.SendPropertyChanged("fldProjectDueDateDaysBefore")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCallsDaysOld", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldCallsDaysOld() As System.Nullable(Of Integer)
		Get
			Return Me._fldCallsDaysOld
		End Get
		Set
			If (Me._fldCallsDaysOld.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldCallsDaysOld = value
				Me.SendPropertyChanged("fldCallsDaysOld")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeNotBilledDaysOld", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldTimeNotBilledDaysOld() As System.Nullable(Of Integer)
		Get
			Return Me._fldTimeNotBilledDaysOld
		End Get
		Set
			If (Me._fldTimeNotBilledDaysOld.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldTimeNotBilledDaysOld = value
				Me.SendPropertyChanged("fldTimeNotBilledDaysOld")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LateFeeInterval", DbType:="int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property LateFeeInterval() As System.Nullable(Of Integer)
		Get
			Return Me._LateFeeInterval
		End Get
		Set
			If (Me._LateFeeInterval.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._LateFeeInterval = value
				Me.SendPropertyChanged("LateFeeInterval")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LateFeeIntervalSwitch", DbType:="int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property LateFeeIntervalSwitch() As System.Nullable(Of Integer)
		Get
			Return Me._LateFeeIntervalSwitch
		End Get
		Set
			If (Me._LateFeeIntervalSwitch.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._LateFeeIntervalSwitch = value
				Me.SendPropertyChanged("LateFeeIntervalSwitch")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultPrintStaff", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldInvoiceDefaultPrintStaff() As System.Nullable(Of Boolean)
		Get
			Return Me._fldInvoiceDefaultPrintStaff
		End Get
		Set
			If (Me._fldInvoiceDefaultPrintStaff.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldInvoiceDefaultPrintStaff = value
				Me.SendPropertyChanged("fldInvoiceDefaultPrintStaff")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ApplySalesTaxBeforeDiscount", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property ApplySalesTaxBeforeDiscount() As System.Nullable(Of Boolean)
		Get
			Return Me._ApplySalesTaxBeforeDiscount
		End Get
		Set
			If (Me._ApplySalesTaxBeforeDiscount.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._ApplySalesTaxBeforeDiscount = value
				Me.SendPropertyChanged("ApplySalesTaxBeforeDiscount")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ReturnedCheckFee", DbType:="float", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property ReturnedCheckFee() As System.Nullable(Of Double)
		Get
			Return Me._ReturnedCheckFee
		End Get
		Set
			If (Me._ReturnedCheckFee.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._ReturnedCheckFee = value
				Me.SendPropertyChanged("ReturnedCheckFee")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ReturnedCheckDesc", DbType:="nvarchar(50)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property ReturnedCheckDesc() As String
		Get
			Return Me._ReturnedCheckDesc
		End Get
		Set
			If (String.Equals(Me._ReturnedCheckDesc, value) = false) Then
				Me.SendPropertyChanging
				Me._ReturnedCheckDesc = value
				Me.SendPropertyChanged("ReturnedCheckDesc")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultPrintStaffOptions", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldInvoiceDefaultPrintStaffOptions() As System.Nullable(Of Integer)
		Get
			Return Me._fldInvoiceDefaultPrintStaffOptions
		End Get
		Set
			If (Me._fldInvoiceDefaultPrintStaffOptions.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldInvoiceDefaultPrintStaffOptions = value
				Me.SendPropertyChanged("fldInvoiceDefaultPrintStaffOptions")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldMissingInfoEmailSubject", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldMissingInfoEmailSubject() As String
		Get
			Return Me._fldMissingInfoEmailSubject
		End Get
		Set
			If (String.Equals(Me._fldMissingInfoEmailSubject, value) = false) Then
				Me.SendPropertyChanging
				Me._fldMissingInfoEmailSubject = value
				Me.SendPropertyChanged("fldMissingInfoEmailSubject")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldMissingInfoEmailOpening", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldMissingInfoEmailOpening() As String
		Get
			Return Me._fldMissingInfoEmailOpening
		End Get
		Set
			If (String.Equals(Me._fldMissingInfoEmailOpening, value) = false) Then
				Me.SendPropertyChanging
				Me._fldMissingInfoEmailOpening = value
				Me.SendPropertyChanged("fldMissingInfoEmailOpening")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldMissingInfoEmailClosing", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldMissingInfoEmailClosing() As String
		Get
			Return Me._fldMissingInfoEmailClosing
		End Get
		Set
			If (String.Equals(Me._fldMissingInfoEmailClosing, value) = false) Then
				Me.SendPropertyChanging
				Me._fldMissingInfoEmailClosing = value
				Me.SendPropertyChanged("fldMissingInfoEmailClosing")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDropFolderNewPasswordSubject", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldDropFolderNewPasswordSubject() As String
		Get
			Return Me._fldDropFolderNewPasswordSubject
		End Get
		Set
			If (String.Equals(Me._fldDropFolderNewPasswordSubject, value) = false) Then
				Me.SendPropertyChanging
				Me._fldDropFolderNewPasswordSubject = value
				Me.SendPropertyChanged("fldDropFolderNewPasswordSubject")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDropFolderNewPasswordOpening", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldDropFolderNewPasswordOpening() As String
		Get
			Return Me._fldDropFolderNewPasswordOpening
		End Get
		Set
			If (String.Equals(Me._fldDropFolderNewPasswordOpening, value) = false) Then
				Me.SendPropertyChanging
				Me._fldDropFolderNewPasswordOpening = value
				Me.SendPropertyChanged("fldDropFolderNewPasswordOpening")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDropFolderNewPasswordClosing", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldDropFolderNewPasswordClosing() As String
		Get
			Return Me._fldDropFolderNewPasswordClosing
		End Get
		Set
			If (String.Equals(Me._fldDropFolderNewPasswordClosing, value) = false) Then
				Me.SendPropertyChanging
				Me._fldDropFolderNewPasswordClosing = value
				Me.SendPropertyChanged("fldDropFolderNewPasswordClosing")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDropFolderNewFileClosing", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldDropFolderNewFileClosing() As String
		Get
			Return Me._fldDropFolderNewFileClosing
		End Get
		Set
			If (String.Equals(Me._fldDropFolderNewFileClosing, value) = false) Then
				Me.SendPropertyChanging
				Me._fldDropFolderNewFileClosing = value
				Me.SendPropertyChanged("fldDropFolderNewFileClosing")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceClosing", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldInvoiceClosing() As String
		Get
			Return Me._fldInvoiceClosing
		End Get
		Set
			If (String.Equals(Me._fldInvoiceClosing, value) = false) Then
				Me.SendPropertyChanging
				Me._fldInvoiceClosing = value
				Me.SendPropertyChanged("fldInvoiceClosing")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentSubject", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldDocumentSubject() As String
		Get
			Return Me._fldDocumentSubject
		End Get
		Set
			If (String.Equals(Me._fldDocumentSubject, value) = false) Then
				Me.SendPropertyChanging
				Me._fldDocumentSubject = value
				Me.SendPropertyChanged("fldDocumentSubject")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentOpening", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldDocumentOpening() As String
		Get
			Return Me._fldDocumentOpening
		End Get
		Set
			If (String.Equals(Me._fldDocumentOpening, value) = false) Then
				Me.SendPropertyChanging
				Me._fldDocumentOpening = value
				Me.SendPropertyChanged("fldDocumentOpening")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentClosing", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldDocumentClosing() As String
		Get
			Return Me._fldDocumentClosing
		End Get
		Set
			If (String.Equals(Me._fldDocumentClosing, value) = false) Then
				Me.SendPropertyChanging
				Me._fldDocumentClosing = value
				Me.SendPropertyChanged("fldDocumentClosing")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectStatusSubject", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldProjectStatusSubject() As String
		Get
			Return Me._fldProjectStatusSubject
		End Get
		Set
			If (String.Equals(Me._fldProjectStatusSubject, value) = false) Then
				Me.SendPropertyChanging
				Me._fldProjectStatusSubject = value
				Me.SendPropertyChanged("fldProjectStatusSubject")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectStatusOpening", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldProjectStatusOpening() As String
		Get
			Return Me._fldProjectStatusOpening
		End Get
		Set
			If (String.Equals(Me._fldProjectStatusOpening, value) = false) Then
				Me.SendPropertyChanging
				Me._fldProjectStatusOpening = value
				Me.SendPropertyChanged("fldProjectStatusOpening")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectStatusClosing", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldProjectStatusClosing() As String
		Get
			Return Me._fldProjectStatusClosing
		End Get
		Set
			If (String.Equals(Me._fldProjectStatusClosing, value) = false) Then
				Me.SendPropertyChanging
				Me._fldProjectStatusClosing = value
				Me.SendPropertyChanged("fldProjectStatusClosing")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Name:="UseDeadlineReminders", Storage:="_UseProjectDeadlineReminder", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property UseProjectDeadlineReminder() As System.Nullable(Of Boolean)
		Get
			Return Me._UseProjectDeadlineReminder
		End Get
		Set
			If (Me._UseProjectDeadlineReminder.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._UseProjectDeadlineReminder = value
				Me.SendPropertyChanged("UseProjectDeadlineReminder")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Name:="KeepPreviousStaff", Storage:="_AssignToPreviousStaff", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property AssignToPreviousStaff() As System.Nullable(Of Boolean)
		Get
			Return Me._AssignToPreviousStaff
		End Get
		Set
			If (Me._AssignToPreviousStaff.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._AssignToPreviousStaff = value
				Me.SendPropertyChanged("AssignToPreviousStaff")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SecureTransferProtocol", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property SecureTransferProtocol() As System.Nullable(Of Integer)
		Get
			Return Me._SecureTransferProtocol
		End Get
		Set
			If (Me._SecureTransferProtocol.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._SecureTransferProtocol = value
				Me.SendPropertyChanged("SecureTransferProtocol")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_HideZeroTimeCards", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property HideZeroTimeCards() As System.Nullable(Of Boolean)
		Get
			Return Me._HideZeroTimeCards
		End Get
		Set
			If (Me._HideZeroTimeCards.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._HideZeroTimeCards = value
				Me.SendPropertyChanged("HideZeroTimeCards")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Name:="MinimumLateChargeAmount", Storage:="_MinimumLateFeeAmount", DbType:="float")>  _
	Public Property MinimumLateFeeAmount() As System.Nullable(Of Double)
		Get
			Return Me._MinimumLateFeeAmount
		End Get
		Set
			If (Me._MinimumLateFeeAmount.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._MinimumLateFeeAmount = value
				Me.SendPropertyChanged("MinimumLateFeeAmount")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProjectPromptIfWIPExists", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property ProjectPromptIfWIPExists() As Boolean
		Get
			Return Me._ProjectPromptIfWIPExists
		End Get
		Set
			If ((Me._ProjectPromptIfWIPExists = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._ProjectPromptIfWIPExists = value
				Me.SendPropertyChanged("ProjectPromptIfWIPExists")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_RoundActualTime", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property RoundActualTime() As System.Nullable(Of Integer)
		Get
			Return Me._RoundActualTime
		End Get
		Set
			If (Me._RoundActualTime.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._RoundActualTime = value
				Me.SendPropertyChanged("RoundActualTime")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_RoundBillableTime", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property RoundBillableTime() As System.Nullable(Of Integer)
		Get
			Return Me._RoundBillableTime
		End Get
		Set
			If (Me._RoundBillableTime.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._RoundBillableTime = value
				Me.SendPropertyChanged("RoundBillableTime")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_TimeCardDecimalsActual", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property TimeCardDecimalsActual() As System.Nullable(Of Integer)
		Get
			Return Me._TimeCardDecimalsActual
		End Get
		Set
			If (Me._TimeCardDecimalsActual.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._TimeCardDecimalsActual = value
				Me.SendPropertyChanged("TimeCardDecimalsActual")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PageMargin", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property PageMargin() As System.Nullable(Of Integer)
		Get
			Return Me._PageMargin
		End Get
		Set
			If (Me._PageMargin.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._PageMargin = value
				Me.SendPropertyChanged("PageMargin")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PaymentCouponLocation", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property PaymentCouponLocation() As System.Nullable(Of Integer)
		Get
			Return Me._PaymentCouponLocation
		End Get
		Set
			If (Me._PaymentCouponLocation.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._PaymentCouponLocation = value
				Me.SendPropertyChanged("PaymentCouponLocation")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_BankAccountNumber", DbType:="NVarChar(20)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property BankAccountNumber() As String
		Get
			Return Me._BankAccountNumber
		End Get
		Set
			If (String.Equals(Me._BankAccountNumber, value) = false) Then
				Me.SendPropertyChanging
				Me._BankAccountNumber = value
				Me.SendPropertyChanged("BankAccountNumber")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_BankRoutingNumber", DbType:="NVarChar(20)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property BankRoutingNumber() As String
		Get
			Return Me._BankRoutingNumber
		End Get
		Set
			If (String.Equals(Me._BankRoutingNumber, value) = false) Then
				Me.SendPropertyChanging
				Me._BankRoutingNumber = value
				Me.SendPropertyChanged("BankRoutingNumber")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_BankAddress", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property BankAddress() As String
		Get
			Return Me._BankAddress
		End Get
		Set
			If (String.Equals(Me._BankAddress, value) = false) Then
				Me.SendPropertyChanging
				Me._BankAddress = value
				Me.SendPropertyChanged("BankAddress")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_BankCompanyAddress", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property BankCompanyAddress() As String
		Get
			Return Me._BankCompanyAddress
		End Get
		Set
			If (String.Equals(Me._BankCompanyAddress, value) = false) Then
				Me.SendPropertyChanging
				Me._BankCompanyAddress = value
				Me.SendPropertyChanged("BankCompanyAddress")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PrintGrandSubtotal", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property PrintGrandSubtotal() As System.Nullable(Of Boolean)
		Get
			Return Me._PrintGrandSubtotal
		End Get
		Set
			If (Me._PrintGrandSubtotal.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._PrintGrandSubtotal = value
				Me.SendPropertyChanged("PrintGrandSubtotal")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PrintSecondPageHeader", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property PrintSecondPageHeader() As System.Nullable(Of Boolean)
		Get
			Return Me._PrintSecondPageHeader
		End Get
		Set
			If (Me._PrintSecondPageHeader.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._PrintSecondPageHeader = value
				Me.SendPropertyChanged("PrintSecondPageHeader")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AlwaysPrintAmountInTotals", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property AlwaysPrintAmountInTotals() As System.Nullable(Of Boolean)
		Get
			Return Me._AlwaysPrintAmountInTotals
		End Get
		Set
			If (Me._AlwaysPrintAmountInTotals.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._AlwaysPrintAmountInTotals = value
				Me.SendPropertyChanged("AlwaysPrintAmountInTotals")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAllowProjNoteToTC", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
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
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_UseAcctNumberInDocMgmt", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property UseAcctNumberInDocMgmt() As System.Nullable(Of Boolean)
		Get
			Return Me._UseAcctNumberInDocMgmt
		End Get
		Set
			If (Me._UseAcctNumberInDocMgmt.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._UseAcctNumberInDocMgmt = value
				Me.SendPropertyChanged("UseAcctNumberInDocMgmt")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SummarizeExpense", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property SummarizeExpense() As System.Nullable(Of Boolean)
		Get
			Return Me._SummarizeExpense
		End Get
		Set
			If (Me._SummarizeExpense.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._SummarizeExpense = value
				Me.SendPropertyChanged("SummarizeExpense")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PrintExpense", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property PrintExpense() As System.Nullable(Of Boolean)
		Get
			Return Me._PrintExpense
		End Get
		Set
			If (Me._PrintExpense.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._PrintExpense = value
				Me.SendPropertyChanged("PrintExpense")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_HideDollarsInWorkList", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property HideDollarsInWorkList() As System.Nullable(Of Boolean)
		Get
			Return Me._HideDollarsInWorkList
		End Get
		Set
			If (Me._HideDollarsInWorkList.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._HideDollarsInWorkList = value
				Me.SendPropertyChanged("HideDollarsInWorkList")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_GrandSubtotalDesc", DbType:="Nvarchar(50)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property GrandSubtotalDesc() As String
		Get
			Return Me._GrandSubtotalDesc
		End Get
		Set
			If (String.Equals(Me._GrandSubtotalDesc, value) = false) Then
				Me.SendPropertyChanging
				Me._GrandSubtotalDesc = value
				Me.SendPropertyChanged("GrandSubtotalDesc")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_TopMargin", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property TopMargin() As System.Nullable(Of Integer)
		Get
			Return Me._TopMargin
		End Get
		Set
			If (Me._TopMargin.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._TopMargin = value
				Me.SendPropertyChanged("TopMargin")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_RequireProjectOnlyIfExists", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property RequireProjectOnlyIfExists() As System.Nullable(Of Boolean)
		Get
			Return Me._RequireProjectOnlyIfExists
		End Get
		Set
			If (Me._RequireProjectOnlyIfExists.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._RequireProjectOnlyIfExists = value
				Me.SendPropertyChanged("RequireProjectOnlyIfExists")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AutoPopulateProjects", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property AutoPopulateProjects() As System.Nullable(Of Boolean)
		Get
			Return Me._AutoPopulateProjects
		End Get
		Set
			If (Me._AutoPopulateProjects.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._AutoPopulateProjects = value
				Me.SendPropertyChanged("AutoPopulateProjects")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AllowTimeCardCancel", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property DisableTimeCardCancel() As System.Nullable(Of Boolean)
		Get
			Return Me._AllowTimeCardCancel
		End Get
		Set
			If (Me._AllowTimeCardCancel.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._AllowTimeCardCancel = value
				Me.SendPropertyChanged("DisableTimeCardCancel")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DocumentPromptForCategoryOnDragDrop", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property DocumentPromptForCategoryOnDragDrop() As System.Nullable(Of Boolean)
		Get
			Return Me._DocumentPromptForCategoryOnDragDrop
		End Get
		Set
			If (Me._DocumentPromptForCategoryOnDragDrop.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._DocumentPromptForCategoryOnDragDrop = value
				Me.SendPropertyChanged("DocumentPromptForCategoryOnDragDrop")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PauseTimersOnNew", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property PauseTimersOnNew() As System.Nullable(Of Boolean)
		Get
			Return Me._PauseTimersOnNew
		End Get
		Set
			If (Me._PauseTimersOnNew.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._PauseTimersOnNew = value
				Me.SendPropertyChanged("PauseTimersOnNew")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_UseWorkListItemsInBudgets", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property UseWorkListItemsInBudgets() As System.Nullable(Of Boolean)
		Get
			Return Me._UseWorkListItemsInBudgets
		End Get
		Set
			If (Me._UseWorkListItemsInBudgets.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._UseWorkListItemsInBudgets = value
				Me.SendPropertyChanged("UseWorkListItemsInBudgets")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CompleteProjectOnLastAssignment", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property CompleteProjectOnLastAssignment() As System.Nullable(Of Boolean)
		Get
			Return Me._CompleteProjectOnLastAssignment
		End Get
		Set
			If (Me._CompleteProjectOnLastAssignment.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._CompleteProjectOnLastAssignment = value
				Me.SendPropertyChanged("CompleteProjectOnLastAssignment")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_BalanceToday", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property BalanceToday() As System.Nullable(Of Boolean)
		Get
			Return Me._BalanceToday
		End Get
		Set
			If (Me._BalanceToday.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._BalanceToday = value
				Me.SendPropertyChanged("BalanceToday")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DocumentArchivePath", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property DocumentArchivePath() As String
		Get
			Return Me._DocumentArchivePath
		End Get
		Set
			If (String.Equals(Me._DocumentArchivePath, value) = false) Then
				Me.SendPropertyChanging
				Me._DocumentArchivePath = value
				Me.SendPropertyChanged("DocumentArchivePath")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SMTPPort", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property SMTPPort() As System.Nullable(Of Integer)
		Get
			Return Me._SMTPPort
		End Get
		Set
			If (Me._SMTPPort.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._SMTPPort = value
				Me.SendPropertyChanged("SMTPPort")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SMTPSSL", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property SMTPSSL() As System.Nullable(Of Boolean)
		Get
			Return Me._SMTPSSL
		End Get
		Set
			If (Me._SMTPSSL.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._SMTPSSL = value
				Me.SendPropertyChanged("SMTPSSL")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DisallowCompletedDelete", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property DisallowCompletedDelete() As System.Nullable(Of Boolean)
		Get
			Return Me._DisallowCompletedDelete
		End Get
		Set
			If (Me._DisallowCompletedDelete.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._DisallowCompletedDelete = value
				Me.SendPropertyChanged("DisallowCompletedDelete")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_UseProjectBudgets", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property UseProjectBudgets() As System.Nullable(Of Boolean)
		Get
			Return Me._UseProjectBudgets
		End Get
		Set
			If (Me._UseProjectBudgets.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._UseProjectBudgets = value
				Me.SendPropertyChanged("UseProjectBudgets")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_BudgetRollOverOption", DbType:="int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property BudgetRollOverOption() As System.Nullable(Of Integer)
		Get
			Return Me._BudgetRollOverOption
		End Get
		Set
			If (Me._BudgetRollOverOption.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._BudgetRollOverOption = value
				Me.SendPropertyChanged("BudgetRollOverOption")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_FYEnding", DbType:="DateTime", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property FYEnding() As System.Nullable(Of Date)
		Get
			Return Me._FYEnding
		End Get
		Set
			If (Me._FYEnding.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._FYEnding = value
				Me.SendPropertyChanged("FYEnding")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_MaxLateFeeDays", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property MaxLateFeeDays() As System.Nullable(Of Integer)
		Get
			Return Me._MaxLateFeeDays
		End Get
		Set
			If (Me._MaxLateFeeDays.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._MaxLateFeeDays = value
				Me.SendPropertyChanged("MaxLateFeeDays")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CustomGraphic", DbType:="VarBinary(MAX)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property CustomGraphic() As System.Data.Linq.Binary
		Get
			Return Me._CustomGraphic
		End Get
		Set
			If (Object.Equals(Me._CustomGraphic, value) = false) Then
				Me.SendPropertyChanging
				Me._CustomGraphic = value
				Me.SendPropertyChanged("CustomGraphic")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_RequireFileNames", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property RequireFileNames() As System.Nullable(Of Boolean)
		Get
			Return Me._RequireFileNames
		End Get
		Set
			If (Me._RequireFileNames.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._RequireFileNames = value
				Me.SendPropertyChanged("RequireFileNames")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_NotUnprocessedPopupDays", DbType:="int", UpdateCheck:=UpdateCheck.Never)>  _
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
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_NotUnprocessedActivityListDays", DbType:="int", UpdateCheck:=UpdateCheck.Never)>  _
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
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AutoSelectFirstBudgetMatch", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property AutoSelectFirstBudgetMatch() As System.Nullable(Of Boolean)
		Get
			Return Me._AutoSelectFirstBudgetMatch
		End Get
		Set
			If (Me._AutoSelectFirstBudgetMatch.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._AutoSelectFirstBudgetMatch = value
				Me.SendPropertyChanged("AutoSelectFirstBudgetMatch")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Name:="fldAutoAssignStatusEndDate", Storage:="_AutoFillStatusEnd", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property AutoFillStatusEnd() As System.Nullable(Of Boolean)
		Get
			Return Me._AutoFillStatusEnd
		End Get
		Set
			If (Me._AutoFillStatusEnd.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._AutoFillStatusEnd = value
				Me.SendPropertyChanged("AutoFillStatusEnd")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PromptForFileName", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property PromptForFileName() As System.Nullable(Of Boolean)
		Get
			Return Me._PromptForFileName
		End Get
		Set
			If (Me._PromptForFileName.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._PromptForFileName = value
				Me.SendPropertyChanged("PromptForFileName")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CompleteCheckListBeforeTask", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property CompleteCheckListBeforeTask() As System.Nullable(Of Boolean)
		Get
			Return Me._CompleteCheckListBeforeTask
		End Get
		Set
			If (Me._CompleteCheckListBeforeTask.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._CompleteCheckListBeforeTask = value
				Me.SendPropertyChanged("CompleteCheckListBeforeTask")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DefaultTaxRegionID", DbType:="int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property DefaultTaxRegionID() As System.Nullable(Of Integer)
		Get
			Return Me._DefaultTaxRegionID
		End Get
		Set
			If (Me._DefaultTaxRegionID.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._DefaultTaxRegionID = value
				Me.SendPropertyChanged("DefaultTaxRegionID")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SalesTaxDescription2", DbType:="Nvarchar(100)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property SalesTaxDescription2() As String
		Get
			Return Me._SalesTaxDescription2
		End Get
		Set
			If (String.Equals(Me._SalesTaxDescription2, value) = false) Then
				Me.SendPropertyChanging
				Me._SalesTaxDescription2 = value
				Me.SendPropertyChanged("SalesTaxDescription2")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProFileSilentUpdate", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property ProFileSilentUpdate() As System.Nullable(Of Boolean)
		Get
			Return Me._ProFileSilentUpdate
		End Get
		Set
			If (Me._ProFileSilentUpdate.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._ProFileSilentUpdate = value
				Me.SendPropertyChanged("ProFileSilentUpdate")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProFileContactTypes", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property ProFileContactTypes() As String
		Get
			Return Me._ProFileContactTypes
		End Get
		Set
			If (String.Equals(Me._ProFileContactTypes, value) = false) Then
				Me.SendPropertyChanging
				Me._ProFileContactTypes = value
				Me.SendPropertyChanged("ProFileContactTypes")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProFileUpdateClient", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property ProFileUpdateClient() As System.Nullable(Of Boolean)
		Get
			Return Me._ProFileUpdateClient
		End Get
		Set
			If (Me._ProFileUpdateClient.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._ProFileUpdateClient = value
				Me.SendPropertyChanged("ProFileUpdateClient")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProFileDefaultCategory", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property ProFileDefaultCategory() As String
		Get
			Return Me._ProFileDefaultCategory
		End Get
		Set
			If (String.Equals(Me._ProFileDefaultCategory, value) = false) Then
				Me.SendPropertyChanging
				Me._ProFileDefaultCategory = value
				Me.SendPropertyChanged("ProFileDefaultCategory")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProFileDefaultDirectory", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property ProFileDefaultDirectory() As String
		Get
			Return Me._ProFileDefaultDirectory
		End Get
		Set
			If (String.Equals(Me._ProFileDefaultDirectory, value) = false) Then
				Me.SendPropertyChanging
				Me._ProFileDefaultDirectory = value
				Me.SendPropertyChanged("ProFileDefaultDirectory")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DemandForceAPIKey", DbType:="NVarChar(Max)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property DemandForceAPIKey() As String
		Get
			Return Me._DemandForceAPIKey
		End Get
		Set
			If (String.Equals(Me._DemandForceAPIKey, value) = false) Then
				Me.SendPropertyChanging
				Me._DemandForceAPIKey = value
				Me.SendPropertyChanged("DemandForceAPIKey")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DemandForceUserName", DbType:="NVarChar(Max)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property DemandForceUserName() As String
		Get
			Return Me._DemandForceUserName
		End Get
		Set
			If (String.Equals(Me._DemandForceUserName, value) = false) Then
				Me.SendPropertyChanging
				Me._DemandForceUserName = value
				Me.SendPropertyChanged("DemandForceUserName")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DemandForcePassword", DbType:="NVarChar(Max)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property DemandForcePassword() As String
		Get
			Return Me._DemandForcePassword
		End Get
		Set
			If (String.Equals(Me._DemandForcePassword, value) = false) Then
				Me.SendPropertyChanging
				Me._DemandForcePassword = value
				Me.SendPropertyChanged("DemandForcePassword")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DemandForceSyncNow", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property DemandForceSyncNow() As System.Nullable(Of Boolean)
		Get
			Return Me._DemandForceSyncNow
		End Get
		Set
			If (Me._DemandForceSyncNow.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._DemandForceSyncNow = value
				Me.SendPropertyChanged("DemandForceSyncNow")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DemandForceSyncEnabled", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property DemandForceSyncEnabled() As System.Nullable(Of Boolean)
		Get
			Return Me._DemandForceSyncEnabled
		End Get
		Set
			If (Me._DemandForceSyncEnabled.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._DemandForceSyncEnabled = value
				Me.SendPropertyChanged("DemandForceSyncEnabled")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AllowProjectCompleteOnTimer", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property AllowProjectCompleteOnTimer() As System.Nullable(Of Boolean)
		Get
			Return Me._AllowProjectCompleteOnTimer
		End Get
		Set
			If (Me._AllowProjectCompleteOnTimer.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._AllowProjectCompleteOnTimer = value
				Me.SendPropertyChanged("AllowProjectCompleteOnTimer")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ShowAllAssignmentsInTimeCards", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property ShowAllAssignmentsInTimeCards() As System.Nullable(Of Boolean)
		Get
			Return Me._ShowAllAssignmentsInTimeCards
		End Get
		Set
			If (Me._ShowAllAssignmentsInTimeCards.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._ShowAllAssignmentsInTimeCards = value
				Me.SendPropertyChanged("ShowAllAssignmentsInTimeCards")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ShowBudgetsInTimeCards", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property ShowBudgetsInTimeCards() As System.Nullable(Of Boolean)
		Get
			Return Me._ShowBudgetsInTimeCards
		End Get
		Set
			If (Me._ShowBudgetsInTimeCards.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._ShowBudgetsInTimeCards = value
				Me.SendPropertyChanged("ShowBudgetsInTimeCards")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProFileUpdateCompleted", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property ProFileUpdateCompleted() As System.Nullable(Of Boolean)
		Get
			Return Me._ProFileUpdateCompleted
		End Get
		Set
			If (Me._ProFileUpdateCompleted.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._ProFileUpdateCompleted = value
				Me.SendPropertyChanged("ProFileUpdateCompleted")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCompanyCountryID", DbType:="int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldCompanyCountryID() As System.Nullable(Of Integer)
		Get
			Return Me._fldCompanyCountryID
		End Get
		Set
			If (Me._fldCompanyCountryID.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldCompanyCountryID = value
				Me.SendPropertyChanged("fldCompanyCountryID")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AddNoteContactSent", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property AddNoteContactSent() As System.Nullable(Of Boolean)
		Get
			Return Me._AddNoteContactSent
		End Get
		Set
			If (Me._AddNoteContactSent.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._AddNoteContactSent = value
				Me.SendPropertyChanged("AddNoteContactSent")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AddNoteInvoiceSent", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property AddNoteInvoiceSent() As System.Nullable(Of Boolean)
		Get
			Return Me._AddNoteInvoiceSent
		End Get
		Set
			If (Me._AddNoteInvoiceSent.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._AddNoteInvoiceSent = value
				Me.SendPropertyChanged("AddNoteInvoiceSent")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProFileCreateProject", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property ProFileCreateProject() As System.Nullable(Of Boolean)
		Get
			Return Me._ProFileCreateProject
		End Get
		Set
			If (Me._ProFileCreateProject.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._ProFileCreateProject = value
				Me.SendPropertyChanged("ProFileCreateProject")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LacerteYear", DbType:="int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property LacerteYear() As System.Nullable(Of Integer)
		Get
			Return Me._LacerteYear
		End Get
		Set
			If (Me._LacerteYear.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._LacerteYear = value
				Me.SendPropertyChanged("LacerteYear")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SyncToLacerte", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property SyncToLacerte() As System.Nullable(Of Boolean)
		Get
			Return Me._SyncToLacerte
		End Get
		Set
			If (Me._SyncToLacerte.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._SyncToLacerte = value
				Me.SendPropertyChanged("SyncToLacerte")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LacerteContactTypes", DbType:="nvarchar(100)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property LacerteContactTypes() As String
		Get
			Return Me._LacerteContactTypes
		End Get
		Set
			If (String.Equals(Me._LacerteContactTypes, value) = false) Then
				Me.SendPropertyChanging
				Me._LacerteContactTypes = value
				Me.SendPropertyChanged("LacerteContactTypes")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LacerteSilentUpdate", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property LacerteSilentUpdate() As System.Nullable(Of Boolean)
		Get
			Return Me._LacerteSilentUpdate
		End Get
		Set
			If (Me._LacerteSilentUpdate.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._LacerteSilentUpdate = value
				Me.SendPropertyChanged("LacerteSilentUpdate")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LacerteUpdateLocked", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property LacerteUpdateLocked() As System.Nullable(Of Boolean)
		Get
			Return Me._LacerteUpdateLocked
		End Get
		Set
			If (Me._LacerteUpdateLocked.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._LacerteUpdateLocked = value
				Me.SendPropertyChanged("LacerteUpdateLocked")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProFileDefaultDirectoryT2", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property ProFileDefaultDirectoryT2() As String
		Get
			Return Me._ProFileDefaultDirectoryT2
		End Get
		Set
			If (String.Equals(Me._ProFileDefaultDirectoryT2, value) = false) Then
				Me.SendPropertyChanging
				Me._ProFileDefaultDirectoryT2 = value
				Me.SendPropertyChanged("ProFileDefaultDirectoryT2")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProFileDefaultDirectoryT3", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property ProFileDefaultDirectoryT3() As String
		Get
			Return Me._ProFileDefaultDirectoryT3
		End Get
		Set
			If (String.Equals(Me._ProFileDefaultDirectoryT3, value) = false) Then
				Me.SendPropertyChanging
				Me._ProFileDefaultDirectoryT3 = value
				Me.SendPropertyChanged("ProFileDefaultDirectoryT3")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProFileDefaultDirectoryOther", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property ProFileDefaultDirectoryOther() As String
		Get
			Return Me._ProFileDefaultDirectoryOther
		End Get
		Set
			If (String.Equals(Me._ProFileDefaultDirectoryOther, value) = false) Then
				Me.SendPropertyChanging
				Me._ProFileDefaultDirectoryOther = value
				Me.SendPropertyChanged("ProFileDefaultDirectoryOther")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LacerteExecutablePath", DbType:="nvarchar(Max)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property LacerteExecutablePath() As String
		Get
			Return Me._LacerteExecutablePath
		End Get
		Set
			If (String.Equals(Me._LacerteExecutablePath, value) = false) Then
				Me.SendPropertyChanging
				Me._LacerteExecutablePath = value
				Me.SendPropertyChanged("LacerteExecutablePath")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QuickBooksSilentUpdate", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property QuickBooksSilentUpdate() As System.Nullable(Of Boolean)
		Get
			Return Me._QuickBooksSilentUpdate
		End Get
		Set
			If (Me._QuickBooksSilentUpdate.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._QuickBooksSilentUpdate = value
				Me.SendPropertyChanged("QuickBooksSilentUpdate")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QuickBooksSilentUpdateContacts", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property QuickBooksSilentUpdateContacts() As System.Nullable(Of Boolean)
		Get
			Return Me._QuickBooksSilentUpdateContacts
		End Get
		Set
			If (Me._QuickBooksSilentUpdateContacts.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._QuickBooksSilentUpdateContacts = value
				Me.SendPropertyChanged("QuickBooksSilentUpdateContacts")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QuickBooksSilentUpdateInvoices", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property QuickBooksSilentUpdateInvoices() As System.Nullable(Of Boolean)
		Get
			Return Me._QuickBooksSilentUpdateInvoices
		End Get
		Set
			If (Me._QuickBooksSilentUpdateInvoices.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._QuickBooksSilentUpdateInvoices = value
				Me.SendPropertyChanged("QuickBooksSilentUpdateInvoices")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QuickBooksSilentUpdateTimeCards", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property QuickBooksSilentUpdateTimeCards() As System.Nullable(Of Boolean)
		Get
			Return Me._QuickBooksSilentUpdateTimeCards
		End Get
		Set
			If (Me._QuickBooksSilentUpdateTimeCards.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._QuickBooksSilentUpdateTimeCards = value
				Me.SendPropertyChanged("QuickBooksSilentUpdateTimeCards")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QuickBooksSilentUpdatePayments", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property QuickBooksSilentUpdatePayments() As System.Nullable(Of Boolean)
		Get
			Return Me._QuickBooksSilentUpdatePayments
		End Get
		Set
			If (Me._QuickBooksSilentUpdatePayments.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._QuickBooksSilentUpdatePayments = value
				Me.SendPropertyChanged("QuickBooksSilentUpdatePayments")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QuickBooksSilentUpdateStaff", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property QuickBooksSilentUpdateStaff() As System.Nullable(Of Boolean)
		Get
			Return Me._QuickBooksSilentUpdateStaff
		End Get
		Set
			If (Me._QuickBooksSilentUpdateStaff.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._QuickBooksSilentUpdateStaff = value
				Me.SendPropertyChanged("QuickBooksSilentUpdateStaff")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QuickBooksSilentUpdateGL", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property QuickBooksSilentUpdateGL() As System.Nullable(Of Boolean)
		Get
			Return Me._QuickBooksSilentUpdateGL
		End Get
		Set
			If (Me._QuickBooksSilentUpdateGL.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._QuickBooksSilentUpdateGL = value
				Me.SendPropertyChanged("QuickBooksSilentUpdateGL")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QuickBooksSilentUpdateContactTypes", DbType:="NVarChar(255)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property QuickBooksSilentUpdateContactTypes() As String
		Get
			Return Me._QuickBooksSilentUpdateContactTypes
		End Get
		Set
			If (String.Equals(Me._QuickBooksSilentUpdateContactTypes, value) = false) Then
				Me.SendPropertyChanging
				Me._QuickBooksSilentUpdateContactTypes = value
				Me.SendPropertyChanged("QuickBooksSilentUpdateContactTypes")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QuickBooksSilentUpdateEntityTypes", DbType:="NVarChar(255)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property QuickBooksSilentUpdateEntityTypes() As String
		Get
			Return Me._QuickBooksSilentUpdateEntityTypes
		End Get
		Set
			If (String.Equals(Me._QuickBooksSilentUpdateEntityTypes, value) = false) Then
				Me.SendPropertyChanging
				Me._QuickBooksSilentUpdateEntityTypes = value
				Me.SendPropertyChanged("QuickBooksSilentUpdateEntityTypes")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QuickBooksPromptUpdateContacts", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property QuickBooksPromptUpdateContacts() As System.Nullable(Of Boolean)
		Get
			Return Me._QuickBooksPromptUpdateContacts
		End Get
		Set
			If (Me._QuickBooksPromptUpdateContacts.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._QuickBooksPromptUpdateContacts = value
				Me.SendPropertyChanged("QuickBooksPromptUpdateContacts")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LacerteSyncUseTitleCase", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property LacerteSyncUseTitleCase() As System.Nullable(Of Boolean)
		Get
			Return Me._LacerteSyncUseTitleCase
		End Get
		Set
			If (Me._LacerteSyncUseTitleCase.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._LacerteSyncUseTitleCase = value
				Me.SendPropertyChanged("LacerteSyncUseTitleCase")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LacerteSyncImportChildren", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property LacerteSyncImportChildren() As System.Nullable(Of Boolean)
		Get
			Return Me._LacerteSyncImportChildren
		End Get
		Set
			If (Me._LacerteSyncImportChildren.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._LacerteSyncImportChildren = value
				Me.SendPropertyChanged("LacerteSyncImportChildren")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_MakeNotesPermanent", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property MakeNotesPermanent() As System.Nullable(Of Boolean)
		Get
			Return Me._MakeNotesPermanent
		End Get
		Set
			If (Me._MakeNotesPermanent.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._MakeNotesPermanent = value
				Me.SendPropertyChanged("MakeNotesPermanent")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IncludeInFormLettersMain", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property IncludeInFormLettersMain() As System.Nullable(Of Boolean)
		Get
			Return Me._IncludeInFormLettersMain
		End Get
		Set
			If (Me._IncludeInFormLettersMain.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._IncludeInFormLettersMain = value
				Me.SendPropertyChanged("IncludeInFormLettersMain")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IncludeInFormLettersAlt", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property IncludeInFormLettersAlt() As System.Nullable(Of Boolean)
		Get
			Return Me._IncludeInFormLettersAlt
		End Get
		Set
			If (Me._IncludeInFormLettersAlt.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._IncludeInFormLettersAlt = value
				Me.SendPropertyChanged("IncludeInFormLettersAlt")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CreateProjectOnLacerteClientCreation", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property CreateProjectOnLacerteClientCreation() As System.Nullable(Of Boolean)
		Get
			Return Me._CreateProjectOnLacerteClientCreation
		End Get
		Set
			If (Me._CreateProjectOnLacerteClientCreation.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._CreateProjectOnLacerteClientCreation = value
				Me.SendPropertyChanged("CreateProjectOnLacerteClientCreation")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AllowNoteToTC", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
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
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LacerteSyncSSNFEIN", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property LacerteSyncSSNFEIN() As System.Nullable(Of Boolean)
		Get
			Return Me._LacerteSyncSSNFEIN
		End Get
		Set
			If (Me._LacerteSyncSSNFEIN.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._LacerteSyncSSNFEIN = value
				Me.SendPropertyChanged("LacerteSyncSSNFEIN")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LacerteSyncPasswordProtected", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property LacerteSyncPasswordProtected() As System.Nullable(Of Boolean)
		Get
			Return Me._LacerteSyncPasswordProtected
		End Get
		Set
			If (Me._LacerteSyncPasswordProtected.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._LacerteSyncPasswordProtected = value
				Me.SendPropertyChanged("LacerteSyncPasswordProtected")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LetterheadCustomHeight", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property LetterheadCustomHeight() As System.Nullable(Of Integer)
		Get
			Return Me._LetterheadCustomHeight
		End Get
		Set
			If (Me._LetterheadCustomHeight.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._LetterheadCustomHeight = value
				Me.SendPropertyChanged("LetterheadCustomHeight")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LetterheadCustomWidth", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property LetterheadCustomWidth() As System.Nullable(Of Integer)
		Get
			Return Me._LetterheadCustomWidth
		End Get
		Set
			If (Me._LetterheadCustomWidth.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._LetterheadCustomWidth = value
				Me.SendPropertyChanged("LetterheadCustomWidth")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LetterheadCustomXPosition", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property LetterheadCustomXPosition() As System.Nullable(Of Integer)
		Get
			Return Me._LetterheadCustomXPosition
		End Get
		Set
			If (Me._LetterheadCustomXPosition.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._LetterheadCustomXPosition = value
				Me.SendPropertyChanged("LetterheadCustomXPosition")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LetterheadCustomYPosition", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property LetterheadCustomYPosition() As System.Nullable(Of Integer)
		Get
			Return Me._LetterheadCustomYPosition
		End Get
		Set
			If (Me._LetterheadCustomYPosition.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._LetterheadCustomYPosition = value
				Me.SendPropertyChanged("LetterheadCustomYPosition")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LetterheadUseCustomPosition", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property LetterheadUseCustomPosition() As System.Nullable(Of Boolean)
		Get
			Return Me._LetterheadUseCustomPosition
		End Get
		Set
			If (Me._LetterheadUseCustomPosition.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._LetterheadUseCustomPosition = value
				Me.SendPropertyChanged("LetterheadUseCustomPosition")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AddToPermanentNote", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property AddToPermanentNote() As System.Nullable(Of Boolean)
		Get
			Return Me._AddToPermanentNote
		End Get
		Set
			If (Me._AddToPermanentNote.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._AddToPermanentNote = value
				Me.SendPropertyChanged("AddToPermanentNote")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QuickBooksSettings", DbType:="XML", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property QuickBooksSettings() As System.Xml.Linq.XElement
		Get
			Return Me._QuickBooksSettings
		End Get
		Set
			If (Object.Equals(Me._QuickBooksSettings, value) = false) Then
				Me.SendPropertyChanging
				Me._QuickBooksSettings = value
				Me.SendPropertyChanged("QuickBooksSettings")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_InvoiceFooterSize", DbType:="int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property InvoiceFooterSize() As System.Nullable(Of Integer)
		Get
			Return Me._InvoiceFooterSize
		End Get
		Set
			If (Me._InvoiceFooterSize.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._InvoiceFooterSize = value
				Me.SendPropertyChanged("InvoiceFooterSize")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SelectedInvoiceNumberRangeID", DbType:="int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property SelectedInvoiceNumberRangeID() As System.Nullable(Of Integer)
		Get
			Return Me._SelectedInvoiceNumberRangeID
		End Get
		Set
			If (Me._SelectedInvoiceNumberRangeID.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._SelectedInvoiceNumberRangeID = value
				Me.SendPropertyChanged("SelectedInvoiceNumberRangeID")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldNote2DocumentCategory", DbType:="int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldNote2DocumentCategory() As System.Nullable(Of Integer)
		Get
			Return Me._fldNote2DocumentCategory
		End Get
		Set
			If (Me._fldNote2DocumentCategory.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldNote2DocumentCategory = value
				Me.SendPropertyChanged("fldNote2DocumentCategory")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldToDo2DocumentCategory", DbType:="int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldToDo2DocumentCategory() As System.Nullable(Of Integer)
		Get
			Return Me._fldToDo2DocumentCategory
		End Get
		Set
			If (Me._fldToDo2DocumentCategory.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldToDo2DocumentCategory = value
				Me.SendPropertyChanged("fldToDo2DocumentCategory")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCall2DocumentCategory", DbType:="int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldCall2DocumentCategory() As System.Nullable(Of Integer)
		Get
			Return Me._fldCall2DocumentCategory
		End Get
		Set
			If (Me._fldCall2DocumentCategory.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldCall2DocumentCategory = value
				Me.SendPropertyChanged("fldCall2DocumentCategory")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAppt2DocumentCategory", DbType:="int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldAppt2DocumentCategory() As System.Nullable(Of Integer)
		Get
			Return Me._fldAppt2DocumentCategory
		End Get
		Set
			If (Me._fldAppt2DocumentCategory.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldAppt2DocumentCategory = value
				Me.SendPropertyChanged("fldAppt2DocumentCategory")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PortalScheduleRequestDefaultEventTypeID", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property PortalScheduleRequestDefaultEventTypeID() As System.Nullable(Of Integer)
		Get
			Return Me._PortalScheduleRequestDefaultEventTypeID
		End Get
		Set
			If (Me._PortalScheduleRequestDefaultEventTypeID.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._PortalScheduleRequestDefaultEventTypeID = value
				Me.SendPropertyChanged("PortalScheduleRequestDefaultEventTypeID")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PortalApiKey", DbType:="NvarChar(100)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property PortalApiKey() As String
		Get
			Return Me._PortalApiKey
		End Get
		Set
			If (String.Equals(Me._PortalApiKey, value) = false) Then
				Me.SendPropertyChanging
				Me._PortalApiKey = value
				Me.SendPropertyChanged("PortalApiKey")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PortalEmailsFrom", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property PortalEmailsFrom() As String
		Get
			Return Me._PortalEmailsFrom
		End Get
		Set
			If (String.Equals(Me._PortalEmailsFrom, value) = false) Then
				Me.SendPropertyChanging
				Me._PortalEmailsFrom = value
				Me.SendPropertyChanged("PortalEmailsFrom")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PortalEmailsFromDisplay", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property PortalEmailsFromDisplay() As String
		Get
			Return Me._PortalEmailsFromDisplay
		End Get
		Set
			If (String.Equals(Me._PortalEmailsFromDisplay, value) = false) Then
				Me.SendPropertyChanging
				Me._PortalEmailsFromDisplay = value
				Me.SendPropertyChanged("PortalEmailsFromDisplay")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ModifiedDate", DbType:="datetime", UpdateCheck:=UpdateCheck.Never)>  _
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
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPortalDocManagementProject", DbType:="int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldPortalDocManagementProject() As System.Nullable(Of Integer)
		Get
			Return Me._fldPortalDocManagementProject
		End Get
		Set
			If (Me._fldPortalDocManagementProject.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldPortalDocManagementProject = value
				Me.SendPropertyChanged("fldPortalDocManagementProject")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPortalDocManagementYear", DbType:="int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldPortalDocManagementYear() As System.Nullable(Of Integer)
		Get
			Return Me._fldPortalDocManagementYear
		End Get
		Set
			If (Me._fldPortalDocManagementYear.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldPortalDocManagementYear = value
				Me.SendPropertyChanged("fldPortalDocManagementYear")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPortalDocManagementCategory", DbType:="int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldPortalDocManagementCategory() As System.Nullable(Of Integer)
		Get
			Return Me._fldPortalDocManagementCategory
		End Get
		Set
			If (Me._fldPortalDocManagementCategory.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldPortalDocManagementCategory = value
				Me.SendPropertyChanged("fldPortalDocManagementCategory")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldUseHTMLEmails", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldUseHTMLEmails() As System.Nullable(Of Boolean)
		Get
			Return Me._fldUseHTMLEmails
		End Get
		Set
			If (Me._fldUseHTMLEmails.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldUseHTMLEmails = value
				Me.SendPropertyChanged("fldUseHTMLEmails")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCityStateZipFlag", DbType:="int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldCityStateZipFlag() As System.Nullable(Of Integer)
		Get
			Return Me._fldCityStateZipFlag
		End Get
		Set
			If (Me._fldCityStateZipFlag.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldCityStateZipFlag = value
				Me.SendPropertyChanged("fldCityStateZipFlag")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SyncUpperCaseToLacerte", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property SyncTitleCaseToLacerte() As System.Nullable(Of Boolean)
		Get
			Return Me._SyncUpperCaseToLacerte
		End Get
		Set
			If (Me._SyncUpperCaseToLacerte.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._SyncUpperCaseToLacerte = value
				Me.SendPropertyChanged("SyncTitleCaseToLacerte")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProfileExcludeInvoices", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property ProfileIncludeInvoices() As System.Nullable(Of Boolean)
		Get
			Return Me._ProfileExcludeInvoices
		End Get
		Set
			If (Me._ProfileExcludeInvoices.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._ProfileExcludeInvoices = value
				Me.SendPropertyChanged("ProfileIncludeInvoices")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCYTELORServerName", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldCYTELORServerName() As String
		Get
			Return Me._fldCYTELORServerName
		End Get
		Set
			If (String.Equals(Me._fldCYTELORServerName, value) = false) Then
				Me.SendPropertyChanging
				Me._fldCYTELORServerName = value
				Me.SendPropertyChanged("fldCYTELORServerName")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCYTELORServerIP", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldCYTELORServerIP() As String
		Get
			Return Me._fldCYTELORServerIP
		End Get
		Set
			If (String.Equals(Me._fldCYTELORServerIP, value) = false) Then
				Me.SendPropertyChanging
				Me._fldCYTELORServerIP = value
				Me.SendPropertyChanged("fldCYTELORServerIP")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DisablePrintAsOnLacerteSync", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property DisablePrintAsOnLacerteSync() As System.Nullable(Of Boolean)
		Get
			Return Me._DisablePrintAsOnLacerteSync
		End Get
		Set
			If (Me._DisablePrintAsOnLacerteSync.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._DisablePrintAsOnLacerteSync = value
				Me.SendPropertyChanged("DisablePrintAsOnLacerteSync")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PrintProgressBillTitle", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property PrintProgressBillTitle() As System.Nullable(Of Boolean)
		Get
			Return Me._PrintProgressBillTitle
		End Get
		Set
			If (Me._PrintProgressBillTitle.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._PrintProgressBillTitle = value
				Me.SendPropertyChanged("PrintProgressBillTitle")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CompanyGroupID", DbType:="int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property CompanyGroupID() As System.Nullable(Of Integer)
		Get
			Return Me._CompanyGroupID
		End Get
		Set
			If (Me._CompanyGroupID.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._CompanyGroupID = value
				Me.SendPropertyChanged("CompanyGroupID")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_eSignDocumentPath", DbType:="nvarchar(max)", CanBeNull:=false, UpdateCheck:=UpdateCheck.Never)>  _
	Public Property eSignDocumentPath() As String
		Get
			Return Me._eSignDocumentPath
		End Get
		Set
			If (String.Equals(Me._eSignDocumentPath, value) = false) Then
				Me.SendPropertyChanging
				Me._eSignDocumentPath = value
				Me.SendPropertyChanged("eSignDocumentPath")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_StatusOptionsSource", DbType:="int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property StatusOptionsSource() As System.Nullable(Of Integer)
		Get
			Return Me._StatusOptionsSource
		End Get
		Set
			If (Me._StatusOptionsSource.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._StatusOptionsSource = value
				Me.SendPropertyChanged("StatusOptionsSource")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ChargeInterestMonthly", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property ChargeInterestMonthly() As System.Nullable(Of Boolean)
		Get
			Return Me._ChargeInterestMonthly
		End Get
		Set
			If (Me._ChargeInterestMonthly.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._ChargeInterestMonthly = value
				Me.SendPropertyChanged("ChargeInterestMonthly")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_MonthlyInterestRate", DbType:="float", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property MonthlyInterestRate() As System.Nullable(Of Double)
		Get
			Return Me._MonthlyInterestRate
		End Get
		Set
			If (Me._MonthlyInterestRate.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._MonthlyInterestRate = value
				Me.SendPropertyChanged("MonthlyInterestRate")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_GracePeriod", DbType:="int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property GracePeriod() As System.Nullable(Of Integer)
		Get
			Return Me._GracePeriod
		End Get
		Set
			If (Me._GracePeriod.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._GracePeriod = value
				Me.SendPropertyChanged("GracePeriod")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IncludeStatementOnInvoice", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property IncludeStatementOnInvoice() As System.Nullable(Of Boolean)
		Get
			Return Me._IncludeStatementOnInvoice
		End Get
		Set
			If (Me._IncludeStatementOnInvoice.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._IncludeStatementOnInvoice = value
				Me.SendPropertyChanged("IncludeStatementOnInvoice")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IncludeWipReportOnInvoice", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property IncludeWipReportOnInvoice() As System.Nullable(Of Boolean)
		Get
			Return Me._IncludeWipReportOnInvoice
		End Get
		Set
			If (Me._IncludeWipReportOnInvoice.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._IncludeWipReportOnInvoice = value
				Me.SendPropertyChanged("IncludeWipReportOnInvoice")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_GracePeriodUnit", DbType:="int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property GracePeriodUnit() As System.Nullable(Of Integer)
		Get
			Return Me._GracePeriodUnit
		End Get
		Set
			If (Me._GracePeriodUnit.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._GracePeriodUnit = value
				Me.SendPropertyChanged("GracePeriodUnit")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_NewLateFeeDoNotCalcOption", DbType:="int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property NewLateFeeDoNotCalcOption() As System.Nullable(Of Integer)
		Get
			Return Me._NewLateFeeDoNotCalcOption
		End Get
		Set
			If (Me._NewLateFeeDoNotCalcOption.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._NewLateFeeDoNotCalcOption = value
				Me.SendPropertyChanged("NewLateFeeDoNotCalcOption")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_InterestPeriod", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property LateFeeInterestPeriod() As System.Nullable(Of Integer)
		Get
			Return Me._InterestPeriod
		End Get
		Set
			If (Me._InterestPeriod.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._InterestPeriod = value
				Me.SendPropertyChanged("LateFeeInterestPeriod")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_InterestPeriodUnit", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property LateFeeInterestPeriodUnit() As System.Nullable(Of Integer)
		Get
			Return Me._InterestPeriodUnit
		End Get
		Set
			If (Me._InterestPeriodUnit.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._InterestPeriodUnit = value
				Me.SendPropertyChanged("LateFeeInterestPeriodUnit")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_VoicemailDocumentCategoryID", DbType:="int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property VoicemailDocumentCategoryID() As System.Nullable(Of Integer)
		Get
			Return Me._VoicemailDocumentCategoryID
		End Get
		Set
			If (Me._VoicemailDocumentCategoryID.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._VoicemailDocumentCategoryID = value
				Me.SendPropertyChanged("VoicemailDocumentCategoryID")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_APXMerchantProfileID", DbType:="nvarchar(20)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property APXMerchantProfileID() As String
		Get
			Return Me._APXMerchantProfileID
		End Get
		Set
			If (String.Equals(Me._APXMerchantProfileID, value) = false) Then
				Me.SendPropertyChanging
				Me._APXMerchantProfileID = value
				Me.SendPropertyChanged("APXMerchantProfileID")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_APXMerchantID", DbType:="nvarchar(20)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property APXMerchantID() As String
		Get
			Return Me._APXMerchantID
		End Get
		Set
			If (String.Equals(Me._APXMerchantID, value) = false) Then
				Me.SendPropertyChanging
				Me._APXMerchantID = value
				Me.SendPropertyChanged("APXMerchantID")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_APXRegCheckDate", DbType:="DateTime", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property APXRegCheckDate() As System.Nullable(Of Date)
		Get
			Return Me._APXRegCheckDate
		End Get
		Set
			If (Me._APXRegCheckDate.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._APXRegCheckDate = value
				Me.SendPropertyChanged("APXRegCheckDate")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_APXTrustMerchantProfileID", DbType:="nvarchar(20)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property APXTrustMerchantProfileID() As String
		Get
			Return Me._APXTrustMerchantProfileID
		End Get
		Set
			If (String.Equals(Me._APXTrustMerchantProfileID, value) = false) Then
				Me.SendPropertyChanging
				Me._APXTrustMerchantProfileID = value
				Me.SendPropertyChanged("APXTrustMerchantProfileID")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_APXTrustMerchantID", DbType:="nvarchar(20)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property APXTrustMerchantID() As String
		Get
			Return Me._APXTrustMerchantID
		End Get
		Set
			If (String.Equals(Me._APXTrustMerchantID, value) = false) Then
				Me.SendPropertyChanging
				Me._APXTrustMerchantID = value
				Me.SendPropertyChanged("APXTrustMerchantID")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_APXEnabled", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property APXEnabled() As System.Nullable(Of Boolean)
		Get
			Return Me._APXEnabled
		End Get
		Set
			If (Me._APXEnabled.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._APXEnabled = value
				Me.SendPropertyChanged("APXEnabled")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AddNotePaymentSent", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property AddNotePaymentSent() As System.Nullable(Of Boolean)
		Get
			Return Me._AddNotePaymentSent
		End Get
		Set
			If (Me._AddNotePaymentSent.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._AddNotePaymentSent = value
				Me.SendPropertyChanged("AddNotePaymentSent")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldExchangeTokenCache", DbType:="varbinary(max)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property ExchangeTokenCache() As Byte()
		Get
			Return Me._fldExchangeTokenCache
		End Get
		Set
			If (Object.Equals(Me._fldExchangeTokenCache, value) = false) Then
				Me.SendPropertyChanging
				Me._fldExchangeTokenCache = value
				Me.SendPropertyChanged("ExchangeTokenCache")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_APXPortalEnabled", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property APXPortalEnabled() As System.Nullable(Of Boolean)
		Get
			Return Me._APXPortalEnabled
		End Get
		Set
			If (Me._APXPortalEnabled.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._APXPortalEnabled = value
				Me.SendPropertyChanged("APXPortalEnabled")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_APXExpiryDays", DbType:="smallint", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property APXExpiryDays() As System.Nullable(Of Short)
		Get
			Return Me._APXExpiryDays
		End Get
		Set
			If (Me._APXExpiryDays.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._APXExpiryDays = value
				Me.SendPropertyChanged("APXExpiryDays")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_APXMfaOptions", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property APXMfaOptions() As String
		Get
			Return Me._APXMfaOptions
		End Get
		Set
			If (String.Equals(Me._APXMfaOptions, value) = false) Then
				Me.SendPropertyChanging
				Me._APXMfaOptions = value
				Me.SendPropertyChanged("APXMfaOptions")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_APXMfaRequired", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property APXMfaRequired() As System.Nullable(Of Boolean)
		Get
			Return Me._APXMfaRequired
		End Get
		Set
			If (Me._APXMfaRequired.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._APXMfaRequired = value
				Me.SendPropertyChanged("APXMfaRequired")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_APXEmployeeIDNotification", DbType:="int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property APXEmployeeIDNotification() As System.Nullable(Of Integer)
		Get
			Return Me._APXEmployeeIDNotification
		End Get
		Set
			If (Me._APXEmployeeIDNotification.Equals(value) = false) Then
				If Me._tblEmployee.HasLoadedOrAssignedValue Then
					Throw New ForeignKeyReferenceAlreadyHasValueException()
				End If
				Me.SendPropertyChanging
				Me._APXEmployeeIDNotification = value
				Me.SendPropertyChanged("APXEmployeeIDNotification")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QBOAccessToken", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property QBOAccessToken() As String
		Get
			Return Me._QBOAccessToken
		End Get
		Set
			If (String.Equals(Me._QBOAccessToken, value) = false) Then
				Me.SendPropertyChanging
				Me._QBOAccessToken = value
				Me.SendPropertyChanged("QBOAccessToken")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QBOAccessTokenCreationDateTime", DbType:="Datetime", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property QBOAccessTokenCreationDateTime() As System.Nullable(Of Date)
		Get
			Return Me._QBOAccessTokenCreationDateTime
		End Get
		Set
			If (Me._QBOAccessTokenCreationDateTime.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._QBOAccessTokenCreationDateTime = value
				Me.SendPropertyChanged("QBOAccessTokenCreationDateTime")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QBOCompanyId", DbType:="nvarchar", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property QBOCompanyId() As String
		Get
			Return Me._QBOCompanyId
		End Get
		Set
			If (String.Equals(Me._QBOCompanyId, value) = false) Then
				Me.SendPropertyChanging
				Me._QBOCompanyId = value
				Me.SendPropertyChanged("QBOCompanyId")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QBOAccessTokenSecret", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property QBOAccessTokenSecret() As String
		Get
			Return Me._QBOAccessTokenSecret
		End Get
		Set
			If (String.Equals(Me._QBOAccessTokenSecret, value) = false) Then
				Me.SendPropertyChanging
				Me._QBOAccessTokenSecret = value
				Me.SendPropertyChanged("QBOAccessTokenSecret")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QBOAccountSettings", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property QBOAccountSettings() As String
		Get
			Return Me._QBOAccountSettings
		End Get
		Set
			If (String.Equals(Me._QBOAccountSettings, value) = false) Then
				Me.SendPropertyChanging
				Me._QBOAccountSettings = value
				Me.SendPropertyChanged("QBOAccountSettings")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QBORefreshToken", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property QBORefreshToken() As String
		Get
			Return Me._QBORefreshToken
		End Get
		Set
			If (String.Equals(Me._QBORefreshToken, value) = false) Then
				Me.SendPropertyChanging
				Me._QBORefreshToken = value
				Me.SendPropertyChanged("QBORefreshToken")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QuickBooksDesktopSelected", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property QuickBooksDesktopSelected() As System.Nullable(Of Boolean)
		Get
			Return Me._QuickBooksDesktopSelected
		End Get
		Set
			If (Me._QuickBooksDesktopSelected.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._QuickBooksDesktopSelected = value
				Me.SendPropertyChanged("QuickBooksDesktopSelected")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QuickBooksOnlineSilentUpdateContactTypes", DbType:="NVarChar(255)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property QuickBooksOnlineSilentUpdateContactTypes() As String
		Get
			Return Me._QuickBooksOnlineSilentUpdateContactTypes
		End Get
		Set
			If (String.Equals(Me._QuickBooksOnlineSilentUpdateContactTypes, value) = false) Then
				Me.SendPropertyChanging
				Me._QuickBooksOnlineSilentUpdateContactTypes = value
				Me.SendPropertyChanged("QuickBooksOnlineSilentUpdateContactTypes")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QuickBooksOnlineSilentUpdate", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property QuickBooksOnlineSilentUpdate() As System.Nullable(Of Boolean)
		Get
			Return Me._QuickBooksOnlineSilentUpdate
		End Get
		Set
			If (Me._QuickBooksOnlineSilentUpdate.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._QuickBooksOnlineSilentUpdate = value
				Me.SendPropertyChanged("QuickBooksOnlineSilentUpdate")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Portal2APIKey", DbType:="nvarchar(max)", CanBeNull:=false, UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Portal2APIKey() As String
		Get
			Return Me._Portal2APIKey
		End Get
		Set
			If (String.Equals(Me._Portal2APIKey, value) = false) Then
				Me.SendPropertyChanging
				Me._Portal2APIKey = value
				Me.SendPropertyChanged("Portal2APIKey")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Portal2Enabled", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Portal2Enabled() As System.Nullable(Of Boolean)
		Get
			Return Me._Portal2Enabled
		End Get
		Set
			If (Me._Portal2Enabled.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._Portal2Enabled = value
				Me.SendPropertyChanged("Portal2Enabled")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_APXURL", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property APXURL() As String
		Get
			Return Me._APXURL
		End Get
		Set
			If (String.Equals(Me._APXURL, value) = false) Then
				Me.SendPropertyChanging
				Me._APXURL = value
				Me.SendPropertyChanged("APXURL")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QBOCanadaEdition", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property QBOCanadaEdition() As System.Nullable(Of Boolean)
		Get
			Return Me._QBOCanadaEdition
		End Get
		Set
			If (Me._QBOCanadaEdition.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._QBOCanadaEdition = value
				Me.SendPropertyChanged("QBOCanadaEdition")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Portal2AutoDownloadEnabled", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Portal2AutoDownloadEnabled() As System.Nullable(Of Boolean)
		Get
			Return Me._Portal2AutoDownloadEnabled
		End Get
		Set
			If (Me._Portal2AutoDownloadEnabled.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._Portal2AutoDownloadEnabled = value
				Me.SendPropertyChanged("Portal2AutoDownloadEnabled")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_APXPennyTest", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property APXPennyTest() As System.Nullable(Of Boolean)
		Get
			Return Me._APXPennyTest
		End Get
		Set
			If (Me._APXPennyTest.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._APXPennyTest = value
				Me.SendPropertyChanged("APXPennyTest")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_APXSurchargeClient", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property APXSurchargeClient() As System.Nullable(Of Boolean)
		Get
			Return Me._APXSurchargeClient
		End Get
		Set
			If (Me._APXSurchargeClient.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._APXSurchargeClient = value
				Me.SendPropertyChanged("APXSurchargeClient")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_APXSurchargeAlwaysAsk", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property APXSurchargeAlwaysAsk() As System.Nullable(Of Boolean)
		Get
			Return Me._APXSurchargeAlwaysAsk
		End Get
		Set
			If (Me._APXSurchargeAlwaysAsk.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._APXSurchargeAlwaysAsk = value
				Me.SendPropertyChanged("APXSurchargeAlwaysAsk")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_WIPInvoiceLockDate", DbType:="DateTime")>  _
	Public Property WIPInvoiceLockDate() As System.Nullable(Of Date)
		Get
			Return Me._WIPInvoiceLockDate
		End Get
		Set
			If (Me._WIPInvoiceLockDate.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._WIPInvoiceLockDate = value
				Me.SendPropertyChanged("WIPInvoiceLockDate")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="tblMyCompanyInfo_tblMyCompanyInfo2", Storage:="_tblMyCompanyInfo", ThisKey:="fldCompanyID", OtherKey:="fldCompanyID", IsForeignKey:=true)>  _
	Public Property tblMyCompanyInfo() As tblMyCompanyInfo
		Get
			Return Me._tblMyCompanyInfo.Entity
		End Get
		Set
			Dim previousValue As tblMyCompanyInfo = Me._tblMyCompanyInfo.Entity
			If ((Object.Equals(previousValue, value) = false)  _
						OrElse (Me._tblMyCompanyInfo.HasLoadedOrAssignedValue = false)) Then
				Me.SendPropertyChanging
				If (Not (previousValue) Is Nothing) Then
					Me._tblMyCompanyInfo.Entity = Nothing
					previousValue.tblMyCompanyInfo2s.Remove(Me)
				End If
				Me._tblMyCompanyInfo.Entity = value
				If (Not (value) Is Nothing) Then
					value.tblMyCompanyInfo2s.Add(Me)
					Me._fldCompanyID = value.fldCompanyID
				Else
					Me._fldCompanyID = CType(Nothing,Nullable(Of Integer))
				End If
				Me.SendPropertyChanged("tblMyCompanyInfo")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="tblEmployee_tblMyCompanyInfo2", Storage:="_tblEmployee", ThisKey:="APXEmployeeIDNotification", OtherKey:="fldEmployeeID", IsForeignKey:=true)>  _
	Public Property tblEmployee() As tblEmployee
		Get
			Return Me._tblEmployee.Entity
		End Get
		Set
			Dim previousValue As tblEmployee = Me._tblEmployee.Entity
			If ((Object.Equals(previousValue, value) = false)  _
						OrElse (Me._tblEmployee.HasLoadedOrAssignedValue = false)) Then
				Me.SendPropertyChanging
				If (Not (previousValue) Is Nothing) Then
					Me._tblEmployee.Entity = Nothing
					previousValue.tblMyCompanyInfo2s.Remove(Me)
				End If
				Me._tblEmployee.Entity = value
				If (Not (value) Is Nothing) Then
					value.tblMyCompanyInfo2s.Add(Me)
					Me._APXEmployeeIDNotification = value.fldEmployeeID
				Else
					Me._APXEmployeeIDNotification = CType(Nothing,Nullable(Of Integer))
				End If
				Me.SendPropertyChanged("tblEmployee")
			End If
		End Set
	End Property
	
	Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
	
	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
	
	Protected Overridable Sub SendPropertyChanging()
		RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
	End Sub
	
	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
	End Sub
End Class
