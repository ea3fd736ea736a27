Imports System.Data.OleDb
Imports PortalServiceModel
Imports PortalService.ServiceModel
Imports LinqLayer.LinqHelperFunctions
Imports LinqLayer.InactiveStatusHelper

Partial Public Class MyCompany
  Implements IDisposable


  'MyCompanyInfo2 is simply a class consisting of additional properties
  'not found in the original MyCompanyInfo class. This is so that the
  'code that is already out there does not break when all of these
  'properties get consolidated most likely once the view is completed

  Partial Public Class MyCompanyInfo2
    Implements IDisposable


    ''' <summary>
    ''' Exposes extra company settings, held on one backing row object (reached both as
    ''' _MyCompanyInfo2Table and MyCompanyInfo2Table), as typed properties. Most getters pass the
    ''' raw column to nz along with a fallback, so callers see 0, False, an empty string, Nothing or
    ''' a named default instead of a missing value; most setters write straight back to the row.
    ''' Only some setters compare against the current value first, and only some raise HasChanged or
    ''' PriorityChanged, so code that relies on those flags notices only those settings. A few
    ''' getters compute their result elsewhere: AutoFillStatusEnd copies AutoFillStatusBegin into
    ''' the row, the letterhead size comes from GetLetterheadDimensions, QBPayrollAccount lives in
    ''' MyCompany.Cache keyed by CompanyID, and NewLateFeeDoNotCalcOption is derived from
    ''' tblMyCompanyInfo.
    ''' </summary>
    Public Property ConfirmationCallAppointmentTypes() As String
      Get
        Return nz(_MyCompanyInfo2Table.fldConfirmationCallAppointmentTypes, "")
      End Get
      Set(ByVal value As String)
        _MyCompanyInfo2Table.fldConfirmationCallAppointmentTypes = value
      End Set
    End Property


    ''' <summary>
    ''' SchedulePopupValue and SchedulePopupUnit are two separate integer columns, each with a
    ''' fallback of 0, so a row with neither stored reads as 0 and 0; nothing here checks that they
    ''' are set together.
    ''' </summary>
    Public Property SchedulePopupValue() As Integer
      Get
        Return nz(_MyCompanyInfo2Table.fldSchedulePopupValue, 0)
      End Get
      Set(ByVal value As Integer)
        _MyCompanyInfo2Table.fldSchedulePopupValue = value
      End Set
    End Property

    Public Property SchedulePopupUnit() As Integer
      Get
        Return nz(_MyCompanyInfo2Table.fldSchedulePopupUnit, 0)
      End Get
      Set(ByVal value As Integer)
        _MyCompanyInfo2Table.fldSchedulePopupUnit = value
      End Set
    End Property


    ''' <summary>
    ''' The string is returned exactly as stored, or as an empty string when unset; any list format
    ''' inside it is left to callers, as with ConfirmationCallAppointmentTypes and
    ''' ScheduleExcludedContactIDs.
    ''' </summary>
    Public Property EmailReminderScheduleTypes As String
      Get
        Return nz(_MyCompanyInfo2Table.fldEmailReminderScheduleTypes, "")
      End Get
      Set(value As String)
        _MyCompanyInfo2Table.fldEmailReminderScheduleTypes = value
      End Set
    End Property

    ''' <summary>
    ''' The yellow and red alert values here and for reminder delivery below are four independent
    ''' columns, each with a fallback of 0; nothing in this class enforces any ordering between a
    ''' yellow and a red value.
    ''' </summary>
    Public Property ActivityListDeliveryYellowAlert As Integer
      Get
        Return nz(_MyCompanyInfo2Table.fldActivityListDeliveryYellowAlert, 0)
      End Get
      Set(value As Integer)
        _MyCompanyInfo2Table.fldActivityListDeliveryYellowAlert = value
      End Set
    End Property

    Public Property ActivityListDeliveryRedAlert As Integer
      Get
        Return nz(_MyCompanyInfo2Table.fldActivityListDeliveryRedAlert, 0)
      End Get
      Set(value As Integer)
        _MyCompanyInfo2Table.fldActivityListDeliveryRedAlert = value
      End Set
    End Property


    Public Property ReminderDeliveryYellowAlert As Integer
      Get
        Return nz(_MyCompanyInfo2Table.fldReminderDeliveryYellowAlert, 0)
      End Get
      Set(value As Integer)
        _MyCompanyInfo2Table.fldReminderDeliveryYellowAlert = value
      End Set
    End Property


    Public Property ReminderDeliveryRedAlert As Integer
      Get
        Return nz(_MyCompanyInfo2Table.fldReminderDeliveryRedAlert, 0)
      End Get
      Set(value As Integer)
        _MyCompanyInfo2Table.fldReminderDeliveryRedAlert = value
      End Set
    End Property


    Public Property ScheduleExcludedContactIDs As String
      Get
        Return nz(_MyCompanyInfo2Table.fldScheduleExcludedContactIDs, "")
      End Get
      Set(value As String)
        _MyCompanyInfo2Table.fldScheduleExcludedContactIDs = value
      End Set
    End Property

    Public Property SchedulePostStatus As Boolean
      Get
        Return nz(_MyCompanyInfo2Table.fldSchedulePostStatus, False)
      End Get
      Set(value As Boolean)
        _MyCompanyInfo2Table.fldSchedulePostStatus = value
      End Set
    End Property

    Public Property InvoiceDefaultIncludeExpenseNotes As Boolean
      Get
        Return nz(_MyCompanyInfo2Table.fldInvoiceDefaultIncludeExpenseNotes, False)
      End Get
      Set(value As Boolean)
        _MyCompanyInfo2Table.fldInvoiceDefaultIncludeExpenseNotes = value
      End Set
    End Property

    Public Property InvoiceSuppressPaidInFullWatermark As Boolean
      Get
        Return nz(_MyCompanyInfo2Table.fldInvoiceSuppressPaidInFullWatermark, False)
      End Get
      Set(value As Boolean)
        _MyCompanyInfo2Table.fldInvoiceSuppressPaidInFullWatermark = value
      End Set
    End Property

    ''' <summary>
    ''' PortalAliasID and PortalAlias are stored independently; setting one does not update or check
    ''' the other.
    ''' </summary>
    Public Property PortalAliasID As Integer
      Get
        Return nz(_MyCompanyInfo2Table.fldPortalAliasID, 0)
      End Get
      Set(value As Integer)
        _MyCompanyInfo2Table.fldPortalAliasID = value
      End Set
    End Property

    Public Property PortalAlias As String
      Get
        Return nz(_MyCompanyInfo2Table.fldPortalAlias, "")
      End Get
      Set(value As String)
        _MyCompanyInfo2Table.fldPortalAlias = value
      End Set
    End Property

#Region "Popup"
    ''' <summary>
    ''' Each Review setting pairs an on/off flag with separate Unit and Value integers, following
    ''' the same layout as the SchedulePopup pair, with fallbacks of False and 0.
    ''' </summary>
    Public Property ReviewActivityListOn As Boolean
      Get
        Return nz(_MyCompanyInfo2Table.fldReviewActivityListOn, False)
      End Get
      Set(value As Boolean)
        _MyCompanyInfo2Table.fldReviewActivityListOn = value
      End Set
    End Property

    Public Property ReviewActivityListUnit() As Integer
      Get
        Return nz(_MyCompanyInfo2Table.fldReviewActivityListUnit, 0)
      End Get
      Set(ByVal value As Integer)
        _MyCompanyInfo2Table.fldReviewActivityListUnit = value
      End Set
    End Property

    Public Property ReviewActivityListValue() As Integer
      Get
        Return nz(_MyCompanyInfo2Table.fldReviewActivityListValue, 0)
      End Get
      Set(ByVal value As Integer)
        _MyCompanyInfo2Table.fldReviewActivityListValue = value
      End Set
    End Property

    Public Property ReviewPopupOn As Boolean
      Get
        Return nz(_MyCompanyInfo2Table.fldReviewPopupOn, False)
      End Get
      Set(value As Boolean)
        _MyCompanyInfo2Table.fldReviewPopupOn = value
      End Set
    End Property

    Public Property ReviewPopupUnit() As Integer
      Get
        Return nz(_MyCompanyInfo2Table.fldReviewPopupUnit, 0)
      End Get
      Set(ByVal value As Integer)
        _MyCompanyInfo2Table.fldReviewPopupUnit = value
      End Set
    End Property

    Public Property ReviewPopupValue() As Integer
      Get
        Return nz(_MyCompanyInfo2Table.fldReviewPopupValue, 0)
      End Get
      Set(ByVal value As Integer)
        _MyCompanyInfo2Table.fldReviewPopupValue = value
      End Set
    End Property
#End Region

    Public Property AllowReviewToTC As Boolean
      Get
        Return nz(_MyCompanyInfo2Table.fldAllowReviewToTC, False)
      End Get
      Set(value As Boolean)
        _MyCompanyInfo2Table.fldAllowReviewToTC = value
      End Set
    End Property

    ''' <summary>
    ''' The two auto-create flags are independent columns; both may be True at once, and nothing
    ''' here keeps them consistent.
    ''' </summary>
    Public Property AutoCreateProjectStatusOnReceived As Boolean
      Get
        Return nz(_MyCompanyInfo2Table.fldAutoCreateProjectStatusOnReceived, False)
      End Get
      Set(value As Boolean)
        _MyCompanyInfo2Table.fldAutoCreateProjectStatusOnReceived = value
      End Set
    End Property

    Public Property AutoCreateProjectReceivedOnStatus As Boolean
      Get
        Return nz(_MyCompanyInfo2Table.fldAutoCreateProjectReceivedOnStatus, False)
      End Get
      Set(value As Boolean)
        _MyCompanyInfo2Table.fldAutoCreateProjectReceivedOnStatus = value
      End Set
    End Property

    Public Property CopyBudgetInfo As Boolean
      Get
        Return nz(_MyCompanyInfo2Table.fldCopyBudgetInfo, False)
      End Get
      Set(value As Boolean)
        _MyCompanyInfo2Table.fldCopyBudgetInfo = value
      End Set
    End Property

    Public Property AutoFillStatusBegin As Boolean
      Get
        Return nz(_MyCompanyInfo2Table.fldAutoFillStatusBegin, False)
      End Get
      Set(value As Boolean)
        _MyCompanyInfo2Table.fldAutoFillStatusBegin = value
      End Set
    End Property

    Public Property AutoFillStatusEnd As Boolean
      Get
        ' Reading has a side effect: when the row has no AutoFillStatusEnd, AutoFillStatusBegin's
        ' current value is written into the row. The first read therefore fixes the value; for
        ' example Begin True and End unset makes End True, and End stays True after Begin is later
        ' set to False.
        If Not _MyCompanyInfo2Table.AutoFillStatusEnd.HasValue Then
          _MyCompanyInfo2Table.AutoFillStatusEnd = AutoFillStatusBegin
        End If
        Return nz(_MyCompanyInfo2Table.AutoFillStatusEnd, False)
      End Get
      Set(value As Boolean)
        _MyCompanyInfo2Table.AutoFillStatusEnd = value
      End Set
    End Property

    Public Property DelinquencyDays As Integer
      Get
        Return nz(_MyCompanyInfo2Table.fldDelinquencyDays, 0)
      End Get
      Set(value As Integer)
        _MyCompanyInfo2Table.fldDelinquencyDays = value
      End Set
    End Property

    Public Property DelinquencyDollars As Decimal
      Get
        ' The fallback is written as 0D so it matches the Decimal return type.
        Return nz(_MyCompanyInfo2Table.fldDelinquencyDollars, 0D)
      End Get
      Set(value As Decimal)
        _MyCompanyInfo2Table.fldDelinquencyDollars = value
      End Set
    End Property

    Public Property QBCompanyPath As String
      Get
        Return nz(_MyCompanyInfo2Table.fldQBCompanyPath, "")
      End Get
      Set(value As String)
        ' The comparison uses the getter, which turns a null column into an empty string, so
        ' assigning "" to an unset path counts as no change: nothing is written and HasChanged
        ' keeps its current value.
        If QBCompanyPath <> value Then
          _MyCompanyInfo2Table.fldQBCompanyPath = value
          HasChanged = True
        End If
      End Set
    End Property

    Public Property QBPayrollAccount As String
      Get
        ' This value is not stored on the row. It is read from and written to MyCompany.Cache
        ' under the current CompanyID with the key "QBPayrollAccount", so no nz fallback applies
        ' and HasChanged is not raised.
        Return MyCompany.Cache(CompanyID)("QBPayrollAccount")
      End Get
      Set(value As String)
        MyCompany.Cache(CompanyID)("QBPayrollAccount") = value
      End Set
    End Property

    Public Property TemplateDirectory As String
      Get
        Return nz(_MyCompanyInfo2Table.fldTemplateDirectory, "")
      End Get
      Set(value As String)
        _MyCompanyInfo2Table.fldTemplateDirectory = value
      End Set
    End Property

    Public Property UserAutoUpdate As Boolean
      Get
        Return nz(_MyCompanyInfo2Table.fldUserAutoUpdate, False)
      End Get
      Set(value As Boolean)
        _MyCompanyInfo2Table.fldUserAutoUpdate = value
      End Set
    End Property

    Public Property FinishedQBTutorial As Boolean
      Get
        Return nz(_MyCompanyInfo2Table.fldFinishedQBTutorial, False)
      End Get
      Set(value As Boolean)
        _MyCompanyInfo2Table.fldFinishedQBTutorial = value
      End Set
    End Property


    Public Property dFID As String
      Get
        Return nz(_MyCompanyInfo2Table.dFID, "")
      End Get
      Set(value As String)
        _MyCompanyInfo2Table.dFID = value
      End Set
    End Property

    Public Property SendDropFolderPIN As Boolean
      Get
        Return nz(_MyCompanyInfo2Table.SendDropFolderPIN, False)
      End Get
      Set(value As Boolean)
        _MyCompanyInfo2Table.SendDropFolderPIN = value
      End Set
    End Property

    Public Property DropFolderNewFileEmail As String
      Get
        ' A null stored body becomes an empty string through nz and is then passed to
        ' IsEmptyString together with a built-in two-paragraph message. That message is the one
        ' supplied for a body that has never been saved or is blank.
        Return IsEmptyString(nz(_MyCompanyInfo2Table.DropFolderNewFileEmail, ""), "You have a new file on the Portal." & vbCrLf & vbCrLf & "Please visit www.filehub.example and log in to view your files.")
      End Get
      Set(value As String)
        _MyCompanyInfo2Table.DropFolderNewFileEmail = value
      End Set
    End Property

    Public Property MyDropFolderName As String
      Get
        Return nz(_MyCompanyInfo2Table.MyDropFolderName, "")
      End Get
      Set(value As String)
        _MyCompanyInfo2Table.MyDropFolderName = value
      End Set
    End Property

    Public Property DropFolderNewFileSubject As String
      Get
        ' The subject follows the same pattern as the body above, with a built-in subject line
        ' passed as IsEmptyString's second argument.
        Return IsEmptyString(nz(_MyCompanyInfo2Table.DropFolderNewFileSubject, ""), "New File on the Portal")
      End Get
      Set(value As String)
        _MyCompanyInfo2Table.DropFolderNewFileSubject = value
      End Set
    End Property


    Public Property DropFolderUsesOutlook As Boolean
      Get
        Return nz(_MyCompanyInfo2Table.DropFolderUsesOutlook, False)
      End Get
      Set(value As Boolean)
        _MyCompanyInfo2Table.DropFolderUsesOutlook = value
      End Set
    End Property

    Public Property PrepopulateDocYear As Boolean
      Get
        ' This is one of the few Boolean settings whose fallback is True, so a row with no stored
        ' value reads as enabled.
        Return nz(_MyCompanyInfo2Table.fldPrepopulateDocYear, True)
      End Get
      Set(value As Boolean)
        _MyCompanyInfo2Table.fldPrepopulateDocYear = value
      End Set
    End Property


    Public Property InvoicesConverted As Boolean
      Get
        Return nz(MyCompanyInfo2Table.InvoicesConverted, False)
      End Get
      Set(value As Boolean)
        ' The setter raises HasChanged on every assignment, even when the value is unchanged.
        MyCompanyInfo2Table.InvoicesConverted = value
        HasChanged = True
      End Set
    End Property

    Public Property DefaultProjectPriority() As Integer?
      Get
        ' The property is declared Integer?, but the getter supplies 3 as nz's fallback, so an
        ' unset column reads as 3.
        Return nz(MyCompanyInfo2Table.DefaultProjectPriority, 3)
      End Get
      Set(ByVal value As Integer?)
        ' Comparing nullable integers with <> gives Nothing when value is Nothing, and If treats
        ' that as False. Assigning Nothing therefore never reaches the row and never sets
        ' PriorityChanged.
        If value <> DefaultProjectPriority Then
          ' The current value (3 when unset) is copied into OriginalPriority only while
          ' _OriginalPriority is 0, and this happens before the row is overwritten. The recorded
          ' value is therefore the priority in effect before this assignment.
          If _OriginalPriority = 0 Then
            OriginalPriority = DefaultProjectPriority
          End If
          MyCompanyInfo2Table.DefaultProjectPriority = value
          ' This setting raises PriorityChanged rather than HasChanged, so code that watches
          ' HasChanged alone does not see priority edits.
          PriorityChanged = True
        End If

      End Set
    End Property
    Public Property OTCalculationType As Integer
      Get
        Return nz(MyCompanyInfo2Table.OTCalculationType, 0)
      End Get
      Set(ByVal value As Integer)
        ' Like InvoicesConverted, this setter raises HasChanged on every assignment, including one
        ' that repeats the stored value.
        MyCompanyInfo2Table.OTCalculationType = value
        HasChanged = True
      End Set

    End Property
    Public Property LetterheadHeight As Integer
      Get
        Dim height As Integer
        If Not MyCompanyInfo2Table.LetterheadHeight.HasValue Then
          ' With no stored height, element 0 of GetLetterheadDimensions() is used. The result is
          ' not written back, so every read of an unset height calls it again.
          height = GetLetterheadDimensions()(0)
        Else
          height = MyCompanyInfo2Table.LetterheadHeight
        End If
        Return height
      End Get
      Set(value As Integer)
        MyCompanyInfo2Table.LetterheadHeight = value
      End Set
    End Property

    Public Property LetterheadWidth As Integer
      Get
        Dim width As Integer
        If Not MyCompanyInfo2Table.LetterheadWidth.HasValue Then
          ' Width uses element 1 of the same array. An unset width likewise calls
          ' GetLetterheadDimensions on every read, and the result is not cached.
          width = GetLetterheadDimensions()(1)
        Else
          width = MyCompanyInfo2Table.LetterheadWidth
        End If
        Return width
      End Get
      Set(value As Integer)
        MyCompanyInfo2Table.LetterheadWidth = value
      End Set
    End Property

    Public Property wysiwygData() As String
      Get
        Return nz(MyCompanyInfo2Table.wysiwygData, "")
      End Get
      Set(ByVal value As String)
        ' The getter never returns Nothing, so assigning Nothing to an unset column compares ""
        ' with Nothing. String.Equals gives False in that case, so Nothing is written and
        ' HasChanged is raised.
        If Not (wysiwygData.Equals(value)) Then
          MyCompanyInfo2Table.wysiwygData = value
          HasChanged = True
        End If
      End Set
    End Property

    Public Property RollOverBudgetActuals() As Boolean?
      Get
        Return nz(MyCompanyInfo2Table.RollOverBudgetActuals, False)
      End Get
      Set(ByVal value As Boolean?)
        ' The getter returns a value wrapped in Boolean?, and Equals with a Nothing argument is
        ' False. For example, with False stored, assigning Nothing counts as a change: False is
        ' stored again through nz(value, False) and HasChanged is raised.
        If Not (RollOverBudgetActuals.Equals(value)) Then
          MyCompanyInfo2Table.RollOverBudgetActuals = nz(value, False)
          HasChanged = True
        End If
      End Set
    End Property


    Public Property AlwaysApportionTimeCards() As Boolean
      Get
        Return nz(MyCompanyInfo2Table.AlwaysApportionTimeCards, False)
      End Get
      Set(ByVal value As Boolean)
        ' The row is written when the column is still null, even if value equals the False
        ' fallback, so an unset row gains an explicit False. No change flag is raised either way.
        If Not MyCompanyInfo2Table.AlwaysApportionTimeCards.HasValue OrElse AlwaysApportionTimeCards <> value Then
          MyCompanyInfo2Table.AlwaysApportionTimeCards = value
        End If
      End Set
    End Property

    Public Property SalesTaxDescription As String
      Get
        ' Both sales-tax descriptions fall back to fixed labels, so an unset row never returns an
        ' empty description.
        Return nz(MyCompanyInfo2Table.SalesTaxDescription, "Primary Sales Tax")
      End Get
      Set(value As String)
        MyCompanyInfo2Table.SalesTaxDescription = value
      End Set
    End Property

    Public Property SalesTaxDescription2 As String
      Get
        Return nz(MyCompanyInfo2Table.SalesTaxDescription2, "Secondary Sales Tax")
      End Get
      Set(value As String)
        MyCompanyInfo2Table.SalesTaxDescription2 = value
      End Set
    End Property

    Public Property DocYearMinusOne As Boolean
      Get
        Return nz(MyCompanyInfo2Table.DocYearMinusOne, False)
      End Get
      Set(value As Boolean)
        MyCompanyInfo2Table.DocYearMinusOne = value
      End Set
    End Property

    Public Property RolloverProjectMissingInfo As Boolean
      Get
        Return nz(MyCompanyInfo2Table.RolloverProjectMissingInfo, False)
      End Get
      Set(value As Boolean)
        MyCompanyInfo2Table.RolloverProjectMissingInfo = value
      End Set
    End Property


    Public Property ProjectDueDateDaysBefore As Integer
      Get
        ' ProjectDueDateDaysBefore, CallsDaysOld and TimeNotBilledDaysOld are plain day counts
        ' with a fallback of 0 and no range checks on write.
        Return nz(MyCompanyInfo2Table.fldProjectDueDateDaysBefore, 0)
      End Get
      Set(value As Integer)
        MyCompanyInfo2Table.fldProjectDueDateDaysBefore = value
      End Set
    End Property

    Public Property CallsDaysOld As Integer
      Get
        Return nz(MyCompanyInfo2Table.fldCallsDaysOld, 0)
      End Get
      Set(value As Integer)
        MyCompanyInfo2Table.fldCallsDaysOld = value
      End Set
    End Property

    Public Property TimeNotBilledDaysOld As Integer
      Get
        Return nz(MyCompanyInfo2Table.fldTimeNotBilledDaysOld, 0)
      End Get
      Set(value As Integer)
        MyCompanyInfo2Table.fldTimeNotBilledDaysOld = value
      End Set
    End Property


    Public Property InvoiceDefaultPrintStaff As Boolean
      Get
        Return nz(_MyCompanyInfo2Table.fldInvoiceDefaultPrintStaff, False)
      End Get
      Set(value As Boolean)
        _MyCompanyInfo2Table.fldInvoiceDefaultPrintStaff = value
      End Set
    End Property


    Public Property LateFeeIntervalSwitch As Integer
      Get
        ' LateFeeIntervalSwitch falls back to 1, while LateFeeInterval below returns the raw
        ' nullable column with no fallback, so callers of the latter must handle Nothing.
        Return nz(MyCompanyInfo2Table.LateFeeIntervalSwitch, 1)
      End Get
      Set(value As Integer)
        MyCompanyInfo2Table.LateFeeIntervalSwitch = value
      End Set
    End Property

    Public Property LateFeeInterval As Integer?
      Get
        Return MyCompanyInfo2Table.LateFeeInterval
      End Get
      Set(value As Integer?)
        MyCompanyInfo2Table.LateFeeInterval = value
      End Set
    End Property


    Public Property APXMerchantProfileID As String
      Get
        ' The APX identifiers pass Nothing as the fallback, so an unset ID reads as Nothing rather
        ' than the empty string most other string settings return.
        Return nz(MyCompanyInfo2Table.APXMerchantProfileID, Nothing)
      End Get
      Set(value As String)
        MyCompanyInfo2Table.APXMerchantProfileID = value
      End Set
    End Property

    Public Property APXMerchantID As String
      Get
        Return nz(MyCompanyInfo2Table.APXMerchantID, Nothing)
      End Get
      Set(value As String)
        MyCompanyInfo2Table.APXMerchantID = value
      End Set
    End Property
    ''' <summary>
    ''' This property indicates the last time that the current registration is verified with APX.
    ''' </summary>
    ''' <returns></returns>
    Public Property APXRegCheckDate As Date
      Get
        ' An unset check date reads as NullDate, and the same fallback is used for
        ' WIPInvoiceLockDate below.
        Return nz(MyCompanyInfo2Table.APXRegCheckDate, NullDate)
      End Get
      Set(value As Date)
        MyCompanyInfo2Table.APXRegCheckDate = value
      End Set
    End Property


    Public Property APXTrustMerchantProfileID As String
      Get
        Return nz(MyCompanyInfo2Table.APXTrustMerchantProfileID, Nothing)
      End Get
      Set(value As String)
        MyCompanyInfo2Table.APXTrustMerchantProfileID = value
      End Set
    End Property

    Public Property APXTrustMerchantID As String
      Get
        Return nz(MyCompanyInfo2Table.APXTrustMerchantID, Nothing)
      End Get
      Set(value As String)
        MyCompanyInfo2Table.APXTrustMerchantID = value
      End Set
    End Property

    Public Property APXEnabled As Boolean
      Get
        Return nz(MyCompanyInfo2Table.APXEnabled, False)
      End Get
      Set(value As Boolean)
        ' OrElse stops before the nullable comparison when the column is null, so an unset row is
        ' always written, even with False. HasChanged is raised only when the row is actually
        ' written; APXPortalEnabled below follows the same rule.
        If Not MyCompanyInfo2Table.APXEnabled.HasValue OrElse value <> MyCompanyInfo2Table.APXEnabled Then
          MyCompanyInfo2Table.APXEnabled = value
          HasChanged = True
        End If
      End Set
    End Property

    Public Property APXPortalEnabled As Boolean
      Get
        Return nz(MyCompanyInfo2Table.APXPortalEnabled, False)
      End Get
      Set(value As Boolean)
        If Not MyCompanyInfo2Table.APXPortalEnabled.HasValue OrElse value <> MyCompanyInfo2Table.APXPortalEnabled Then
          MyCompanyInfo2Table.APXPortalEnabled = value
          HasChanged = True
        End If
      End Set
    End Property
    Public Property APXExpiryDays As Short
      Get
        ' The column is a Short, and an unset value reads as 0.
        Return nz(MyCompanyInfo2Table.APXExpiryDays, 0)
      End Get
      Set(value As Short)
        MyCompanyInfo2Table.APXExpiryDays = value
      End Set
    End Property

    Public Property APXMfaOptions As String
      Get
        Return nz(MyCompanyInfo2Table.APXMfaOptions, Nothing)
      End Get
      Set(value As String)
        MyCompanyInfo2Table.APXMfaOptions = value
      End Set
    End Property

    Public Property APXMfaRequired As Boolean
      Get
        Return nz(MyCompanyInfo2Table.APXMfaRequired, False)
      End Get
      Set(value As Boolean)
        MyCompanyInfo2Table.APXMfaRequired = value
      End Set
    End Property

    Public Property APXEmployeeIDNotification As Integer
      Get
        Return nz(MyCompanyInfo2Table.APXEmployeeIDNotification, 0)
      End Get
      Set(value As Integer)
        ' Zero is stored as Nothing, so 0 and unset cannot be told apart. The getter turns a null
        ' column back into 0, so 0 written and then read round-trips as 0.
        If value = 0 Then
          MyCompanyInfo2Table.APXEmployeeIDNotification = Nothing
        Else
          MyCompanyInfo2Table.APXEmployeeIDNotification = value
        End If
      End Set
    End Property

    Public Property APXURL As String
      Get
        ' When no endpoint is stored, a built-in default address is returned; this value is not
        ' written to the row.
        Return nz(MyCompanyInfo2Table.APXURL, "https://payments-api.example")
      End Get
      Set(value As String)
        MyCompanyInfo2Table.APXURL = value
      End Set
    End Property

    Public Property APXPennyTest As Boolean
      Get
        Return nz(MyCompanyInfo2Table.APXPennyTest, False)
      End Get
      Set(value As Boolean)
        MyCompanyInfo2Table.APXPennyTest = value
      End Set
    End Property

    Public Property WIPInvoiceLockDate As Date
      Get
        Return nz(MyCompanyInfo2Table.WIPInvoiceLockDate, NullDate)
      End Get
      Set(value As Date)
        MyCompanyInfo2Table.WIPInvoiceLockDate = value
      End Set
    End Property

    Public Property NewLateFeeDoNotCalcOption As Integer
      Get
        ' The fallback of -1 separates a null column from stored values. Any stored negative
        ' number also takes the derived path below.
        Dim value = nz(MyCompanyInfo2Table.NewLateFeeDoNotCalcOption, -1)
        If value < 0 Then
          'The default is the "current" setting.
          value = nz(DLookup("fldLateChargeIntervalUnits", "tblMyCompanyInfo", "fldCompanyID = " & CompanyID), 0)
          Dim intervaldays As Integer = 0
          Dim lateChargeAmount = nz(DLookup("fldLateChargeInterval", "tblMyCompanyInfo", "fldCompanyID = " & CompanyID), 0)
          ' The unit code scales the interval into days. For example, unit 1 with interval 10
          ' gives 10; unit 2 with interval 4 gives 28; unit 3 with interval 1 gives 30; any other
          ' unit, including 0 for a missing row, gives 30.
          Select Case value
            Case 1
              intervaldays = lateChargeAmount
            Case 2
              intervaldays = 7 * lateChargeAmount
            Case 3
              intervaldays = 30 * lateChargeAmount
            Case Else
              intervaldays = 30
          End Select

          ' Day counts from 20 to 35 inclusive give 0, and anything else gives 1. From the
          ' examples above, 28 and 30 give 0 and 10 gives 1. The derived result is never written
          ' back.
          If intervaldays >= 20 AndAlso intervaldays <= 35 Then
            Return 0
          Else
            Return 1
          End If
        Else
          Return value
        End If
      End Get
      Set(value As Integer)
        ' The comparison goes through the getter. On an unset row, assigning the derived default
        ' still stores it and raises HasChanged, because the HasValue test comes first.
        If Not MyCompanyInfo2Table.NewLateFeeDoNotCalcOption.HasValue OrElse NewLateFeeDoNotCalcOption <> value Then
          MyCompanyInfo2Table.NewLateFeeDoNotCalcOption = value
          HasChanged = True
        End If
      End Set
    End Property

    Public Property ApplySalesTaxBeforeDiscount As Boolean
      Get
        Return nz(MyCompanyInfo2Table.ApplySalesTaxBeforeDiscount, False)
      End Get
      Set(value As Boolean)
        MyCompanyInfo2Table.ApplySalesTaxBeforeDiscount = value
      End Set
    End Property

  End Class

End Class
