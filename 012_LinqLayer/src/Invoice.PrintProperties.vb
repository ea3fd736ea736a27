' Exposes the invoice's print layout, billing text, company address, discount, expense, status and
' late-charge settings as typed properties over the columns of InvoiceTable, the row object this
' partial class shares with its other parts. Each getter reads a nullable column through
' Utility.nz with a fallback value, so callers see a plain String, Boolean or number. Each setter
' compares the new value with what the getter reports and writes only on a difference, so
' unchanged assignments leave the row alone. Most Boolean and numeric setters also write when the
' column is still Nothing, which stores the default explicitly. Setters for money-related values
' then call ValidateSalesTax, ValidateBalance, ValidateAmount or ValidateStatus so that dependent
' figures follow the change.
Imports Microsoft.VisualBasic.Strings
Imports Otp.Booking
Imports System.Data.Linq.SqlClient

Partial Public Class Invoice
    Inherits ManagedDTO

#Region " Properties "

#Region " Public Properties "

    ''' <summary>
    ''' Billing description, always handed out and stored as RTF text, so that plain text saved by
    ''' older code and RTF saved here read the same way.
    ''' </summary>
    Public Property BillingDesc As String
        Get

            ' When the stored text is not RTF, the getter converts it on every read and does not
            ' write the converted form back, so the column keeps the plain text until the setter
            ' runs.
            If Utility.IsTextRTF(Utility.nz(InvoiceTable.fldInvoiceBillingDesc, "")) Then
                Return Utility.nz(InvoiceTable.fldInvoiceBillingDesc, "")
            Else
                Return Utility.ConvertToRTF(Utility.nz(InvoiceTable.fldInvoiceBillingDesc, ""), "", 0.0F)
            End If

        End Get
        Set(value As String)

            ' The incoming value is brought into RTF form before it is compared, because the
            ' getter also returns RTF; comparing plain input with RTF output would always differ.
            Dim valueRtf As String = value

            If Not Utility.IsTextRTF(value) Then
                valueRtf = Utility.ConvertToRTF(value, "", 0.0F)
            End If

            ' Only writes when the RTF forms differ, so assigning the same text again, whether
            ' plain or RTF, does not touch the row.
            If BillingDesc <> valueRtf Then
                InvoiceTable.fldInvoiceBillingDesc = valueRtf
            End If

        End Set
    End Property

    ''' <summary>
    ''' The Is Nothing test matters because the getter reports False for a null column; without it,
    ''' assigning False to a null column would leave it Nothing. The same pattern recurs in the
    ''' Boolean and numeric setters below.
    ''' </summary>
    Public Property IncludeBillingClosing As Boolean
        Get
            Return Utility.nz(InvoiceTable.fldInvoiceIncludeBillingClosing, False)
        End Get
        Set(value As Boolean)
            If value <> IncludeBillingClosing OrElse InvoiceTable.fldInvoiceIncludeBillingClosing Is Nothing Then
                InvoiceTable.fldInvoiceIncludeBillingClosing = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' String setters have no Is Nothing test: assigning "" to a null column writes nothing,
    ''' because the getter already reports the fallback "" and the comparison finds no change.
    ''' </summary>
    Public Property BillingClosing As String
        Get
            Return Utility.nz(InvoiceTable.fldInvoiceBillingClosing, "")
        End Get
        Set(value As String)
            If BillingClosing <> value Then
                InvoiceTable.fldInvoiceBillingClosing = value
            End If
        End Set
    End Property

    Public Property ToBePrinted As Boolean
        Get
            Return Utility.nz(InvoiceTable.fldInvoiceToBePrinted, False)
        End Get
        Set(value As Boolean)
            If value <> ToBePrinted OrElse InvoiceTable.fldInvoiceToBePrinted Is Nothing Then
                InvoiceTable.fldInvoiceToBePrinted = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Company name shown on the invoice, falling back to the contact's company when the invoice
    ''' stores none.
    ''' </summary>
    Public Property CompanyName As String
        Get
            Dim sCompanyName As String
            sCompanyName = ""
            sCompanyName = Utility.nz(InvoiceTable.fldInvoiceCompanyName, "")
            ' The lookup runs only when the stored name is empty and a contact is set; ContactID 0
            ' means no contact, so the result stays "".
            If (sCompanyName = "" And ContactID <> 0) Then
                sCompanyName = Utility.GetCompanyName(ContactID)
            End If
            Return sCompanyName
        End Get
        Set(value As String)

            ' The comparison goes through the getter, lookup included, so assigning the name that
            ' Utility.GetCompanyName already returns leaves the stored column empty and the name
            ' keeps following the contact.
            If CompanyName <> value Then
                InvoiceTable.fldInvoiceCompanyName = value
            End If

        End Set
    End Property

    Public Property CompanyAddressLine1 As String
        Get
            Return Utility.nz(InvoiceTable.fldInvoiceCompanyAddressLine1, "")
        End Get
        Set(value As String)

            If CompanyAddressLine1 <> value Then
                InvoiceTable.fldInvoiceCompanyAddressLine1 = value
            End If

        End Set
    End Property

    Public Property CompanyAddressLine2 As String
        Get
            Return Utility.nz(InvoiceTable.fldInvoiceCompanyAddressLine2, "")
        End Get
        Set(value As String)

            If CompanyAddressLine2 <> value Then
                InvoiceTable.fldInvoiceCompanyAddressLine2 = value
            End If

        End Set
    End Property

    Public Property CompanyCity As String
        Get
            Return Utility.nz(InvoiceTable.fldInvoiceCompanyCity, "")
        End Get
        Set(value As String)

            If CompanyCity <> value Then
                InvoiceTable.fldInvoiceCompanyCity = value
            End If

        End Set
    End Property

    ''' <summary>
    ''' fldinvoiceCompanyState differs from other column names only in letter case; Visual Basic
    ''' identifiers are case-insensitive, so this is the same member whichever spelling is used.
    ''' </summary>
    Public Property CompanyState As String
        Get
            Return Utility.nz(InvoiceTable.fldinvoiceCompanyState, "")
        End Get
        Set(value As String)

            If CompanyState <> value Then
                InvoiceTable.fldinvoiceCompanyState = value
            End If

        End Set
    End Property

    Public Property CompanyZip As String
        Get
            Return Utility.nz(InvoiceTable.fldinvoicecompanyZip, "")
        End Get
        Set(value As String)

            If CompanyZip <> value Then
                InvoiceTable.fldinvoicecompanyZip = value
            End If

        End Set
    End Property

    Public Property BillingAddress As String
        Get
            Return Utility.nz(InvoiceTable.fldInvoiceBillingAddress, "")
        End Get
        Set(value As String)

            If BillingAddress <> value Then
                InvoiceTable.fldInvoiceBillingAddress = value
            End If

        End Set
    End Property

    ''' <summary>
    ''' Status of the invoice; a null column reads as In_Process.
    ''' </summary>
    Public Property InvoiceStatus As InvoiceManager.InvoiceStatus
        Get
            ' The column holds an integer, so the enum fallback is passed through CInt and the
            ' result converts back to the enum on return.
            Return CInt(Utility.nz(InvoiceTable.fldInvoiceStatusID, InvoiceManager.InvoiceStatus.In_Process))
        End Get
        Set(value As InvoiceManager.InvoiceStatus)
            If value <> Me.InvoiceStatus OrElse InvoiceTable.fldInvoiceStatusID Is Nothing Then
                ' LegacyTaxRequired is captured before the write so the code can tell afterwards
                ' whether the status change altered it.
                Dim changeTax As Boolean = LegacyTaxRequired
                ' A zero-total invoice cannot be marked Partial_Paid or Paid_In_Full: for example,
                ' with Invoice_Total = 0 and value Paid_In_Full the column keeps its old status.
                ' Every other combination is written.
                If (Invoice_Total = 0 AndAlso (value = InvoiceManager.InvoiceStatus.Partial_Paid OrElse value = InvoiceManager.InvoiceStatus.Paid_In_Full)) = False Then
                    InvoiceTable.fldInvoiceStatusID = value
                End If
                ' Sales tax is revalidated only when the status change flipped LegacyTaxRequired;
                ' a skipped write leaves it unchanged, so no revalidation follows.
                If changeTax <> LegacyTaxRequired Then
                    ValidateSalesTax()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer view of InvoiceStatus, kept for callers that still pass numeric IDs.
    ''' </summary>
    <Obsolete("Use InvoiceStatus instead.")>
    Public Property InvoiceStatusID As Integer
        Get
            Return Me.InvoiceStatus
        End Get
        Set(value As Integer)
            ' Routing through InvoiceStatus means the zero-total rule and the sales-tax
            ' revalidation also apply to numeric assignments.
            If Me.InvoiceStatusID <> value Then
                Me.InvoiceStatus = value
            End If
        End Set
    End Property

    Public Property PrintOnLetterhead As Boolean
        Get
            Return Utility.nz(InvoiceTable.fldInvoicePrintOnLetterhead, False)
        End Get
        Set(value As Boolean)
            If value <> PrintOnLetterhead OrElse InvoiceTable.fldInvoicePrintOnLetterhead Is Nothing Then
                InvoiceTable.fldInvoicePrintOnLetterhead = value
            End If
        End Set
    End Property

    Public Property TotalLineDescription As String
        Get
            Return Utility.nz(InvoiceTable.fldInvoiceTotalLineDescription, "")
        End Get
        Set(value As String)
            If TotalLineDescription <> value Then
                InvoiceTable.fldInvoiceTotalLineDescription = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Computed, not stored: for example Invoice_Total 500 with 200 of applied payments gives 300.
    ''' Compare BalanceTotal, which is a stored column.
    ''' </summary>
    Public ReadOnly Property Balance As Double
        Get
            Return Me.Invoice_Total - Me.AppliedPaymentsAmount
        End Get
    End Property

    ''' <summary>
    ''' Marks the invoice for selection in a payment step; stored as a plain flag with no
    ''' validation.
    ''' </summary>
    Public Property SelectForPayment As Boolean
        Get
            Return Utility.nz(InvoiceTable.fldInvoiceSelectForPayment, False)
        End Get
        Set(value As Boolean)
            If value <> SelectForPayment OrElse InvoiceTable.fldInvoiceSelectForPayment Is Nothing Then
                InvoiceTable.fldInvoiceSelectForPayment = value
            End If
        End Set
    End Property

    Public Property DiscountDescription As String
        Get
            Return Utility.nz(InvoiceTable.fldInvoiceDiscountDesc, "")
        End Get
        Set(value As String)
            If DiscountDescription <> value Then
                InvoiceTable.fldInvoiceDiscountDesc = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Discount is kept as a non-positive amount rounded to cents, so adding it to the total
    ''' reduces the total.
    ''' </summary>
    Public Property Discount As Double
        Get
            ' A positive stored value, rounded to two places, is reported as 0, so a wrongly
            ' signed row never increases the total; zero or negative values come back rounded.
            If Math.Round(Utility.nz(InvoiceTable.fldInvoiceDiscount, 0), 2) > 0 Then Return 0 Else Return Math.Round(Utility.nz(InvoiceTable.fldInvoiceDiscount, 0), 2)
        End Get
        Set(value As Double)

            ' Callers may pass the discount as a positive number; it is negated here, so 15.5 and
            ' -15.5 both store -15.5.
            If value > 0 Then value = value * -1

            ' Rounding before the comparison keeps values that differ only past the cent from
            ' counting as a change.
            value = Math.Round(value, 2)

            ' The column is a nullable Decimal, so the Double value converts on assignment; the Is
            ' Nothing test stores an explicit 0 on a new row.
            If value <> Discount OrElse CType(InvoiceTable.fldInvoiceDiscount, Decimal?) Is Nothing Then
                InvoiceTable.fldInvoiceDiscount = value
                ' Tax is revalidated before the balance so the balance check sees the tax that
                ' matches the new discount.
                ValidateSalesTax()
                ValidateBalance()
            End If

        End Set
    End Property

    ''' <summary>
    ''' Whether expenses are billed on this invoice; switching it also resets ExpenseOverride and,
    ''' when turned off, the override amount.
    ''' </summary>
    Public Property IncludeExpense As Boolean
        Get
            Return Utility.nz(InvoiceTable.fldInvoiceIncludeExpense, False)
        End Get
        Set(value As Boolean)
            If value <> IncludeExpense OrElse InvoiceTable.fldInvoiceIncludeExpense Is Nothing Then
                ' The flag is written before ExpenseOverride is set, because the ExpenseOverride
                ' setter reads IncludeExpense and forces 2 when it is False.
                InvoiceTable.fldInvoiceIncludeExpense = value
                ' Turning expenses off sets the override to 2 and clears the amount; since
                ' ExpenseOverrideAmount validates on change, ValidateAmount can run twice in one
                ' assignment.
                If Not value Then
                    ExpenseOverride = 2
                    ExpenseOverrideAmount = 0
                Else
                    ExpenseOverride = 1
                End If
                ' Recalculates the invoice amount once the expense settings are consistent.
                ValidateAmount()
            End If
        End Set
    End Property

    Public Property ShowSubtotal As Boolean
        Get
            Return Utility.nz(InvoiceTable.fldInvoiceShowSubtotal, False)
        End Get
        Set(value As Boolean)
            If value <> ShowSubtotal OrElse InvoiceTable.fldInvoiceShowSubtotal Is Nothing Then
                InvoiceTable.fldInvoiceShowSubtotal = value
            End If
        End Set
    End Property

    Public Property PrintAging As Boolean
        Get
            Return Utility.nz(InvoiceTable.fldInvoicePrintAging, False)
        End Get
        Set(value As Boolean)
            If value <> PrintAging OrElse InvoiceTable.fldInvoicePrintAging Is Nothing Then
                InvoiceTable.fldInvoicePrintAging = value
            End If
        End Set
    End Property

    Public Property PrintPreviousBalancePayment As Boolean
        Get
            Return Utility.nz(InvoiceTable.fldInvoicePrintPrevBalancePayment, False)
        End Get
        Set(value As Boolean)
            If value <> PrintPreviousBalancePayment OrElse InvoiceTable.fldInvoicePrintPrevBalancePayment Is Nothing Then
                InvoiceTable.fldInvoicePrintPrevBalancePayment = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Label texts for the previous-balance, payment and total-balance-due lines; stored as entered
    ''' with no conversion.
    ''' </summary>
    Public Property lblPreviousBalanceDesc As String
        Get
            Return Utility.nz(InvoiceTable.fldInvoiceLblPreviousBalanceDesc, "")
        End Get
        Set(value As String)
            If lblPreviousBalanceDesc <> value Then
                InvoiceTable.fldInvoiceLblPreviousBalanceDesc = value
            End If
        End Set
    End Property

    Public Property lblPaymentDesc As String
        Get
            Return Utility.nz(InvoiceTable.fldInvoiceLblPaymentDesc, "")
        End Get
        Set(value As String)
            If lblPaymentDesc <> value Then
                InvoiceTable.fldInvoiceLblPaymentDesc = value
            End If
        End Set
    End Property

    Public Property lblTotalBalanceDueDesc As String
        Get
            Return Utility.nz(InvoiceTable.fldInvoiceLblTotalBalanceDueDesc, "")
        End Get
        Set(value As String)
            If lblTotalBalanceDueDesc <> value Then
                InvoiceTable.fldInvoiceLblTotalBalanceDueDesc = value
            End If
        End Set
    End Property

    Public Property IncludeLine As Boolean
        Get
            Return Utility.nz(InvoiceTable.fldInvoiceIncludeLine, False)
        End Get
        Set(value As Boolean)
            If value <> IncludeLine OrElse InvoiceTable.fldInvoiceIncludeLine Is Nothing Then
                InvoiceTable.fldInvoiceIncludeLine = value
            End If
        End Set
    End Property

    Public Property DblUnderline As Boolean
        Get
            Return Utility.nz(InvoiceTable.fldInvoiceDblUnderline, False)
        End Get
        Set(value As Boolean)
            If value <> DblUnderline OrElse InvoiceTable.fldInvoiceDblUnderline Is Nothing Then
                InvoiceTable.fldInvoiceDblUnderline = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other getters, a null column is replaced by "" in the row itself, so merely
    ''' reading FontType changes the row.
    ''' </summary>
    Public Property FontType As String
        Get
            If InvoiceTable.fldInvoiceFontType Is Nothing Then
                InvoiceTable.fldInvoiceFontType = ""
            End If
            Return InvoiceTable.fldInvoiceFontType
        End Get
        Set(value As String)
            If FontType <> value Then
                InvoiceTable.fldInvoiceFontType = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter has no Is Nothing test, so assigning 0 to a null column writes nothing and it
    ''' keeps reading as 0.
    ''' </summary>
    Public Property FontSize As Integer
        Get
            Return Utility.nz(InvoiceTable.fldinvoiceFontSize, 0)
        End Get
        Set(value As Integer)
            If value <> FontSize Then
                InvoiceTable.fldinvoiceFontSize = value
            End If
        End Set
    End Property

    Public Property SuppressPennies As Boolean
        Get
            Return Utility.nz(InvoiceTable.fldInvoiceSupressPennies, False)
        End Get
        Set(value As Boolean)
            If value <> SuppressPennies OrElse InvoiceTable.fldInvoiceSupressPennies Is Nothing Then
                InvoiceTable.fldInvoiceSupressPennies = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Amount used in place of the calculated expenses; a change revalidates tax and amount, in
    ''' that order.
    ''' </summary>
    Public Property ExpenseOverrideAmount As Double
        Get
            Return Utility.nz(InvoiceTable.fldInvoiceExpenseOverrideAmount, 0)
        End Get
        Set(value As Double)
            ' The CType to a nullable Decimal is needed for the Is Nothing test because the column
            ' is compared as a Decimal while the property works in Double.
            If value <> ExpenseOverrideAmount OrElse CType(InvoiceTable.fldInvoiceExpenseOverrideAmount, Decimal?) Is Nothing Then
                InvoiceTable.fldInvoiceExpenseOverrideAmount = value
                ValidateSalesTax()
                ValidateAmount()
            End If
        End Set
    End Property

    Public Property ExpenseOverrideDesc As String
        Get
            Return Utility.nz(InvoiceTable.fldInvoiceExpenseOverrideDesc, "")
        End Get
        Set(value As String)
            If ExpenseOverrideDesc <> value Then
                InvoiceTable.fldInvoiceExpenseOverrideDesc = value
            End If
        End Set
    End Property

    Public Property DateSortedHideHours As Boolean
        Get
            Return Utility.nz(InvoiceTable.fldDateSortedHideHours, False)
        End Get
        Set(value As Boolean)
            If value <> DateSortedHideHours OrElse InvoiceTable.fldDateSortedHideHours Is Nothing Then
                InvoiceTable.fldDateSortedHideHours = value
            End If
        End Set
    End Property

    Public Property DateSortedHideStaff As Boolean
        Get
            Return Utility.nz(InvoiceTable.fldDateSortedHideStaff, False)
        End Get
        Set(value As Boolean)
            If value <> DateSortedHideStaff OrElse InvoiceTable.fldDateSortedHideStaff Is Nothing Then
                InvoiceTable.fldDateSortedHideStaff = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer code stored in a nullable Short column; the values written by IncludeExpense are 1
    ''' and 2.
    ''' </summary>
    Public Property ExpenseOverride As Integer
        Get
            Return Utility.nz(InvoiceTable.fldExpenseOverride, 0)
        End Get
        Set(value As Integer)

            ' While IncludeExpense is False, any assigned value becomes 2, so the code stays at 2
            ' until expenses are turned on again.
            If Not IncludeExpense Then
                value = 2
            End If

            ' A change revalidates sales tax only; the amount is recalculated by the callers
            ' IncludeExpense and ExpenseOverrideAmount.
            If value <> ExpenseOverride OrElse CType(InvoiceTable.fldExpenseOverride, Short?) Is Nothing Then
                InvoiceTable.fldExpenseOverride = value
                ValidateSalesTax()
            End If

        End Set
    End Property

    Public Property InvoiceGLID As Integer
        Get
            Return Utility.nz(InvoiceTable.fldInvoiceGLID, 0)
        End Get
        Set(value As Integer)
            If value <> InvoiceGLID OrElse InvoiceTable.fldInvoiceGLID Is Nothing Then
                InvoiceTable.fldInvoiceGLID = value
            End If
        End Set
    End Property

    Public Property UseLetterheadGraphic As Boolean
        Get
            Return Utility.nz(InvoiceTable.fldInvoiceUseLetterheadGraphic, False)
        End Get
        Set(value As Boolean)
            If value <> UseLetterheadGraphic OrElse InvoiceTable.fldInvoiceUseLetterheadGraphic Is Nothing Then
                InvoiceTable.fldInvoiceUseLetterheadGraphic = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text printed in place of a zero amount, limited to 20 characters.
    ''' </summary>
    Public Property ZeroAmountDesc As String
        Get
            Return Utility.nz(InvoiceTable.fldinvoiceZeroAmountDesc, "")
        End Get
        Set(value As String)

            ' Longer input is cut, not rejected: a 25-character text keeps its first 20
            ' characters. The truncated value is what gets compared and stored.
            If value.Length > 20 Then
                value = Left(value, 20)
            End If

            If value <> ZeroAmountDesc Then
                InvoiceTable.fldinvoiceZeroAmountDesc = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored balance total, always rounded to cents on read and write.
    ''' </summary>
    Public Property BalanceTotal As Double
        Get
            Return Math.Round(Utility.nz(InvoiceTable.fldinvoiceBalanceTotal, 0), 2)
        End Get
        Set(value As Double)
            ' Rounded before comparing, so 10.004 and 10.00 count as the same value and cause no
            ' write.
            value = Math.Round(value, 2)
            If value <> BalanceTotal OrElse CType(InvoiceTable.fldinvoiceBalanceTotal, Decimal?) Is Nothing Then
                InvoiceTable.fldinvoiceBalanceTotal = Math.Round(value, 2)
                ' A new balance can change the invoice status, so ValidateStatus runs right after
                ' the write.
                ValidateStatus()
                ' Raises the UpdatePortal2Invoice flag whenever the balance actually changes,
                ' including the first write to a null column.
                UpdatePortal2Invoice = True
            End If
        End Set
    End Property

    Public Property DefaultPrintHours As Boolean
        Get
            Return Utility.nz(InvoiceTable.fldInvoiceDefaultPrintHours, False)
        End Get
        Set(value As Boolean)
            If value <> DefaultPrintHours OrElse InvoiceTable.fldInvoiceDefaultPrintHours Is Nothing Then
                InvoiceTable.fldinvoiceDefaultPrintHours = value
            End If
        End Set
    End Property

    Public Property DefaultPrintStaff As Boolean
        Get
            Return Utility.nz(InvoiceTable.fldInvoiceDefaultPrintStaff, False)
        End Get
        Set(value As Boolean)
            If value <> DefaultPrintStaff OrElse InvoiceTable.fldinvoiceDefaultPrintStaff Is Nothing Then
                InvoiceTable.fldinvoiceDefaultPrintStaff = value
            End If
        End Set
    End Property

    Public Property DefaultPrintRates As Boolean
        Get
            Return Utility.nz(InvoiceTable.fldinvoiceDefaultPrintRates, False)
        End Get
        Set(value As Boolean)
            If value <> DefaultPrintRates OrElse InvoiceTable.fldinvoiceDefaultPrintRates Is Nothing Then
                InvoiceTable.fldinvoiceDefaultPrintRates = value
            End If
        End Set
    End Property

    Public Property DefaultPrintColumns As Boolean
        Get
            Return Utility.nz(InvoiceTable.fldinvoiceDefaultPrintColumns, False)
        End Get
        Set(value As Boolean)
            If value <> DefaultPrintColumns OrElse InvoiceTable.fldinvoiceDefaultPrintColumns Is Nothing Then
                InvoiceTable.fldinvoiceDefaultPrintColumns = value
            End If
        End Set
    End Property

    Public Property DateSortedHideRate As Boolean
        Get
            Return Utility.nz(InvoiceTable.fldDateSortedHideRate, False)
        End Get
        Set(value As Boolean)
            If value <> DateSortedHideRate OrElse InvoiceTable.fldDateSortedHideRate Is Nothing Then
                InvoiceTable.fldDateSortedHideRate = value
            End If
        End Set
    End Property

    Public Property LetterShowRates As Boolean
        Get
            Return Utility.nz(InvoiceTable.fldLetterShowRates, False)
        End Get
        Set(value As Boolean)
            If value <> LetterShowRates OrElse InvoiceTable.fldLetterShowRates Is Nothing Then
                InvoiceTable.fldLetterShowRates = value
            End If
        End Set
    End Property

    Public Property UnderlineTotal As Boolean
        Get
            Return Utility.nz(InvoiceTable.fldInvoiceUnderlineTotal, False)
        End Get
        Set(value As Boolean)
            If value <> UnderlineTotal OrElse InvoiceTable.fldInvoiceUnderlineTotal Is Nothing Then
                InvoiceTable.fldInvoiceUnderlineTotal = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Total-line caption used alongside TotalLineDescription; stored without conversion.
    ''' </summary>
    Public Property TotalLineDescriptionExp As String
        Get
            Return Utility.nz(InvoiceTable.fldInvoiceTotalLineDescriptionExp, "")
        End Get
        Set(value As String)
            If TotalLineDescriptionExp <> value Then
                InvoiceTable.fldInvoiceTotalLineDescriptionExp = value
            End If
        End Set
    End Property

    Public Property DefaultLongWorkCodes As Boolean
        Get
            Return Utility.nz(InvoiceTable.fldInvoiceDefaultLongWorkCodes, False)
        End Get
        Set(value As Boolean)
            If value <> DefaultLongWorkCodes OrElse InvoiceTable.fldInvoiceDefaultLongWorkCodes Is Nothing Then
                InvoiceTable.fldinvoiceDefaultLongWorkCodes = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Detail level used when printing; a Summary_Invoice type always reports Summary_Detail
    ''' whatever the column holds.
    ''' </summary>
    Public Property LevelOfDetail As InvoiceManager.InvoiceDetailLevel
        Get
            ' This override is checked before the column is read, so the stored level is kept and
            ' comes back once the invoice type changes.
            If InvoiceTypeNew = InvoiceManager.InvoiceType.Summary_Invoice Then Return InvoiceManager.InvoiceDetailLevel.Summary_Detail
            Dim value As InvoiceManager.InvoiceDetailLevel = CInt(Utility.nz(InvoiceTable.fldinvoiceLevelOfDetail, InvoiceManager.InvoiceDetailLevel.Summary_Detail))
            ' Both null and 0 read as Summary_Detail: null through the fallback and 0 through this
            ' check.
            If value = 0 Then
                Return InvoiceManager.InvoiceDetailLevel.Summary_Detail
            Else
                Return value
            End If
        End Get
        Set(value As InvoiceManager.InvoiceDetailLevel)
            ' The old level comes from the column, not from the getter, so the Summary_Invoice
            ' override does not affect the value passed with the event.
            Dim oldLevel As InvoiceManager.InvoiceDetailLevel = CInt(Utility.nz(InvoiceTable.fldInvoiceLevelofDetail, InvoiceManager.InvoiceDetailLevel.Summary_Detail))
            If oldLevel = 0 Then oldLevel = InvoiceManager.InvoiceDetailLevel.Summary_Detail
            ' Written on every assignment, even when unchanged, unlike the other setters.
            InvoiceTable.fldInvoiceLevelofDetail = value
            ' The event fires only on a real change: with a null column, assigning Summary_Detail
            ' writes the value but raises nothing, because the old level also resolves to
            ' Summary_Detail.
            If value <> oldLevel Then
                RaiseEvent LevelOfDetailChanged(oldLevel, value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Late-charge settings; the type code, rate and flat fee are stored as given and are not
    ''' validated or related to one another here.
    ''' </summary>
    Public Property HasLateCharge As Boolean
        Get
            Return Utility.nz(InvoiceTable.fldHasLateCharge, False)
        End Get
        Set(value As Boolean)
            If value <> HasLateCharge OrElse InvoiceTable.fldhasLateCharge Is Nothing Then
                InvoiceTable.fldHasLateCharge = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer late-charge type code, read with a fallback of 0.
    ''' </summary>
    Public Property LateChargeType As Integer
        Get
            Return Utility.nz(InvoiceTable.fldLateChargeType, 0)
        End Get
        Set(value As Integer)
            If value <> LateChargeType OrElse InvoiceTable.fldLateChargeType Is Nothing Then
                InvoiceTable.fldLateChargeType = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Interest rate stored as a number; a null column reads as 0.
    ''' </summary>
    Public Property LateChargeInterestRate As Double
        Get
            Return Utility.nz(InvoiceTable.fldLateChargeInterestRate, 0)
        End Get
        Set(value As Double)
            If value <> LateChargeInterestRate OrElse InvoiceTable.fldLateChargeInterestRate Is Nothing Then
                InvoiceTable.fldLateChargeInterestRate = value
            End If
        End Set
    End Property

    Public Property LateChargeFlatFee As Double
        Get
            Return Utility.nz(InvoiceTable.fldLateChargeFlatFee, 0)
        End Get
        Set(value As Double)
            If value <> LateChargeFlatFee OrElse InvoiceTable.fldLateChargeFlatFee Is Nothing Then
                InvoiceTable.fldLateChargeFlatFee = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Separate on/off switch for late charges, kept independently of HasLateCharge.
    ''' </summary>
    Public Property LateChargeEnable As Boolean
        Get
            Return Utility.nz(InvoiceTable.fldLateChargeEnable, False)
        End Get
        Set(value As Boolean)
            If value <> LateChargeEnable OrElse InvoiceTable.fldLateChargeEnable Is Nothing Then
                InvoiceTable.fldLateChargeEnable = value
            End If
        End Set
    End Property

    Public Property LateChargeDescription As String
        Get
            Return Utility.nz(InvoiceTable.fldLateChargeDescription, "")
        End Get
        Set(value As String)
            If LateChargeDescription <> value Then
                InvoiceTable.fldLateChargeDescription = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Email defaults for this invoice: a flag and an integer format code, both stored without
    ''' validation.
    ''' </summary>
    Public Property DefaultToBeEmailed As Boolean
        Get
            Return Utility.nz(InvoiceTable.fldinvoiceDefaultToBeEmailed, False)
        End Get
        Set(value As Boolean)
            If value <> DefaultToBeEmailed OrElse InvoiceTable.fldinvoiceDefaultToBeEmailed Is Nothing Then
                InvoiceTable.fldinvoiceDefaultToBeEmailed = value
            End If
        End Set
    End Property

    Public Property DefaultEmailFormat As Integer
        Get
            Return Utility.nz(InvoiceTable.fldinvoiceDefaultEmailFormat, 0)
        End Get
        Set(value As Integer)
            If value <> DefaultEmailFormat OrElse InvoiceTable.fldinvoiceDefaultEmailFormat Is Nothing Then
                InvoiceTable.fldinvoiceDefaultEmailFormat = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Print flags for time-card notes, inline expenses and work codes, following the Boolean
    ''' pattern above.
    ''' </summary>
    Public Property PrintTimeCardNotes As Boolean
        Get
            Return Utility.nz(InvoiceTable.fldInvoicePrintTimeCardNotes, False)
        End Get
        Set(value As Boolean)
            If value <> PrintTimeCardNotes OrElse InvoiceTable.fldInvoicePrintTimeCardNotes Is Nothing Then
                InvoiceTable.fldinvoicePrintTimeCardNotes = value
            End If
        End Set
    End Property

    Public Property InlineExpenses As Boolean
        Get
            Return Utility.nz(InvoiceTable.fldInvoiceInlineExpenses, False)
        End Get
        Set(value As Boolean)
            If value <> InlineExpenses OrElse InvoiceTable.fldInvoiceInlineExpenses Is Nothing Then
                InvoiceTable.fldinvoiceInlineExpenses = value
            End If
        End Set
    End Property

    Public Property PrintWorkCodes As Boolean
        Get
            Return Utility.nz(InvoiceTable.fldInvoicePrintWorkCodes, False)
        End Get
        Set(value As Boolean)
            If value <> PrintWorkCodes OrElse InvoiceTable.fldInvoicePrintWorkCodes Is Nothing Then
                InvoiceTable.fldInvoicePrintWorkCodes = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Payment term in days; a null column reads as 0, and the Is Nothing test stores an explicit 0
    ''' when 0 is assigned to a new row.
    ''' </summary>
    Public Property NetDays As Integer
        Get
            Return Utility.nz(InvoiceTable.fldInvoiceNetDays, 0)
        End Get
        Set(value As Integer)
            If value <> NetDays OrElse InvoiceTable.fldInvoiceNetDays Is Nothing Then
                InvoiceTable.fldinvoiceNetDays = value
            End If
        End Set
    End Property

#End Region

#End Region

End Class
