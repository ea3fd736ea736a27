' Exposes company settings as typed read-write properties. Most of them read and write one field
' of _MyCompanyInfoTable, and each getter passes that field through nz with a typed literal. The
' setters follow two patterns. Some write the value straight to the field. Others first compare
' the new value with what the getter currently returns, and only on a difference write the field
' and set HasChanged, so writes of the first kind leave HasChanged as it was. The QB-prefixed
' description properties skip the table row and use Cache keyed by CompanyID. LateChargeInterval
' is the one getter that consults another table, and it can report a number different from the one
' stored.
Imports otcryptoprovider

Partial Public Class MyCompany
	Implements IDisposable

	Partial Public Class MyCompanyInfo1
		Implements IDisposable

#Region " Properties "

		''' <summary>
		''' A pass-through pair: the getter hands the field and 1 to nz, and the setter writes the
		''' value unchanged without touching HasChanged.
		''' </summary>
		Public Property InvoiceBalanceIntervalSwitch As Integer
			Get
				Return nz(_MyCompanyInfoTable.fldInvoiceBalanceIntervalSwitch, 1)
			End Get
			Set(ByVal value As Integer)
				_MyCompanyInfoTable.fldInvoiceBalanceIntervalSwitch = value
			End Set
		End Property

		''' <summary>
		''' A Decimal property, so the literal given to nz is 0D, which keeps both arguments Decimal
		''' rather than mixing in an Integer zero.
		''' </summary>
		Public Property TimeCardUseProjectRate As Decimal
			Get
				Return nz(_MyCompanyInfoTable.fldTimeCardUseProjectRate, 0D)
			End Get
			Set(ByVal value As Decimal)
				_MyCompanyInfoTable.fldTimeCardUseProjectRate = value
			End Set
		End Property
		Public Property TimersIndividual() As Boolean
			Get
				Return nz(_MyCompanyInfoTable.fldTimersIndividual, False)
			End Get
			Set(ByVal value As Boolean)
				_MyCompanyInfoTable.fldTimersIndividual = value
			End Set
		End Property

		''' <summary>
		''' Unlike TimersIndividual, the getter wraps the nz result in an explicit CBool instead of
		''' relying on the implicit conversion on return.
		''' </summary>
		Public Property RestrictTimeEntry() As Boolean
			Get
				Return CBool(nz(_MyCompanyInfoTable.fldRestrictTimeEntry, False))
			End Get
			Set(ByVal value As Boolean)
				_MyCompanyInfoTable.fldRestrictTimeEntry = value
			End Set
		End Property

		''' <summary>
		''' A day count that sits beside RestrictTimeEntry; the setter stores any Integer, zero or
		''' negative included, with no range check.
		''' </summary>
		Public Property RestrictTimeEntryDays() As Integer
			Get
				Return nz(_MyCompanyInfoTable.fldRestrictTimeEntryDays, 0)
			End Get
			Set(ByVal value As Integer)
				_MyCompanyInfoTable.fldRestrictTimeEntryDays = value
			End Set
		End Property
		''' <summary>
		''' The setter compares against the getter's result, not the raw field, so it writes and
		''' sets HasChanged only when the label the getter would report actually differs; assigning
		''' the same text twice flags a change once.
		''' </summary>
		Public Property Custom1Label As String
			Get
				Return nz(_MyCompanyInfoTable.fldCustom1Label, "Custom 1")
			End Get
			Set(value As String)
				If Custom1Label <> value Then
					_MyCompanyInfoTable.fldCustom1Label = value
					HasChanged = True
				End If
			End Set
		End Property

		''' <summary>
		''' Same compare-then-write pattern as Custom1Label, with "Custom 2" as the literal handed
		''' to nz.
		''' </summary>
		Public Property Custom2Label As String
			Get
				Return nz(_MyCompanyInfoTable.fldCustom2Label, "Custom 2")
			End Get
			Set(value As String)
				If Custom2Label <> value Then
					_MyCompanyInfoTable.fldCustom2Label = value
					HasChanged = True
				End If
			End Set
		End Property
		Public Property Custom3Label As String
			Get
				Return nz(_MyCompanyInfoTable.fldCustom3Label, "Custom 3")
			End Get
			Set(value As String)
				If Custom3Label <> value Then
					_MyCompanyInfoTable.fldCustom3Label = value
					HasChanged = True
				End If
			End Set
		End Property
		Public Property Custom4Label As String
			Get
				Return nz(_MyCompanyInfoTable.fldCustom4Label, "Custom 4")
			End Get
			Set(value As String)
				If Custom4Label <> value Then
					_MyCompanyInfoTable.fldCustom4Label = value
					HasChanged = True
				End If
			End Set
		End Property

		''' <summary>
		''' The getter folds a stored 3 into 1, but the setter stores whatever it is given. Setting
		''' 3 and reading it back returns 1, while a stored 0, 2 or any other number other than 3
		''' comes back unchanged.
		''' </summary>
		Public Property LateChargeType As Integer
			Get
				Dim varRet = nz(_MyCompanyInfoTable.fldLateChargeType, 0)
				If varRet = 3 Then varRet = 1
				Return varRet
			End Get
			Set(value As Integer)
				_MyCompanyInfoTable.fldLateChargeType = value
			End Set
		End Property

		''' <summary>
		''' Kept as Double, unlike the Decimal flat fee below; this property does no scaling or
		''' range check on the rate it returns or stores.
		''' </summary>
		Public Property LateChargeInterestRate As Double
			Get
				Return nz(_MyCompanyInfoTable.fldLateChargeInterestRate, 0.0)
			End Get
			Set(value As Double)
				_MyCompanyInfoTable.fldLateChargeInterestRate = value
			End Set
		End Property

		Public Property LateChargeFlatFee As Decimal
			Get
				Return nz(_MyCompanyInfoTable.fldLateChargeFlatFee, 0D)
			End Get
			Set(value As Decimal)
				_MyCompanyInfoTable.fldLateChargeFlatFee = value
			End Set
		End Property

		''' <summary>
		''' The late-charge flags and texts from here through LateChargeSummaryParagraph write
		''' straight to the field and never set HasChanged.
		''' </summary>
		Public Property LateChargeEnable As Boolean
			Get
				Return nz(_MyCompanyInfoTable.fldLateChargeEnable, False)
			End Get
			Set(value As Boolean)
				_MyCompanyInfoTable.fldLateChargeEnable = value
			End Set
		End Property

		Public Property LateChargeInterestOnInterest As Boolean
			Get
				Return nz(_MyCompanyInfoTable.fldLateChargeInterestOnInterest, False)
			End Get
			Set(value As Boolean)
				_MyCompanyInfoTable.fldLateChargeInterestOnInterest = value
			End Set
		End Property

		Public Property LateChargeDescription As String
			Get
				Return nz(_MyCompanyInfoTable.fldLateChargeDescription, "")
			End Get
			Set(value As String)
				_MyCompanyInfoTable.fldLateChargeDescription = value
			End Set
		End Property

		Public Property LateChargeSummaryParagraph As String
			Get
				Return nz(_MyCompanyInfoTable.fldLateChargeSummaryParagraph, "")
			End Get
			Set(value As String)
				_MyCompanyInfoTable.fldLateChargeSummaryParagraph = value
			End Set
		End Property

		Public Property ProjectRequireReceiveDate As Boolean
			Get
				Return nz(_MyCompanyInfoTable.fldProjectRequireReceiveDate, False)
			End Get
			Set(value As Boolean)
				_MyCompanyInfoTable.fldProjectRequireReceiveDate = value
			End Set
		End Property

		Public Property InvoiceDefaultToBeEmailed As Boolean
			Get
				Return nz(_MyCompanyInfoTable.fldInvoiceDefaultToBeEmailed, False)
			End Get
			Set(value As Boolean)
				_MyCompanyInfoTable.fldInvoiceDefaultToBeEmailed = value
			End Set
		End Property

		''' <summary>
		''' An Integer code passed through as is; no check on which codes are valid happens here.
		''' </summary>
		Public Property InvoiceDefaultEmailFormat As Integer
			Get
				Return nz(_MyCompanyInfoTable.fldInvoiceDefaultEmailFormat, 0)
			End Get
			Set(value As Integer)
				_MyCompanyInfoTable.fldInvoiceDefaultEmailFormat = value
			End Set
		End Property

		Public Property RanExistingUserRights() As Boolean
			Get
				Return nz(_MyCompanyInfoTable.fldRanExistingUserRights, False)
			End Get
			Set(ByVal value As Boolean)
				_MyCompanyInfoTable.fldRanExistingUserRights = value
			End Set
		End Property

		Public Property InvoiceEmailSubject As String
			Get
				Return nz(_MyCompanyInfoTable.fldInvoiceEmailSubject, "")
			End Get
			Set(value As String)
				_MyCompanyInfoTable.fldInvoiceEmailSubject = value
			End Set
		End Property

		Public Property InvoiceEmailMessage As String
			Get
				Return nz(_MyCompanyInfoTable.fldInvoiceEmailMessage, "")
			End Get
			Set(value As String)
				_MyCompanyInfoTable.fldInvoiceEmailMessage = value
			End Set
		End Property
		''' <summary>
		''' The document-management folder settings compare before writing and set HasChanged on a
		''' real change, unlike the invoice printing flags after them.
		''' </summary>
		Public Property DocumentManageFolders() As Boolean
			Get
				Return nz(_MyCompanyInfoTable.fldDocumentManageFolders, False)
			End Get
			Set(ByVal value As Boolean)
				If DocumentManageFolders <> value Then
					_MyCompanyInfoTable.fldDocumentManageFolders = value
					HasChanged = True
				End If
			End Set
		End Property

		''' <summary>
		''' Exposed as Integer but stored through CShort, so a differing value outside -32768 to
		''' 32767 raises an OverflowException before the field or HasChanged is touched.
		''' </summary>
		Public Property DocumentManageFoldersSelection() As Integer
			Get
				Return nz(_MyCompanyInfoTable.fldDocumentManageFoldersSelection, 0)
			End Get
			Set(ByVal value As Integer)
				If DocumentManageFoldersSelection <> value Then
					' The narrowing happens only after the inequality check, so assigning the
					' value the getter already returns never reaches CShort.
					_MyCompanyInfoTable.fldDocumentManageFoldersSelection = CShort(value)
					HasChanged = True
				End If
			End Set
		End Property

		Public Property DocumentManageFoldersPath() As String
			Get
				Return nz(_MyCompanyInfoTable.fldDocumentManageFoldersPath, "")
			End Get
			Set(ByVal value As String)
				If DocumentManageFoldersPath <> value Then
					_MyCompanyInfoTable.fldDocumentManageFoldersPath = value
					HasChanged = True
				End If
			End Set
		End Property
		''' <summary>
		''' The invoice printing flags here and the two below write directly with no change flag.
		''' </summary>
		Public Property InvoicePrintTimeCardNotes() As Boolean
			Get
				Return nz(_MyCompanyInfoTable.fldInvoicePrintTimeCardNotes, False)
			End Get
			Set(ByVal value As Boolean)
				_MyCompanyInfoTable.fldInvoicePrintTimeCardNotes = value
			End Set
		End Property
		Public Property InvoiceInlineExpenses() As Boolean
			Get
				Return nz(_MyCompanyInfoTable.fldInvoiceInlineExpenses, False)
			End Get
			Set(ByVal value As Boolean)
				_MyCompanyInfoTable.fldInvoiceInlineExpenses = value
			End Set
		End Property
		Public Property InvoicePrintWorkCodes() As Boolean
			Get
				Return nz(_MyCompanyInfoTable.fldInvoicePrintWorkCodes, False)
			End Get
			Set(ByVal value As Boolean)
				_MyCompanyInfoTable.fldInvoicePrintWorkCodes = value
			End Set
		End Property

		''' <summary>
		''' Office sets HasChanged on every assignment, even when the text is identical, because it
		''' skips the comparison its flagged neighbours make.
		''' </summary>
		Public Property Office As String
			Get
				Return nz(_MyCompanyInfoTable.fldOffice, "")
			End Get
			Set(value As String)
				_MyCompanyInfoTable.fldOffice = value
				HasChanged = True
			End Set
		End Property

		''' <summary>
		''' Compare-then-flag like the folder settings above. Its Word and email siblings further
		''' down write without comparing.
		''' </summary>
		Public Property DocManageInv() As Boolean
			Get
				Return nz(_MyCompanyInfoTable.fldDocManageInv, False)
			End Get
			Set(ByVal value As Boolean)
				If DocManageInv <> value Then
					_MyCompanyInfoTable.fldDocManageInv = value
					HasChanged = True
				End If
			End Set
		End Property

		''' <summary>
		''' The UD captions here and the area captions below all write straight through with no
		''' HasChanged; an empty caption is stored exactly as given.
		''' </summary>
		Public Property UD5Caption As String
			Get
				Return nz(_MyCompanyInfoTable.fldUD5Caption, "")
			End Get
			Set(value As String)
				_MyCompanyInfoTable.fldUD5Caption = value
			End Set
		End Property

		Public Property UD6Caption As String
			Get
				Return nz(_MyCompanyInfoTable.fldUD6Caption, "")
			End Get
			Set(value As String)
				_MyCompanyInfoTable.fldUD6Caption = value
			End Set
		End Property

		Public Property UD7Caption As String
			Get
				Return nz(_MyCompanyInfoTable.fldUD7Caption, "")
			End Get
			Set(value As String)
				_MyCompanyInfoTable.fldUD7Caption = value
			End Set
		End Property

		Public Property UD8Caption As String
			Get
				Return nz(_MyCompanyInfoTable.fldUD8Caption, "")
			End Get
			Set(value As String)
				_MyCompanyInfoTable.fldUD8Caption = value
			End Set
		End Property

		''' <summary>
		''' Unlike DocManageInv, this flag and the email variant below leave HasChanged untouched
		''' when written.
		''' </summary>
		Public Property DocManageWordInv() As Boolean
			Get
				Return nz(_MyCompanyInfoTable.fldDocManageWordInv, False)
			End Get
			Set(ByVal value As Boolean)
				_MyCompanyInfoTable.fldDocManageWordInv = value
			End Set
		End Property

		Public Property DocManageEmailInv() As Boolean
			Get
				Return nz(_MyCompanyInfoTable.fldDocManageEmailInv, False)
			End Get
			Set(ByVal value As Boolean)
				_MyCompanyInfoTable.fldDocManageEmailInv = value
			End Set
		End Property

		''' <summary>
		''' Uses the same Short narrowing as DocumentManageFoldersSelection but without the equality
		''' check, so every assignment outside the Short range throws OverflowException, even one
		''' equal to the current value.
		''' </summary>
		Public Property DocManageInvReprint() As Integer
			Get
				Return nz(_MyCompanyInfoTable.fldDocManageInvReprint, 0)
			End Get
			Set(ByVal value As Integer)
				_MyCompanyInfoTable.fldDocManageInvReprint = CShort(value)
			End Set
		End Property


		''' <summary>
		''' The area captions follow the same direct-write pattern as the UD5 to UD8 captions.
		''' </summary>
		Public Property UDOrganizerCaption As String
			Get
				Return nz(_MyCompanyInfoTable.fldUDOrganizerCaption, "")
			End Get
			Set(value As String)
				_MyCompanyInfoTable.fldUDOrganizerCaption = value
			End Set
		End Property

		Public Property UDPayrollCaption As String
			Get
				Return nz(_MyCompanyInfoTable.fldUDPayrollCaption, "")
			End Get
			Set(value As String)
				_MyCompanyInfoTable.fldUDPayrollCaption = value
			End Set
		End Property

		Public Property UDSalesCaption As String
			Get
				Return nz(_MyCompanyInfoTable.fldUDSalesCaption, "")
			End Get
			Set(value As String)
				_MyCompanyInfoTable.fldUDSalesCaption = value
			End Set
		End Property

		Public Property UDEstimateCaption As String
			Get
				Return nz(_MyCompanyInfoTable.fldUDEstimateCaption, "")
			End Get
			Set(value As String)
				_MyCompanyInfoTable.fldUDEstimateCaption = value
			End Set
		End Property

		Public Property UDAccountingCaption As String
			Get
				Return nz(_MyCompanyInfoTable.fldUDAccountingCaption, "")
			End Get
			Set(value As String)
				_MyCompanyInfoTable.fldUDAccountingCaption = value
			End Set
		End Property

		Public Property UDTaxCaption As String
			Get
				Return nz(_MyCompanyInfoTable.fldUDTaxCaption, "")
			End Get
			Set(value As String)
				_MyCompanyInfoTable.fldUDTaxCaption = value
			End Set
		End Property

		Public Property UDPersonalCaption As String
			Get
				Return nz(_MyCompanyInfoTable.fldUDPersonalCaption, "")
			End Get
			Set(value As String)
				_MyCompanyInfoTable.fldUDPersonalCaption = value
			End Set
		End Property

		Public Property UDMarketingCaption As String
			Get
				Return nz(_MyCompanyInfoTable.fldUDMarketingCaption, "")
			End Get
			Set(value As String)
				_MyCompanyInfoTable.fldUDMarketingCaption = value
			End Set
		End Property
		''' <summary>
		''' The plain flags from here through InvoiceSupressReviewWatermark write without comparing
		''' and without setting HasChanged.
		''' </summary>
		Public Property DocumentMoveFile() As Boolean
			Get
				Return nz(_MyCompanyInfoTable.fldDocumentMoveFile, False)
			End Get
			Set(ByVal value As Boolean)
				_MyCompanyInfoTable.fldDocumentMoveFile = value
			End Set
		End Property

		Public Property DocManageFileType() As Boolean
			Get
				Return nz(_MyCompanyInfoTable.fldDocManageFileType, False)
			End Get
			Set(ByVal value As Boolean)
				_MyCompanyInfoTable.fldDocManageFileType = value
			End Set
		End Property

		Public Property ProjectUseStatusGroups() As Boolean
			Get
				Return nz(_MyCompanyInfoTable.fldProjectUseStatusGroups, False)
			End Get
			Set(ByVal value As Boolean)
				_MyCompanyInfoTable.fldProjectUseStatusGroups = value
			End Set
		End Property
		Public Property ProjectRequireLocations() As Boolean
			Get
				Return nz(_MyCompanyInfoTable.fldProjectRequireLocations, False)
			End Get
			Set(ByVal value As Boolean)
				_MyCompanyInfoTable.fldProjectRequireLocations = value
			End Set
		End Property
		Public Property AgingToday() As Boolean
			Get
				Return nz(_MyCompanyInfoTable.fldAgingToday, False)
			End Get
			Set(ByVal value As Boolean)
				_MyCompanyInfoTable.fldAgingToday = value
			End Set
		End Property
		Public Property InvoicePrintAccountNumber() As Boolean
			Get
				Return nz(_MyCompanyInfoTable.fldInvoicePrintAccountNumber, False)
			End Get
			Set(ByVal value As Boolean)
				_MyCompanyInfoTable.fldInvoicePrintAccountNumber = value
			End Set
		End Property
		Public Property InvoiceAutoApportionFlatRate() As Boolean
			Get
				Return nz(_MyCompanyInfoTable.fldInvoiceAutoApportionFlatRate, False)
			End Get
			Set(ByVal value As Boolean)
				_MyCompanyInfoTable.fldInvoiceAutoApportionFlatRate = value
			End Set
		End Property
		Public Property InvoiceSupressReviewWatermark() As Boolean
			Get
				Return nz(_MyCompanyInfoTable.fldInvoiceSupressReviewWatermark, False)
			End Get
			Set(ByVal value As Boolean)
				_MyCompanyInfoTable.fldInvoiceSupressReviewWatermark = value
			End Set
		End Property
		''' <summary>
		''' From here, the project status and email settings return to compare-then-flag setters, so
		''' reassigning the current value is a no-op.
		''' </summary>
		Public Property InvoiceProtectFinal() As Boolean
			Get
				Return nz(_MyCompanyInfoTable.fldInvoiceProtectFinal, False)
			End Get
			Set(ByVal value As Boolean)
				If InvoiceProtectFinal <> value Then
					_MyCompanyInfoTable.fldInvoiceProtectFinal = value
					HasChanged = True
				End If
			End Set
		End Property
		Public Property ProjectAllowMultipleStatuses() As Boolean
			Get
				Return nz(_MyCompanyInfoTable.fldProjectAllowMultipleStatuses, False)
			End Get
			Set(ByVal value As Boolean)
				If ProjectAllowMultipleStatuses <> value Then
					_MyCompanyInfoTable.fldProjectAllowMultipleStatuses = value
					HasChanged = True
				End If
			End Set
		End Property
		Public Property ProjectEnforceStatusOrder() As Boolean
			Get
				Return nz(_MyCompanyInfoTable.fldProjectEnforceStatusOrder, False)
			End Get
			Set(ByVal value As Boolean)
				If ProjectEnforceStatusOrder <> value Then
					_MyCompanyInfoTable.fldProjectEnforceStatusOrder = value
					HasChanged = True
				End If
			End Set
		End Property

		Public Property ProjectCreateStatusGroups() As Boolean
			Get
				Return nz(_MyCompanyInfoTable.fldProjectCreateStatusGroups, False)
			End Get
			Set(ByVal value As Boolean)
				If ProjectCreateStatusGroups <> value Then
					_MyCompanyInfoTable.fldProjectCreateStatusGroups = value
					HasChanged = True
				End If
			End Set
		End Property
		''' <summary>
		''' An Integer code compared with the getter's value before writing; reassigning the current
		''' code leaves both the field and HasChanged alone.
		''' </summary>
		Public Property EmailSendType() As Integer
			Get
				Return nz(_MyCompanyInfoTable.fldEmailSendType, 0)
			End Get
			Set(ByVal value As Integer)
				If EmailSendType <> value Then
					_MyCompanyInfoTable.fldEmailSendType = value
					HasChanged = True
				End If
			End Set
		End Property
		Public Property EmailSMTPServer() As String
			Get
				Return nz(_MyCompanyInfoTable.fldEmailSMTPServer, "")
			End Get
			Set(ByVal value As String)
				If EmailSMTPServer <> value Then
					_MyCompanyInfoTable.fldEmailSMTPServer = value
					HasChanged = True
				End If
			End Set
		End Property
		Public Property EmailSMTPAccount() As String
			Get
				Return nz(_MyCompanyInfoTable.fldEmailSMTPAccount, "")
			End Get
			Set(ByVal value As String)
				If EmailSMTPAccount <> value Then
					_MyCompanyInfoTable.fldEmailSMTPAccount = value
					HasChanged = True
				End If
			End Set
		End Property
		''' <summary>
		''' Follows the same compare-then-flag rule as the other SMTP strings; the text is written
		''' to the field as given.
		''' </summary>
		Public Property EmailSMTPPassword() As String
			Get
				Return nz(_MyCompanyInfoTable.fldEmailSMTPPassword, "")
			End Get
			Set(ByVal value As String)
				If EmailSMTPPassword <> value Then
					_MyCompanyInfoTable.fldEmailSMTPPassword = value
					HasChanged = True
				End If
			End Set
		End Property
		''' <summary>
		''' A changed sender address sets MyCompany.NeedsNewLetterhead as well as HasChanged. Once
		''' the new address is stored, the getter returns it, so assigning the same address again
		''' sets neither flag.
		''' </summary>
		Public Property EmailSMTPMailFrom() As String
			Get
				Return nz(_MyCompanyInfoTable.fldEmailSMTPMailFrom, "")
			End Get
			Set(ByVal value As String)
				If EmailSMTPMailFrom <> value Then
					_MyCompanyInfoTable.fldEmailSMTPMailFrom = value
					MyCompany.NeedsNewLetterhead = True
					HasChanged = True
				End If
			End Set
		End Property
		Public Property EmailSMTPAuthenticationType() As Integer
			Get
				Return nz(_MyCompanyInfoTable.fldEmailSMTPAuthenticationType, 0)
			End Get
			Set(ByVal value As Integer)
				If EmailSMTPAuthenticationType <> value Then
					_MyCompanyInfoTable.fldEmailSMTPAuthenticationType = value
					HasChanged = True
				End If
			End Set
		End Property
		''' <summary>
		''' Written directly with no HasChanged, unlike the SMTP settings above it.
		''' </summary>
		Public Property EmailCorrectSetup() As Boolean
			Get
				Return nz(_MyCompanyInfoTable.fldEmailCorrectSetup, False)
			End Get
			Set(ByVal value As Boolean)
				_MyCompanyInfoTable.fldEmailCorrectSetup = value
			End Set
		End Property

		''' <summary>
		''' The getter has two modes, chosen by NewLateFeeDoNotCalcOption read from
		''' tblMyCompanyInfo2 for this company. When that lookup, passed through nz with -1, equals
		''' -1, the stored count is scaled by LateChargeIntervalUnits. Any other result returns the
		''' stored count as is.
		''' </summary>
		Public Property LateChargeInterval As Integer
			Get

				' The criteria string is built by concatenation, for example "fldCompanyID = 5"
				' when CompanyID is 5, so the lookup depends on CompanyID already being set.
				If nz(Utility.DLookup("NewLateFeeDoNotCalcOption", "tblMyCompanyInfo2", "fldCompanyID = " & CompanyID), -1) = -1 Then
					Dim preCalculatedInterval As Integer = 0
					Dim baseNumber = nz(_MyCompanyInfoTable.fldLateChargeInterval, 0)
					' Units 1 keeps the count, 2 multiplies it by 7 and 3 multiplies it by 30. For
					' example, a stored 2 gives 2, 14 or 60 under units 1, 2 or 3.
					Select Case Me.LateChargeIntervalUnits
						Case 1
							preCalculatedInterval = baseNumber
						Case 2
							preCalculatedInterval = 7 * baseNumber
						Case 3
							preCalculatedInterval = 30 * baseNumber
						' Any other units value, 0 included, returns a fixed 30 and ignores the
						' stored count, so a stored 5 with units 0 yields 30.
						Case Else
							preCalculatedInterval = 30
					End Select

					Return preCalculatedInterval
				Else
					Return nz(_MyCompanyInfoTable.fldLateChargeInterval, 0)
				End If

			End Get
			Set(ByVal value As Integer)
				' The comparison uses the getter, which may have scaled the value. With units 2
				' and a stored 3, the getter reports 21: assigning 21 writes nothing, while
				' assigning 3 writes 3 again and sets HasChanged.
				If LateChargeInterval <> value Then
					_MyCompanyInfoTable.fldLateChargeInterval = value
					HasChanged = True
				End If
			End Set
		End Property
		''' <summary>
		''' LateChargeInterval's scaling branch still reads this property, so changing what its
		''' values mean changes the intervals computed there.
		''' </summary>
		<Obsolete("This property should not be used in the future, please use NewLateFeeDoNotCalcOption in MyCompany2 to determine how to calculate late fees.")>
		Public Property LateChargeIntervalUnits As Integer
			Get
				Return nz(_MyCompanyInfoTable.fldLateChargeIntervalUnits, 0)
			End Get
			Set(ByVal value As Integer)
				' Compare-then-flag, so a units change is marked for saving even when the stored
				' interval count stays the same.
				If LateChargeIntervalUnits <> value Then
					_MyCompanyInfoTable.fldLateChargeIntervalUnits = value
					HasChanged = True
				End If
			End Set
		End Property

		''' <summary>
		''' Written directly with no HasChanged; the conflict check text is stored exactly as given.
		''' </summary>
		Public Property ConflictCheckText As String
			Get
				Return nz(_MyCompanyInfoTable.fldConflictCheckText, "")
			End Get
			Set(value As String)
				_MyCompanyInfoTable.fldConflictCheckText = value
			End Set
		End Property

		''' <summary>
		''' Combines the explicit CBool of RestrictTimeEntry with the compare-then-flag setter used
		''' by the project settings.
		''' </summary>
		Public Property TimeCardShowCompletedProjects As Boolean
			Get
				Return CBool(nz(_MyCompanyInfoTable.fldTimeCardShowCompletedProjects, False))
			End Get
			Set(value As Boolean)
				If TimeCardShowCompletedProjects <> value Then
					_MyCompanyInfoTable.fldTimeCardShowCompletedProjects = value
					HasChanged = True
				End If
			End Set
		End Property

		''' <summary>
		''' The QB description properties keep their text in Cache(CompanyID) under a key spelled
		''' like the property name, not in the table row. Neither the getter nor the setter sets
		''' HasChanged, and the getter and setter key strings must match.
		''' </summary>
		Public Property QBMileageDescription As String
			Get
				Return Cache(CompanyID).Item("QBMileageDescription")
			End Get
			Set(value As String)
				Cache(CompanyID).Item("QBMileageDescription") = value
			End Set
		End Property

		Public Property QBDiscountDescription As String
			Get
				Return Cache(CompanyID).Item("QBDiscountDescription")
			End Get
			Set(value As String)
				Cache(CompanyID).Item("QBDiscountDescription") = value
			End Set
		End Property

		Public Property QBLateFeeDescription As String
			Get
				Return Cache(CompanyID).Item("QBLateFeeDescription")
			End Get
			Set(value As String)
				Cache(CompanyID).Item("QBLateFeeDescription") = value
			End Set
		End Property

		Public Property QBNonTaxableDescription As String
			Get
				Return Cache(CompanyID).Item("QBNonTaxableDescription")
			End Get
			Set(value As String)
				Cache(CompanyID).Item("QBNonTaxableDescription") = value
			End Set
		End Property

		''' <summary>
		''' Unlike its QB neighbours, this flag lives in the table row and is written directly.
		''' </summary>
		Public Property QBExportInvoices As Boolean
			Get
				Return nz(_MyCompanyInfoTable.fldQBExportInvoices, False)
			End Get
			Set(value As Boolean)
				_MyCompanyInfoTable.fldQBExportInvoices = value
			End Set
		End Property

		''' <summary>
		''' Uses the same Cache(CompanyID) storage as the other QB descriptions, keyed by its own
		''' property name.
		''' </summary>
		Public Property QBServiceDescription As String
			Get
				Return Cache(CompanyID).Item("QBServiceDescription")
			End Get
			Set(value As String)
				Cache(CompanyID).Item("QBServiceDescription") = value
			End Set
		End Property

		Public Property QBExpenseDescription As String
			Get
				Return Cache(CompanyID).Item("QBExpenseDescription")
			End Get
			Set(value As String)
				Cache(CompanyID).Item("QBExpenseDescription") = value
			End Set
		End Property

		''' <summary>
		''' Written directly; the two document requirements below compare and flag instead.
		''' </summary>
		Public Property ProjectRequireDurations As Boolean
			Get
				Return nz(_MyCompanyInfoTable.fldProjectRequireDurations, False)
			End Get
			Set(value As Boolean)
				_MyCompanyInfoTable.fldProjectRequireDurations = value
			End Set
		End Property

		''' <summary>
		''' Compare-then-flag, so HasChanged is raised only when the requirement actually flips.
		''' </summary>
		Public Property DocumentRequireProject As Boolean
			Get
				Return nz(_MyCompanyInfoTable.fldDocumentRequireProject, False)
			End Get
			Set(value As Boolean)
				If DocumentRequireProject <> value Then
					_MyCompanyInfoTable.fldDocumentRequireProject = value
					HasChanged = True
				End If
			End Set
		End Property

		Public Property DocumentRequireFileType As Boolean
			Get
				Return nz(_MyCompanyInfoTable.fldDocumentRequireFileType, False)
			End Get
			Set(value As Boolean)
				If DocumentRequireFileType <> value Then
					_MyCompanyInfoTable.fldDocumentRequireFileType = value
					HasChanged = True
				End If
			End Set
		End Property

		''' <summary>
		''' The last setting follows the same compare-then-flag rule as the document requirements
		''' above it.
		''' </summary>
		Public Property ScheduleConfirmationCall As Boolean
			Get
				Return nz(_MyCompanyInfoTable.fldScheduleConfirmationCall, False)
			End Get
			Set(value As Boolean)
				If ScheduleConfirmationCall <> value Then
					_MyCompanyInfoTable.fldScheduleConfirmationCall = value
					HasChanged = True
				End If
			End Set
		End Property

#End Region

	End Class
End Class
