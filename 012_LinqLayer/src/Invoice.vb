' Invoice wraps one tblInvoice row and exposes its nullable columns as plain properties, filling
' in zero, False, empty text or Summary_Invoice where a column is null. Setters for amounts, the
' finance charge and the date trigger recalculation, such as balance and sales-tax validation,
' late-fee recalculation and line-item updates, but only when the rounded value actually changes
' or the column was null. Related objects (contact, line items, time cards, late charges) are
' loaded on first use and cached in fields, and replacing DataSource clears those caches. Every
' constructor except the one taking only a row subscribes to Contact's shared
' RefreshInvoiceContactObject event.
Partial Public Class Invoice
	Inherits ManagedDTO
	Implements IComparable(Of Invoice)
	Implements IQbRefItem

	Public Event LevelOfDetailChanged As LevelOfDetailChangedEventHandler
	''' <summary>
	''' Raised by the InvoiceTypeNew setter with the old and new type, and only when the type
	''' actually changes.
	''' </summary>
	Public Event InvoiceTypeChanged As InvoiceTypeChangedEventHandler
	Public Event SaveRequested As SaveRequestedEventHandler
	Public Event RefreshRequired As RefreshRequiredEventHandler
	Public Event ErrorCorrected As ErrorCorrectedEventHandler

	''' <summary>
	''' The backing row; every property below reads and writes its columns directly.
	''' </summary>
	Private _InvoiceTable As tblInvoice
	''' <summary>
	''' These managers are cached once loaded, and the DataSource setter resets them to Nothing so
	''' they reload for the new row.
	''' </summary>
	Private _TimeCards As TimeCardManager
	Private _LineItems As InvLineItemManager
	Private _LineItemsArchive As InvLineItemArchiveManager
	Private _expenseItems As ExpenseLineItemManager
	Private _mileageItems As MileageLineItemManager
	Private _contactObject As Contact
	Private manager As InvoiceManager
	Private _PrimarySalesTaxAmount As Double? = Nothing
	''' <summary>
	''' The InvoiceDate setter resets both of these to Nothing whenever the date changes.
	''' </summary>
	Private _CurrentPayments As Double? = Nothing
	Private _PreviousBalance As Double? = Nothing

	''' <summary>
	''' Starts a new, unnumbered row with zeroed amounts and In_Process status.
	''' </summary>
	Public Sub New()
		InvoiceTable = New tblInvoice
		NeedsNumber = True
		SetupDefaultSettings()
		InvoiceTable.fldInvoiceAmount = 0
		InvoiceTable.fldInvoiceDiscount = 0
		InvoiceTable.fldFinanceChargeAmount = 0
		InvoiceTable.fldInvoiceSummaryAmount = 0
		ExpenseOverrideAmount = 0
		ExpenseOverride = 1
		InvoiceStatus = InvoiceManager.InvoiceStatus.In_Process
		AddedToQB = False
		QBHide = False
		InvoiceTable.SalesTax = 0.0

		AddRefreshInvoiceContactObjectHandler()
	End Sub

	Public Sub New(ContactID As Integer)
		InvoiceTable = New tblInvoice
		NeedsNumber = True
		' For a nonzero ID the ContactID setter already loads the contact and builds the address
		' block; an ID of 0 equals the null default, so the setter does nothing.
		Me.ContactID = ContactID
		SetupDefaultSettings()
		InvoiceTable.fldInvoiceAmount = 0
		InvoiceTable.fldInvoiceDiscount = 0
		' Unlike the parameterless constructor, this keeps a finance charge that the earlier steps
		' may already have set.
		If Not InvoiceTable.fldFinanceChargeAmount.HasValue Then
			InvoiceTable.fldFinanceChargeAmount = 0
		End If
		InvoiceTable.fldInvoiceSummaryAmount = 0
		CreateAddressBlock(ContactID)
		ExpenseOverrideAmount = 0
		ExpenseOverride = 1
		InvoiceStatus = InvoiceManager.InvoiceStatus.In_Process
		AddedToQB = False
		QBHide = False
		InvoiceTable.SalesTax = 0.0

		AddRefreshInvoiceContactObjectHandler()
	End Sub

	''' <summary>
	''' Wraps an existing row, so it counts as already numbered; the null amount columns and the
	''' description are filled in so later arithmetic and string use never see null.
	''' </summary>
	Public Sub New(InvTable As tblInvoice)
		InvoiceTable = InvTable
		NeedsNumber = False

		' A placeholder billing address is rebuilt from the row's contact.
		If BillingAddress.Trim = "(Unspecified)" Then
			CreateAddressBlock(ContactID)
		End If

		If Not InvTable.fldInvoiceAmount.HasValue Then
			InvTable.fldInvoiceAmount = 0
		End If
		If Not InvTable.fldInvoiceDiscount.HasValue Then
			InvTable.fldInvoiceDiscount = 0
		End If
		If Not InvTable.fldFinanceChargeAmount.HasValue Then
			InvTable.fldFinanceChargeAmount = 0
		End If
		If Not InvTable.fldInvoiceSummaryAmount.HasValue Then
			InvTable.fldInvoiceSummaryAmount = 0
		End If
		If InvTable.fldInvoiceBillingDesc Is Nothing Then
			InvTable.fldInvoiceBillingDesc = ""
		End If

		' Sales tax is recalculated only when none is stored and the status is earlier than
		' Final (sent) in the enum order, so a sent invoice keeps its stored tax.
		If Not InvoiceTable.SalesTax.HasValue AndAlso Me.InvoiceStatus < InvoiceManager.InvoiceStatus.Final Then
			ValidateSalesTax()
		End If
	End Sub

	Public Sub New(InvTable As tblInvoice, invMgr As InvoiceManager)
		' The row constructor runs first; only this overload stores the manager and subscribes to
		' the contact event.
		Me.New(InvTable)
		manager = invMgr
		AddRefreshInvoiceContactObjectHandler()
	End Sub

	Private Sub AddRefreshInvoiceContactObjectHandler()
		' Because the event is shared, it keeps a reference to this instance until the matching
		' RemoveHandler below runs.
		AddHandler Contact.RefreshInvoiceContactObject, AddressOf RefreshContactObjectIfNecessary
	End Sub

	Private Sub RemoveRefreshInvoiceContactObjectHandler()
		RemoveHandler Contact.RefreshInvoiceContactObject, AddressOf RefreshContactObjectIfNecessary
	End Sub

	Public Overrides Property DataSource As Object
		Get
			Return InvoiceTable
		End Get
		Set(value As Object)
			' The payment, balance and sales-tax caches are not reset here.
			InvoiceTable = value
			_contactObject = Nothing
			_LineItems = Nothing
			_LineItemsArchive = Nothing
			_expenseItems = Nothing
			_mileageItems = Nothing
			_TimeCards = Nothing
			_TimeCardsBeforeEdit = Nothing
			_lateCharges = Nothing
		End Set
	End Property

	Private _TimeCardsBeforeEdit As List(Of TimeCard)

	Public ReadOnly Property TimeCardsBeforeEdit As List(Of TimeCard)
		Get
			' With no stored snapshot, the current time cards are listed on every read and the
			' result is not cached.
			Return If(_TimeCardsBeforeEdit, InvoiceTimeCards.ToList)
		End Get
	End Property

	Private _NeedsNumber As Boolean

	Public Property NeedsNumber As Boolean
		Get
			Return _NeedsNumber
		End Get
		Set(value As Boolean)
			_NeedsNumber = value
		End Set
	End Property

	Public ReadOnly Property ContactObject As Contact
		Get
			' An ID of 0 or less returns Nothing and leaves the cache empty, so a later read tries
			' again.
			If _contactObject Is Nothing Then
				If ContactID > 0 Then
					_contactObject = Contact.Get(ContactID)
				End If
			End If
			Return _contactObject
		End Get
	End Property

	Public Property InvoiceTable As tblInvoice
		Get
			Return _InvoiceTable
		End Get
		Set(value As tblInvoice)
			_InvoiceTable = value
		End Set
	End Property

	Public Overrides ReadOnly Property Identity As Integer
		Get
			Return InvoiceID
		End Get
	End Property

	Public Property InvoiceID As Integer
		Get
			Return nz(InvoiceTable.fldInvoiceID, 0)
		End Get
		Set(value As Integer)
			InvoiceTable.fldInvoiceID = value
			' Any nonzero ID counts as True, so assigning a real ID reloads the late charges for
			' that invoice.
			If value Then RefreshLateCharges()
		End Set
	End Property

	Public Property ContactID As Integer
		Get
			Return nz(InvoiceTable.fldInvoiceContactID, 0)
		End Get
		Set(value As Integer)
			If value <> ContactID Then
				InvoiceTable.fldInvoiceContactID = value
				' ContactID already reads the new value here, because the column was written on
				' the line before.
				_contactObject = Contact.Get(ContactID)
				CreateAddressBlock(ContactID)
			End If
		End Set
	End Property

	Public ReadOnly Property ContactCompanyID As Integer
		Get
			Return GetContactCompanyID(ContactID)
		End Get
	End Property


	Public Property InvoiceNumber As Integer
		Get
			Return nz(InvoiceTable.fldInvoiceNumber, 0)
		End Get
		Set(value As Integer)
			' Only a real change marks the invoice as numbered; assigning the same number leaves
			' NeedsNumber as it was.
			If InvoiceNumber <> value Then
				NeedsNumber = False
				InvoiceTable.fldInvoiceNumber = value
			End If
		End Set
	End Property

	Public Property InvoiceDate As Date
		Get
			' A null date becomes NullDate, and the time part is always dropped.
			Return nz(InvoiceTable.fldInvoiceDate, NullDate).Date()
		End Get
		Set(value As Date)
			' The old date is captured before the write so the change can be detected afterwards.
			Dim oldInvoiceDate As Date = InvoiceDate

			InvoiceTable.fldInvoiceDate = value.Date
			If oldInvoiceDate <> value Then
				If LateChargeEnable Then CalculateLateFee()
				_CurrentPayments = Nothing
				_PreviousBalance = Nothing
			End If
		End Set
	End Property

	Public ReadOnly Property InvoiceDateString As String
		Get
			Return InvoiceDate.ToShortDateString
		End Get
	End Property

	Public Property Reconciled As Boolean
		Get
			Return nz(InvoiceTable.fldInvoiceReconciled, False)
		End Get
		Set(value As Boolean)
			If Reconciled <> value OrElse Not InvoiceTable.fldInvoiceReconciled.HasValue Then
				InvoiceTable.fldInvoiceReconciled = value
			End If
		End Set
	End Property

	Public Property SummaryAmount As Double
		Get
			Return Math.Round(nz(InvoiceTable.fldInvoiceSummaryAmount, 0), 2)
		End Get
		Set(value As Double)
			value = Math.Round(value, 2)

			' The HasValue check makes sure a null column is written even when the new value
			' equals the default of 0.
			If value <> SummaryAmount OrElse Not InvoiceTable.fldInvoiceSummaryAmount.HasValue Then
				InvoiceTable.fldInvoiceSummaryAmount = CDec(value)

				' For example, setting 150 on an invoice with no time cards and no loaded line
				' items sets Amount to 150 and builds line items; if exactly one line item is
				' loaded, that item takes the 150 instead.
				If value <> 0 AndAlso InvoiceTimeCards.Count = 0 AndAlso (_LineItems Is Nothing OrElse _LineItems.Count = 0) Then
					Amount = value
					UpdateOrAddLineItems()
				ElseIf _LineItems IsNot Nothing AndAlso _LineItems.Count = 1 Then
					_LineItems(0).Amount = value
				End If

				ValidateSalesTax()
				ValidateAmount()
				UpdatePortal2Invoice = True
			End If
		End Set
	End Property

	Public Property Amount As Double
		Get
			Return Math.Round(nz(InvoiceTable.fldInvoiceAmount, 0), 2)
		End Get
		Set(value As Double)
			value = Math.Round(value, 2)
			' Amounts are kept to cents, and ValidateBalance runs only on a real change.
			If value <> Amount OrElse Not InvoiceTable.fldInvoiceAmount.HasValue Then
				InvoiceTable.fldInvoiceAmount = CDec(value)
				ValidateBalance()
			End If
		End Set
	End Property

	Public Property AmountString As String
		Get
			Return Amount.ToString("c2")
		End Get
		Set(value As String)
			' For example, "$1,234.50" becomes "1234.50" and then 1234.5; text that won't parse
			' leaves smartAmount at the current Amount, so nothing changes.
			Dim smartString As String = value.Replace("$", "").Replace(",", "")
			Dim smartAmount As Double = Amount
			Try
				smartAmount = Double.Parse(smartString)

			Catch ex As Exception
			End Try



			If Amount <> smartAmount Then
				Amount = smartAmount
			End If
		End Set
	End Property

	Public Property FinanceChargeAmount As Double
		Get
			' Existing late charges take precedence over the stored column. Otherwise the sign is
			' forced: a credit memo never shows a positive charge and other invoices never show a
			' negative one, so a stored -12.5 reads as 0 on a normal invoice but as -12.5 on a
			' credit memo.
			If LateCharges.Any Then
				Return LateCharges.TotalLateFees
			ElseIf IsCreditMemo Then
				If Math.Round(nz(InvoiceTable.fldFinanceChargeAmount, 0), 2) > 0 Then
					Return 0
				Else
					Return Math.Round(nz(InvoiceTable.fldFinanceChargeAmount, 0), 2)
				End If
			ElseIf Math.Round(nz(InvoiceTable.fldFinanceChargeAmount, 0), 2) < 0 Then
				Return 0
			Else
				Return Math.Round(nz(InvoiceTable.fldFinanceChargeAmount, 0), 2)
			End If
		End Get
		Set(value As Double)
			' The sign is normalized the same way the getter reads it, so on a credit memo 25
			' becomes -25, and on other invoices -25 becomes 25.
			If IsCreditMemo Then
				If value > 0 Then value *= -1
				value = Math.Round(value, 2)
			Else
				If value < 0 Then value *= -1
				value = Math.Round(value, 2)
			End If

			' The early exit needs both the computed value and the stored column to match already.
			If value = FinanceChargeAmount AndAlso InvoiceTable.fldFinanceChargeAmount IsNot Nothing AndAlso
				InvoiceTable.fldFinanceChargeAmount = value Then Exit Property

			' The late charges are rescaled and saved at once, before the row itself is written.
			If LateCharges.Any AndAlso LateCharges.TotalLateFees <> value Then
				LateCharges.AdjustLateChargesToAmount(value)
				LateCharges.Save()
			End If

			InvoiceTable.fldFinanceChargeAmount = value
			HasLateCharge = Not value = 0
			ValidateBalance()
		End Set
	End Property

	Public Property FinanceChargeIsFlatFee As Boolean
		Get
			Return nz(InvoiceTable.FinanceChargeIsFlatFee, 0)
		End Get
		Set(value As Boolean)
			If FinanceChargeIsFlatFee <> value Then
				InvoiceTable.FinanceChargeIsFlatFee = value
				HasChanged = True
			End If
		End Set
	End Property

	Private _lateCharges As InvoiceLateChargeManager
	Public Property LateCharges As InvoiceLateChargeManager
		Get
			' An unsaved invoice keeps one manager for its contact, so what is done to it holds
			' until the invoice is saved. Its charges are not stored, and the first read after
			' the save loads the saved invoice's own.
			If InvoiceID = 0 Then
				If _lateCharges Is Nothing OrElse _lateCharges.ContactID <> ContactID Then _lateCharges = New InvoiceLateChargeManager(ContactID, ContactCompanyID)
				Return _lateCharges
			End If

			' Once saved, the charges are loaded for this invoice ID; flat-fee charges are scaled
			' to the stored finance charge.
			If _lateCharges Is Nothing OrElse _lateCharges.InvoiceID <> InvoiceID Then
				_lateCharges = New InvoiceLateChargeManager(Me)

				If _lateCharges.IsFlatFeeCalculated Then _lateCharges.AdjustLateChargesToAmount(nz(InvoiceTable.fldFinanceChargeAmount, 0))
			End If
			Return _lateCharges
		End Get
		Set(value As InvoiceLateChargeManager)
			' Moves the given charges onto this invoice and deletes the old manager's charges. The
			' total is written straight to the column, so HasLateCharge and ValidateBalance are
			' not run.
			value.InvoiceID = Me.InvoiceID
			For Each charge In value
				charge.InvoiceID = value.InvoiceID
			Next
			If _lateCharges IsNot Nothing Then _lateCharges.DeleteAll()
			_lateCharges = value
			InvoiceTable.fldFinanceChargeAmount = value.TotalLateFees
		End Set
	End Property

	Public Sub RefreshLateCharges()
		' Clearing the cache makes the getter rebuild the charges; the setter then stores their
		' total, sets HasLateCharge and revalidates the balance.
		_lateCharges = Nothing
		FinanceChargeAmount = LateCharges.TotalLateFees
	End Sub

	Public Property InvoiceTypeNew As InvoiceManager.InvoiceType
		Get
			' A null or zero type reads as Summary_Invoice.
			Dim value As Object = nz(InvoiceTable.fldInvoiceTypeNewID, InvoiceManager.InvoiceType.Summary_Invoice)
			If value = 0 Then value = InvoiceManager.InvoiceType.Summary_Invoice

			' This queries the time-card table on every read; with no time cards, any type other
			' than Custom_Invoice or Credit_Memo reads as Summary_Invoice.
			If DCount("fldTimeCardID", "tblTimeCard", "fldTimeCardInvoiceID = " & Me.InvoiceID) = 0 AndAlso
				    value <> InvoiceManager.InvoiceType.Custom_Invoice AndAlso value <> InvoiceManager.InvoiceType.Credit_Memo Then
				value = InvoiceManager.InvoiceType.Summary_Invoice
			End If

			Return CInt(value)
		End Get
		Set(value As InvoiceManager.InvoiceType)
			' The old type comes through the getter, so it already reflects the time-card rule
			' above.
			Dim oldInvoiceType As InvoiceManager.InvoiceType = Me.InvoiceTypeNew
			InvoiceTable.fldInvoiceTypeNewID = value

			' A null or zero level of detail is given a default whenever the type is set.
			If nz(InvoiceTable.fldInvoiceLevelofDetail, 0) = 0 Then
				InvoiceTable.fldInvoiceLevelofDetail = 256
			End If

			If value <> oldInvoiceType Then
				RaiseEvent InvoiceTypeChanged(oldInvoiceType, value)
			End If
		End Set
	End Property

	Public Property PrintInvoiceNumber As Boolean
		Get
			Return nz(InvoiceTable.fldInvoicePrintInvoiceNumber, False)
		End Get
		Set(value As Boolean)
			If PrintInvoiceNumber <> value OrElse Not InvoiceTable.fldInvoicePrintInvoiceNumber.HasValue Then
				InvoiceTable.fldInvoicePrintInvoiceNumber = value
			End If
		End Set
	End Property

	Public Property IncludeBillingHeading As Boolean
		Get
			Return nz(InvoiceTable.fldInvoiceIncludeBillingHeading, False)
		End Get
		Set(value As Boolean)
			If IncludeBillingHeading <> value OrElse Not InvoiceTable.fldInvoiceIncludeBillingHeading.HasValue Then InvoiceTable.fldInvoiceIncludeBillingHeading = value
		End Set
	End Property

	Public Property BillingHeading As String
		Get
			Return nz(InvoiceTable.fldInvoiceBillingHeading, "")
		End Get
		Set(value As String)
			' A null heading reads as "", so assigning "" to a null column writes nothing.
			If BillingHeading <> value Then
				InvoiceTable.fldInvoiceBillingHeading = value
			End If
		End Set
	End Property


#Region " Error List"

	Private errorStack As New List(Of String)


#End Region

#Region "Functions needed for the Report RDLC"

	Private balanceToday As Boolean? = Nothing

	Private includeRetainer As Boolean? = Nothing

	Private dtDate As Date? = Nothing

	''' <summary>
	''' The SummaryAmount setter sets this flag on every real change.
	''' </summary>
	Public UpdatePortal2Invoice As Boolean = False

	Public Shared Event UpdateInvoiceToPortal2 As UpdateInvoiceToPortal2EventHandler
#End Region

End Class
