' Exposes one company's settings as typed properties over in-memory table rows. MyCompanyInfo1
' wraps _MyCompanyInfoTable and MyCompanyInfo2 wraps a tblMyCompanyInfo2 row. Each getter hands
' its field to Utility.nz together with a fallback of 0, False, "", "Custom 5" or
' Utility.NullDate. Some setters first compare against the current value and then flag HasChanged,
' and sometimes ChangeSeverity or NeedsNewLetterhead; others write straight through and flag
' nothing. The QuickBooks-style account properties live in a per-company Cache instead of the row.
' SetLetterhead writes image bytes directly to the database, and Dispose breaks the references
' that keep the cached row alive.
Imports otp.schd.scheduleService
Imports PortalService.BLL
Imports System.Data.SqlClient
Imports LinqLayer.Portal

Partial Public Class MyCompany
    Implements IDisposable

    Partial Public Class MyCompanyInfo1
        Implements IDisposable

#Region "Members"

#End Region


#Region "Properties"

		''' <summary>
		''' The setter compares against the getter, so assigning the value already stored, such as 3
		''' over 3, leaves HasChanged untouched. Only a real change such as 3 to 5 writes the field
		''' and flags the object.
		''' </summary>
		Public Property ScheduleConfirmationValue() As Integer
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldScheduleConfirmationValue, 0)
			End Get
			Set(value As Integer)
				If ScheduleConfirmationValue <> value Then
					_MyCompanyInfoTable.fldScheduleConfirmationValue = value
					HasChanged = True
				End If
			End Set
		End Property

		''' <summary>
		''' Same compare-then-flag pattern as ScheduleConfirmationValue. Writing an equal value is a
		''' no-op.
		''' </summary>
		Public Property ScheduleConfirmationUnit() As Integer
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldScheduleConfirmationUnit, 0)
			End Get
			Set(value As Integer)
				If ScheduleConfirmationUnit <> value Then
					_MyCompanyInfoTable.fldScheduleConfirmationUnit = value
					HasChanged = True
				End If
			End Set
		End Property

		Public Property ScheduleConfirmationStaffID() As Integer
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldScheduleConfirmationStaffID, 0)
			End Get
			Set(value As Integer)
				If ScheduleConfirmationStaffID <> value Then
					_MyCompanyInfoTable.fldScheduleConfirmationStaffID = value
					HasChanged = True
				End If
			End Set
		End Property

		''' <summary>
		''' This setter and the next few assign the field without comparing and without setting
		''' HasChanged. A change made only through them is therefore not reported by that flag.
		''' </summary>
		Public Property ScheduleDurationHr() As Integer
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldScheduleDurationHr, 0)
			End Get
			Set(value As Integer)
				_MyCompanyInfoTable.fldScheduleDurationHr = value
			End Set
		End Property

		Public Property ScheduleDurationMin() As Integer
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldScheduleDurationMin, 0)
			End Get
			Set(value As Integer)
				_MyCompanyInfoTable.fldScheduleDurationMin = value
			End Set
		End Property

		Public Property ScheduleTypeID() As Integer
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldScheduleTypeID, 0)
			End Get
			Set(value As Integer)
				_MyCompanyInfoTable.fldScheduleTypeID = value
			End Set
		End Property

		''' <summary>
		''' Popup settings from here down to ProjectStatusNotUnprocessedPopupOn write through
		''' silently, with no HasChanged or severity update.
		''' </summary>
		Public Property ProjectPopupValue() As Integer
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldProjectPopupValue, 0)
			End Get
			Set(value As Integer)
				_MyCompanyInfoTable.fldProjectPopupValue = value
			End Set
		End Property

		Public Property ProjectStatusUnprocessedPopupOn As Boolean
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldProjectStatusUnprocessedPopupOn, False)
			End Get
			Set(value As Boolean)
				_MyCompanyInfoTable.fldProjectStatusUnprocessedPopupOn = value
			End Set
		End Property

		Public Property ProjectStatusUnprocessedPopupValue() As Integer
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldProjectStatusUnprocessedPopupValue, 0)
			End Get
			Set(value As Integer)
				_MyCompanyInfoTable.fldProjectStatusUnprocessedPopupValue = value
			End Set
		End Property

        Public Property ProjectPopup As Boolean
            Get
                Return Utility.nz(_MyCompanyInfoTable.fldProjectPopup, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldProjectPopup = value
            End Set
        End Property

        Public Property ProjectEstimatePopupOn As Boolean
            Get
                Return Utility.nz(_MyCompanyInfoTable.fldProjectEstimatePopupOn, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfoTable.fldProjectEstimatePopupOn = value
            End Set
        End Property

        Public Property ProjectEstimatePopupUnit As Integer
            Get
                Return Utility.nz(_MyCompanyInfoTable.fldProjectEstimatePopupUnit, 0)
            End Get
            Set(value As Integer)
                _MyCompanyInfoTable.fldProjectEstimatePopupUnit = value
            End Set
        End Property

        Public Property ProjectEstimatePopupValue As Integer
            Get
                Return Utility.nz(_MyCompanyInfoTable.fldProjectEstimatePopupValue, 0)
            End Get
            Set(value As Integer)
                _MyCompanyInfoTable.fldProjectEstimatePopupValue = value
            End Set
        End Property

        Public Property ProjectStatusNotUnprocessedPopupOn As Boolean
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldProjectStatusNotUnprocessedPopupOn, False)
			End Get
			Set(value As Boolean)
				_MyCompanyInfoTable.fldProjectStatusNotUnprocessedPopupOn = value
			End Set
		End Property

		''' <summary>
		''' The comparison is against the value read back through Utility.nz with False, so the flag
		''' is raised only when the boolean the caller sees actually differs.
		''' </summary>
		Public Property InvoicePrintAmounts() As Boolean
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldInvoicePrintAmounts, False)
			End Get
			Set(value As Boolean)
				If InvoicePrintAmounts <> value Then
					_MyCompanyInfoTable.fldInvoicePrintAmounts = value
					HasChanged = True
				End If
			End Set
		End Property

		''' <summary>
		''' Besides marking the object changed, a different third address line sets
		''' NeedsNewLetterhead. Setting the same text again triggers neither.
		''' </summary>
		Public Property AddressLine3() As String
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldAddressLine3, "")
			End Get
			Set(value As String)
				' This is VB string comparison, so Nothing and "" compare as equal here. Clearing
				' an empty line therefore counts as no change.
				If AddressLine3 <> value Then
					_MyCompanyInfoTable.fldAddressLine3 = value
					NeedsNewLetterhead = True
					HasChanged = True
				End If
			End Set
		End Property

		Public Property CopyProjectNotes() As Boolean
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldCopyProjectNotes, False)
			End Get
			Set(value As Boolean)
				_MyCompanyInfoTable.fldCopyProjectNotes = value
			End Set
		End Property

		''' <summary>
		''' The AGAN settings raise ChangeSeverity to at least Moderate and never lower it. A level
		''' already above Moderate, such as the Major set by Custom5Label, is kept; a Minor or None
		''' level becomes Moderate.
		''' </summary>
		Public Property AGANEnable() As Boolean
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldAGANEnable, False)
			End Get
			Set(value As Boolean)
				If AGANEnable <> value Then
					_MyCompanyInfoTable.fldAGANEnable = value
					HasChanged = True
					If ChangeSeverity < SeverityLevel.Moderate Then
						ChangeSeverity = SeverityLevel.Moderate
					End If
				End If
			End Set
		End Property

		''' <summary>
		''' Same severity rule as AGANEnable: a changed letter count lifts ChangeSeverity to
		''' Moderate unless it is already higher.
		''' </summary>
		Public Property AGANLetters() As Integer
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldAGANLetters, 0)
			End Get
			Set(value As Integer)
				If AGANLetters <> value Then
					_MyCompanyInfoTable.fldAGANLetters = value
					HasChanged = True
					If ChangeSeverity < SeverityLevel.Moderate Then
						ChangeSeverity = SeverityLevel.Moderate
					End If
				End If
			End Set
		End Property

		''' <summary>
		''' Same rule again for the numeric part. An unchanged value such as 4 over 4 touches
		''' neither HasChanged nor ChangeSeverity.
		''' </summary>
		Public Property AGANNumbers() As Integer
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldAGANNumbers, 0)
			End Get
			Set(value As Integer)
				If AGANNumbers <> value Then
					_MyCompanyInfoTable.fldAGANNumbers = value
					HasChanged = True
					If ChangeSeverity < SeverityLevel.Moderate Then
						ChangeSeverity = SeverityLevel.Moderate
					End If
				End If
			End Set
		End Property

		''' <summary>
		''' Last of the AGAN group. It follows the identical compare, flag and raise-to-Moderate
		''' sequence.
		''' </summary>
		Public Property AGANLeadingZeroes() As Boolean
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldAGANLeadingZeroes, False)
			End Get
			Set(value As Boolean)
				If AGANLeadingZeroes <> value Then
					_MyCompanyInfoTable.fldAGANLeadingZeroes = value
					HasChanged = True
					If ChangeSeverity < SeverityLevel.Moderate Then
						ChangeSeverity = SeverityLevel.Moderate
					End If
				End If
			End Set
		End Property

		''' <summary>
		''' Written straight through. Changing the default area code does not set HasChanged.
		''' </summary>
		Public Property DefaultAreaCode() As String
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldDefaultAreaCode, "")
			End Get
			Set(value As String)
				_MyCompanyInfoTable.fldDefaultAreaCode = value
			End Set
		End Property

		Public Property UseMyCompanyCityStateZipAsDefault() As Boolean
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldUseMyCompanyCityStateZipAsDefault, False)
			End Get
			Set(value As Boolean)
				_MyCompanyInfoTable.fldUseMyCompanyCityStateZipAsDefault = value
			End Set
		End Property

		''' <summary>
		''' TimeCardClientsOnly uses compare-then-flag, unlike the plain QuickAdd and estimate
		''' settings that follow it.
		''' </summary>
		Public Property TimeCardClientsOnly() As Boolean
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldTimeCardClientsOnly, False)
			End Get
			Set(value As Boolean)
				If TimeCardClientsOnly <> value Then
					_MyCompanyInfoTable.fldTimeCardClientsOnly = value
					HasChanged = True
				End If
			End Set
		End Property

		''' <summary>
		''' The QuickAdd, estimate and budget settings below assign without marking the object
		''' changed.
		''' </summary>
		Public Property ListManage21AllowQuickAdd() As Boolean
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldListManage21AllowQuickAdd, False)
			End Get
			Set(value As Boolean)
				_MyCompanyInfoTable.fldListManage21AllowQuickAdd = value
			End Set
		End Property

		Public Property ListManage22AllowQuickAdd() As Boolean
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldListManage22AllowQuickAdd, False)
			End Get
			Set(value As Boolean)
				_MyCompanyInfoTable.fldListManage22AllowQuickAdd = value
			End Set
		End Property

		Public Property ProjectEnableEstimates() As Boolean
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldProjectEnableEstimates, False)
			End Get
			Set(value As Boolean)
				_MyCompanyInfoTable.fldProjectEnableEstimates = value
			End Set
		End Property

		Public Property BudgetUsesTimeCards() As Boolean
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldBudgetUsesTimeCards, False)
			End Get
			Set(value As Boolean)
				_MyCompanyInfoTable.fldBudgetUsesTimeCards = value
			End Set
		End Property

		''' <summary>
		''' Yellow and red colour flags for the activity list and popup reminder each flag
		''' HasChanged only when the boolean differs.
		''' </summary>
		Public Property ProjectActivityListYellow() As Boolean
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldProjectActivityListYellow, False)
			End Get
			Set(value As Boolean)
				If ProjectActivityListYellow <> value Then
					_MyCompanyInfoTable.fldProjectActivityListYellow = value
					HasChanged = True
				End If
			End Set
		End Property

		Public Property ProjectPopupReminderYellow() As Boolean
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldProjectPopupReminderYellow, False)
			End Get
			Set(value As Boolean)
				If ProjectPopupReminderYellow <> value Then
					_MyCompanyInfoTable.fldProjectPopupReminderYellow = value
					HasChanged = True
				End If
			End Set
		End Property

		Public Property ProjectActivityListRed() As Boolean
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldProjectActivityListRed, False)
			End Get
			Set(value As Boolean)
				If ProjectActivityListRed <> value Then
					_MyCompanyInfoTable.fldProjectActivityListRed = value
					HasChanged = True
				End If
			End Set
		End Property

		Public Property ProjectPopupReminderRed() As Boolean
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldProjectPopupReminderRed, False)
			End Get
			Set(value As Boolean)
				If ProjectPopupReminderRed <> value Then
					_MyCompanyInfoTable.fldProjectPopupReminderRed = value
					HasChanged = True
				End If
			End Set
		End Property

		''' <summary>
		''' The Double thresholds below compare with exact inequality. Any numeric difference, even
		''' 2.0 versus 2.0000001, counts as a change and sets HasChanged.
		''' </summary>
		Public Property ProjectActivityListYellowHour() As Double
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldProjectActivityListYellowHour, 0)
			End Get
			Set(value As Double)
				If ProjectActivityListYellowHour <> value Then
					_MyCompanyInfoTable.fldProjectActivityListYellowHour = value
					HasChanged = True
				End If
			End Set
		End Property

		Public Property ProjectActivityListYellowCost() As Double
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldProjectActivityListYellowCost, 0)
			End Get
			Set(value As Double)
				If ProjectActivityListYellowCost <> value Then
					_MyCompanyInfoTable.fldProjectActivityListYellowCost = value
					HasChanged = True
				End If
			End Set
		End Property

		Public Property ProjectActivityListYellowPrice() As Double
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldProjectActivityListYellowPrice, 0)
			End Get
			Set(value As Double)
				If ProjectActivityListYellowPrice <> value Then
					_MyCompanyInfoTable.fldProjectActivityListYellowPrice = value
					HasChanged = True
				End If
			End Set
		End Property

		''' <summary>
		''' The popup reminder yellow thresholds mirror the activity list ones: hour, cost and
		''' price, each flagged only on a real change.
		''' </summary>
		Public Property ProjectPopupReminderYellowHour() As Double
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldProjectPopupReminderYellowHour, 0)
			End Get
			Set(value As Double)
				If ProjectPopupReminderYellowHour <> value Then
					_MyCompanyInfoTable.fldProjectPopupReminderYellowHour = value
					HasChanged = True
				End If
			End Set
		End Property

		Public Property ProjectPopupReminderYellowCost() As Double
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldProjectPopupReminderYellowCost, 0)
			End Get
			Set(value As Double)
				If ProjectPopupReminderYellowCost <> value Then
					_MyCompanyInfoTable.fldProjectPopupReminderYellowCost = value
					HasChanged = True
				End If
			End Set
		End Property

		Public Property ProjectPopupReminderYellowPrice() As Double
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldProjectPopupReminderYellowPrice, 0)
			End Get
			Set(value As Double)
				If ProjectPopupReminderYellowPrice <> value Then
					_MyCompanyInfoTable.fldProjectPopupReminderYellowPrice = value
					HasChanged = True
				End If
			End Set
		End Property

		''' <summary>
		''' The red thresholds for the activity list follow the same exact-comparison rule as the
		''' yellow ones.
		''' </summary>
		Public Property ProjectActivityListRedHour() As Double
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldProjectActivityListRedHour, 0)
			End Get
			Set(value As Double)
				If ProjectActivityListRedHour <> value Then
					_MyCompanyInfoTable.fldProjectActivityListRedHour = value
					HasChanged = True
				End If
			End Set
		End Property

		Public Property ProjectActivityListRedCost() As Double
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldProjectActivityListRedCost, 0)
			End Get
			Set(value As Double)
				If ProjectActivityListRedCost <> value Then
					_MyCompanyInfoTable.fldProjectActivityListRedCost = value
					HasChanged = True
				End If
			End Set
		End Property

		Public Property ProjectActivityListRedPrice() As Double
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldProjectActivityListRedPrice, 0)
			End Get
			Set(value As Double)
				If ProjectActivityListRedPrice <> value Then
					_MyCompanyInfoTable.fldProjectActivityListRedPrice = value
					HasChanged = True
				End If
			End Set
		End Property

		''' <summary>
		''' The popup reminder red hour and cost thresholds flag HasChanged on change.
		''' </summary>
		Public Property ProjectPopUpReminderRedHour() As Double
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldProjectPopUpReminderRedHour, 0)
			End Get
			Set(value As Double)
				If ProjectPopUpReminderRedHour <> value Then
					_MyCompanyInfoTable.fldProjectPopUpReminderRedHour = value
					HasChanged = True
				End If
			End Set
		End Property

		Public Property ProjectPopUpReminderRedCost() As Double
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldProjectPopUpReminderRedCost, 0)
			End Get
			Set(value As Double)
				If ProjectPopUpReminderRedCost <> value Then
					_MyCompanyInfoTable.fldProjectPopUpReminderRedCost = value
					HasChanged = True
				End If
			End Set
		End Property

		''' <summary>
		''' The red price threshold assigns directly and never sets HasChanged, unlike the hour and
		''' cost thresholds above it.
		''' </summary>
		Public Property ProjectPopUpReminderRedPrice() As Double
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldProjectPopUpReminderRedPrice, 0)
			End Get
			Set(value As Double)
				_MyCompanyInfoTable.fldProjectPopUpReminderRedPrice = value
			End Set
		End Property

		''' <summary>
		''' The value is kept in Cache, indexed first by CompanyID and then by the literal key
		''' "QBAPAccount" that NameOf produces. It never reaches _MyCompanyInfoTable, and renaming
		''' the property changes the key.
		''' </summary>
		Public Property QBAPAccount As String
			Get
				Return Cache(CompanyID)(NameOf(QBAPAccount))
			End Get
			Set(value As String)
				Cache(CompanyID)(NameOf(QBAPAccount)) = value
			End Set
		End Property

		''' <summary>
		''' The schedule filter and document archive interval settings below write through without
		''' flagging a change.
		''' </summary>
		Public Property ScheduleFilterSubjects() As Boolean
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldScheduleFilterSubjects, False)
			End Get
			Set(value As Boolean)
				_MyCompanyInfoTable.fldScheduleFilterSubjects = value
			End Set
		End Property

		Public Property ScheduleFilterWorkCodes() As Boolean
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldScheduleFilterWorkCodes, False)
			End Get
			Set(value As Boolean)
				_MyCompanyInfoTable.fldScheduleFilterWorkCodes = value
			End Set
		End Property

		''' <summary>
		''' DocumentAutoCreateFolders is the only document setting here that flags HasChanged, and
		''' only when the value differs.
		''' </summary>
		Public Property DocumentAutoCreateFolders() As Boolean
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldDocumentAutoCreateFolders, False)
			End Get
			Set(value As Boolean)
				If DocumentAutoCreateFolders <> value Then
					_MyCompanyInfoTable.fldDocumentAutoCreateFolders = value
					HasChanged = True
				End If
			End Set
		End Property

		Public Property DocumentArchiveMonthInterval() As Integer
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldDocumentArchiveMonthInterval, 0)
			End Get
			Set(value As Integer)
				_MyCompanyInfoTable.fldDocumentArchiveMonthInterval = value
			End Set
		End Property

		Public Property DocumentArchiveYearInterval() As Integer
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldDocumentArchiveYearInterval, 0)
			End Get
			Set(value As Integer)
				_MyCompanyInfoTable.fldDocumentArchiveYearInterval = value
			End Set
		End Property

		''' <summary>
		''' Stored as Single, so a percentage such as 8.25 is held with single precision.
		''' </summary>
		Public Property SalesTaxPercentage() As Single
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldSalesTaxPercentage, 0)
			End Get
			Set(value As Single)
				_MyCompanyInfoTable.fldSalesTaxPercentage = value
			End Set
		End Property

		Public Property SalesTaxExpenseCode() As Integer
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldSalesTaxExpenseCode, 0)
			End Get
			Set(value As Integer)
				_MyCompanyInfoTable.fldSalesTaxExpenseCode = value
			End Set
		End Property

		''' <summary>
		''' When the field gives nothing usable, callers get Utility.NullDate, so they should
		''' compare against that value instead of testing for Nothing.
		''' </summary>
		Public Property BeginningDate() As Date
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldBeginningDate, Utility.NullDate)
			End Get
			Set(value As Date)
				_MyCompanyInfoTable.fldBeginningDate = value
			End Set
		End Property

		''' <summary>
		''' Like QBAPAccount, this lives in the per-company Cache under the key "QBBankAccount" and
		''' not in the table row.
		''' </summary>
		Public Property QBBankAccount As String
			Get
				Return Cache(CompanyID)(NameOf(QBBankAccount))
			End Get
			Set(value As String)
				Cache(CompanyID)(NameOf(QBBankAccount)) = value
			End Set
		End Property

		''' <summary>
		''' The two time-card permissions use compare-then-flag. Audit and ApportionBehavior below
		''' do not.
		''' </summary>
		Public Property AllowProjectToTC() As Boolean
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldAllowProjectToTC, False)
			End Get
			Set(value As Boolean)
				If AllowProjectToTC <> value Then
					_MyCompanyInfoTable.fldAllowProjectToTC = value
					HasChanged = True
				End If
			End Set
		End Property

		Public Property AllowStatusToTC() As Boolean
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldAllowStatusToTC, False)
			End Get
			Set(value As Boolean)
				If AllowStatusToTC <> value Then
					_MyCompanyInfoTable.fldAllowStatusToTC = value
					HasChanged = True
				End If
			End Set
		End Property

		Public Property Audit() As String
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldAudit, "")
			End Get
			Set(value As String)
				_MyCompanyInfoTable.fldAudit = value
			End Set
		End Property

		Public Property ApportionBehavior() As Integer
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldApportionBehavior, 0)
			End Get
			Set(value As Integer)
				_MyCompanyInfoTable.fldApportionBehavior = value
			End Set
		End Property

		''' <summary>
		''' The getter falls back to "Custom 5" when the field is empty. A changed label overwrites
		''' ChangeSeverity with Major outright instead of raising it, so it replaces even a Moderate
		''' set earlier.
		''' </summary>
		Public Property Custom5Label() As String
			Get
				Return Utility.nz(_MyCompanyInfoTable.fldCustom5Label, "Custom 5")
			End Get
			Set(value As String)
				If Custom5Label <> value Then
					_MyCompanyInfoTable.fldCustom5Label = value
					ChangeSeverity = SeverityLevel.Major
					HasChanged = True
				End If
			End Set
		End Property

		''' <summary>
		''' Converts between the stored fraction and a percentage. A stored LateChargeInterestRate
		''' of 0.015 displays as 1.5, and entering 18 stores 0.18.
		''' </summary>
		Public Property AnnualInterestRateDisplay() As Double
			Get
				Return LateChargeInterestRate * 100
			End Get
			Set(value As Double)
				LateChargeInterestRate = value / 100
			End Set
		End Property

		''' <summary>
		''' Reads the whole file at path and saves it as this company's letterhead image in one
		''' UPDATE keyed by CompanyID. It bypasses the table object, so it neither changes the row
		''' nor sets any change flag.
		''' </summary>
		Public Sub SetLetterhead(path As String)
			Dim letterheadGraphic As Byte() = Nothing

			' FileInfo.Length throws FileNotFoundException if path does not exist, before any
			' database work happens.
			Dim file As New IO.FileInfo(path)
			Dim numBytes As Long = file.Length
			Using fs As IO.FileStream = New IO.FileStream(file.FullName, IO.FileMode.Open, IO.FileAccess.Read)
				Using reader As New IO.BinaryReader(fs)
					' CInt throws OverflowException for files longer than Integer.MaxValue bytes,
					' so only files under about 2 GB can be read this way.
					letterheadGraphic = reader.ReadBytes(CInt(numBytes))
				End Using
			End Using

			' The Using block disposes the connection even if ExecuteNonQuery throws. The explicit
			' Close only runs on the success path.
			Using connection As New SqlConnection(Utility.GetSQLConnectionString(120))
			Dim sql As String = "UPDATE tblMyCompanyInfo SET fldLetterheadGraphic = @ImageData WHERE fldCompanyID = @CompanyID"

			Dim cmd As New SqlCommand(sql, connection)
			' Built from a Byte array, the parameter is sent as binary data, so the image goes in
			' without any text conversion.
			cmd.Parameters.Add(New SqlParameter("@ImageData", letterheadGraphic))
			' The WHERE clause matches on this object's CompanyID. If that is 0 or matches no row,
			' the UPDATE affects nothing and no error is raised.
			cmd.Parameters.AddWithValue("@CompanyID", CompanyID)

			connection.Open()
			cmd.ExecuteNonQuery()
			connection.Close()
			End Using
		End Sub



#End Region

#Region " IDisposable Support "

		' This code added by Visual Basic to correctly implement the disposable pattern.
		Protected Overridable Sub Dispose(disposing As Boolean)
			' The guard makes repeated Dispose calls harmless, because only the first one clears
			' the references.
			If Not disposedValue Then
				' The only thing disposing should do is break circular references to
				'   the data context, thereby allowing the cache to be removed from memory.

				MyCompanyInfoTable.tblEmployees = Nothing				'Important - because the company info cache is keeping a reference to the cache which is keeping MyCompany
				' Dropping the table reference means any property access after Dispose will fail,
				' so the object must not be reused.
				MyCompanyInfoTable = Nothing
			End If
			' Set outside the If, so the flag is true after the first call whichever branch ran.
			disposedValue = True
		End Sub

		' This code added by Visual Basic to correctly implement the disposable pattern.
		Public Sub Dispose() Implements IDisposable.Dispose
			' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
			Dispose(True)
			' Tells the runtime not to call a finalizer for this object, since cleanup has already
			' been done here.
			GC.SuppressFinalize(Me)
		End Sub
#End Region

    End Class

    Partial Public Class MyCompanyInfo2
        Implements IDisposable

#Region "Members and New"

        ''' <summary>
        ''' These fields are declared without As, so they hold Object values. _OriginalPriority's 0
        ''' serves as the "not yet read" marker for OriginalPriority.
        ''' </summary>
        Private _HasChanged = False
        Private _PriorityChanged = False
        Private _OriginalPriority = 0
        Private _ChangeSeverity As SeverityLevel
        Private _portal2SubDomain As String
        Private _portal2LogoExt As String

        ''' <summary>
        ''' Wraps an existing tblMyCompanyInfo2 row, so property writes go to that same row object.
        ''' </summary>
        Public Sub New(CompanyTable As tblMyCompanyInfo2)
            MyCompanyInfo2Table = CompanyTable
        End Sub

        ''' <summary>
        ''' Starts from a fresh tblMyCompanyInfo2 row, so every getter begins from its fallback
        ''' value until fields are set.
        ''' </summary>
        Public Sub New()
            MyCompanyInfo2Table = New tblMyCompanyInfo2
        End Sub

#End Region

#Region "Properties"
		Public Property ChangeSeverity() As SeverityLevel
			Get
				Return _ChangeSeverity
			End Get
			Set(value As SeverityLevel)
				_ChangeSeverity = value
			End Set
		End Property

		''' <summary>
		''' Friend so code in this assembly can swap the underlying row. All the field-backed
		''' properties below read and write whatever row is current.
		''' </summary>
		Friend Property MyCompanyInfo2Table() As tblMyCompanyInfo2
			Get
				Return _MyCompanyInfo2Table
			End Get
			Set(value As tblMyCompanyInfo2)
				_MyCompanyInfo2Table = value
			End Set
		End Property

        ''' <summary>
        ''' Setting True stamps ModifiedDate with the current time, sets NeedsRefresh and lifts
        ''' ChangeSeverity from None to Minor. For example, None becomes Minor while Moderate stays
        ''' Moderate. Setting False only resets ChangeSeverity to None; ModifiedDate and
        ''' NeedsRefresh keep their values.
        ''' </summary>
        Public Property HasChanged() As Boolean
            Get
				Return _HasChanged
			End Get
            Set(value As Boolean)
                _HasChanged = value

                If value Then
                    ModifiedDate = Date.Now
                End If

                If value Then
                    NeedsRefresh = True
                End If

                ' Only None is promoted, so a Moderate or Major severity set before HasChanged
                ' survives the flag.
                If value AndAlso ChangeSeverity = SeverityLevel.None Then
                    ChangeSeverity = SeverityLevel.Minor
                End If

                ' Clearing the flag discards any recorded severity, so the severity should be read
                ' before HasChanged is reset.
                If Not value Then
                    ChangeSeverity = SeverityLevel.None
                End If
            End Set
        End Property

        Public Property PriorityChanged() As Boolean
            Get
                Return _PriorityChanged
            End Get
            Set(value As Boolean)
                _PriorityChanged = value
            End Set
        End Property

        ''' <summary>
        ''' The getter fills the cache lazily from DefaultProjectPriority whenever it holds 0.
        ''' Because 0 doubles as "unset", a stored priority of 0 is re-read from the row on every
        ''' get, and setting 0 makes the next get return the row's default.
        ''' </summary>
        Public Property OriginalPriority() As Integer
            Get
                If (_OriginalPriority = 0) Then
                    _OriginalPriority = _MyCompanyInfo2Table.DefaultProjectPriority
                End If
                Return _OriginalPriority
            End Get
            Set(value As Integer)
                _OriginalPriority = value
            End Set
        End Property

		''' <summary>
		''' The row ID and CompanyID write through without change tracking. CompanyID also selects
		''' the Cache entry used by QBARAccount.
		''' </summary>
		Public Property MyCompanyInfo2ID() As Integer
			Get
				Return Utility.nz(_MyCompanyInfo2Table.fldMyCompanyInfo2ID, 0)
			End Get
			Set(value As Integer)
				_MyCompanyInfo2Table.fldMyCompanyInfo2ID = value
			End Set
		End Property

		Public Property CompanyID() As Integer
			Get
				Return Utility.nz(_MyCompanyInfo2Table.fldCompanyID, 0)
			End Get
			Set(value As Integer)
				_MyCompanyInfo2Table.fldCompanyID = value
			End Set
        End Property

		''' <summary>
		''' Stored in Cache under the current CompanyID and the key "QBARAccount". Changing
		''' CompanyID first makes this property address another company's entry.
		''' </summary>
		Public Property QBARAccount As String
			Get
				Return Cache(CompanyID)(NameOf(QBARAccount))
			End Get
			Set(value As String)
				Cache(CompanyID)(NameOf(QBARAccount)) = value
			End Set
		End Property

		Public Property ListManage33AllowQuickAdd() As Boolean
			Get
				Return Utility.nz(_MyCompanyInfo2Table.fldListManage33AllowQuickAdd, False)
			End Get
			Set(value As Boolean)
				_MyCompanyInfo2Table.fldListManage33AllowQuickAdd = value
			End Set
		End Property

		''' <summary>
		''' PortalID and the email reminder settings below assign directly and never set HasChanged.
		''' </summary>
		Public Property PortalID() As Integer
			Get
				Return Utility.nz(_MyCompanyInfo2Table.fldPortalID, 0)
			End Get
			Set(value As Integer)
				_MyCompanyInfo2Table.fldPortalID = value
			End Set
		End Property

		Public Property SendEmailReminders() As Boolean
			Get
				Return Utility.nz(_MyCompanyInfo2Table.fldSendEmailReminders, False)
			End Get
			Set(value As Boolean)
				_MyCompanyInfo2Table.fldSendEmailReminders = value
			End Set
		End Property

		Public Property EmailOpening() As String
			Get
				Return Utility.nz(_MyCompanyInfo2Table.fldEmailOpening, "")
			End Get
			Set(value As String)
				_MyCompanyInfo2Table.fldEmailOpening = value
			End Set
		End Property

		Public Property EmailClosing() As String
			Get
				Return Utility.nz(_MyCompanyInfo2Table.fldEmailClosing, "")
			End Get
			Set(value As String)
				_MyCompanyInfo2Table.fldEmailClosing = value
			End Set
		End Property

		Public Property EmailReminderSubject() As String
			Get
				Return Utility.nz(_MyCompanyInfo2Table.fldEmailReminderSubject, "")
			End Get
			Set(value As String)
				_MyCompanyInfo2Table.fldEmailReminderSubject = value
			End Set
		End Property

#End Region

#Region "IDisposable Support"

		''' <summary>
		''' Starts False and is consulted by the Dispose pattern so that cleanup runs once.
		''' </summary>
		Private disposedValue As Boolean = False ' To detect redundant calls

#End Region

    End Class

End Class
