' Fills an invoice's starting settings, builds its billing address, and answers the save, delete
' and payment questions for one invoice. SetupDefaultSettings takes every print, layout,
' late-charge and tax option from the company cache when there is no contact. Otherwise it uses
' per-option source flags on ContactObject to pick the contact's own value or the cache of the
' contact's company. It sets InvoiceTypeNew and BillingHeading before it calls
' AppendProjectHeading, because that method reads both of them. The delete checks use the payment
' link table, the invoice status, the company's protect-final setting and PayNowStatus. CanDelete
' and GetDeleteDeniedReason run these checks in the same order, one returning a flag and the other
' a message.
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports System.Web
Imports PraticeManagement
Imports DevExpress.XtraEditors.Controls
Imports MigraDoc.Rendering
Imports MigraDoc.DocumentObjectModel
Imports MigraDoc.RtfRendering
Imports AlreRa.QuickBooksLink.BaseClasses
Imports System.Security.Cryptography.X509Certificates


Partial Public Class Invoice
    Inherits ManagedDTO
    Implements IComparable(Of Invoice), IQbRefItem

    Private Sub CreateAddressBlock(ContactID As Integer)
        If ContactObject.InvoiceBillingAddressSource = 1 Then
            Dim str As String = ""
            ' The print-as line and its newline are always written, even when nz turns a missing
            ' value into an empty string, so the block can start with an empty line.
            str = nz(DLookup("fldPrintAs", "tblContacts", "fldContactID = " & ContactID), "") & vbNewLine
            Dim strLine As String
            strLine = nz(DLookup("fldAddressLine1", "tblContacts", "fldContactID = " & ContactID), "")
            ' Address lines that are empty or only spaces are skipped, so no blank lines appear
            ' between them; the same test guards every later field.
            If Trim(strLine) <> "" Then str = str & strLine & vbNewLine
            strLine = nz(DLookup("fldAddressLine2", "tblContacts", "fldContactID = " & ContactID), "")
            If Trim(strLine) <> "" Then str = str & strLine & vbNewLine
            strLine = nz(DLookup("fldAddressLine3", "tblContacts", "fldContactID = " & ContactID), "")
            If Trim(strLine) <> "" Then str = str & strLine & vbNewLine
            strLine = nz(DLookup("fldCity", "tblContacts", "fldContactID = " & ContactID), "")
            ' City is followed by a comma and space rather than a newline, so state and zip stay
            ' on the same line as the city.
            If Trim(strLine) <> "" Then str = str & strLine & ", "
            ' The state name comes from joining the contact's fldState to the states lookup table.
            ' With no state or no matching row, nz yields an empty string and the state segment is
            ' left out.
            strLine = nz(DLookup("[State/Province]",
                                 "tblContacts c INNER JOIN valtblStates s ON c.fldState = s.StateID",
                                 "fldContactID = " & ContactID), "")
            If Trim(strLine) <> "" Then str = str & strLine & " "
            strLine = nz(DLookup("fldZipCode", "tblContacts", "fldContactID = " & ContactID), "")
            ' Zip closes the block with no trailing newline. If the zip is blank but the city or
            ' state is present, the text ends with the ", " or " " separator added for them.
            If Trim(strLine) <> "" Then str = str & strLine

            BillingAddress = str

        Else
            ' Here the stored address text is used exactly as the contact holds it, without
            ' rebuilding it from the fields.
            BillingAddress = ContactObject.InvoiceBillingAddress
        End If

    End Sub

    ''' <summary>
    ''' Resets the date and amounts, then fills each printing, layout, description, late-charge and
    ''' sales-tax option. With no ContactObject, values come from the default MyCompany.Cache entry.
    ''' With a contact, each option has its own source flag: 1 selects the cache for the contact's
    ''' CompanyID, and any other value selects the contact's own field. The email options work the
    ''' other way, as noted at that branch.
    ''' </summary>
    Private Sub SetupDefaultSettings()

        ' Date.Now includes the current time of day, not only the date.
        Me.InvoiceDate = Date.Now
        Me.Amount = 0.00
        Me.SummaryAmount = 0.0
        Me.BillingDesc = If(Me.ContactObject IsNot Nothing, Me.ContactObject.InvoiceDefaultDescParagraph, "")
        Me.BillingHeading = If(Me.ContactObject IsNot Nothing, Me.ContactObject.InvoiceDefaultHeaderParagraph, "")
        Me.BillingClosing = If(Me.ContactObject IsNot Nothing, Me.ContactObject.InvoiceDefaultClosingParagraph, "")


        ' This branch reads MyCompany.Cache without a company index, while the contact branch
        ' indexes the cache by the contact's CompanyID.
        If Me.ContactObject Is Nothing Then
            ' Hmm... they didn't have a project as contact.  Lets default to their company
            Me.InvoiceTypeNew = MyCompany.Cache.MyCompany.InvoiceDefaultTypeNew
            Me.LevelOfDetail = MyCompany.Cache.MyCompany.InvoiceDefaultLevelofDetail
            Me.PrintOnLetterhead = MyCompany.Cache.MyCompany.InvoiceDefaultUseLetterHead
            Me.UseLetterheadGraphic = MyCompany.Cache.MyCompany.InvoiceDefaultUseLetterheadGraphic

            Me.PrintInvoiceNumber = MyCompany.Cache.MyCompany.PrintInvoiceNumber
            Me.ToBePrinted = MyCompany.Cache.MyCompany.InvoiceDefaultToBePrinted
            Me.PrintPreviousBalancePayment = MyCompany.Cache.MyCompany.InvoiceDefaultPrintPrevBalancePayment
            Me.PrintAging = MyCompany.Cache.MyCompany.InvoiceDefaultPrintAging
            Me.ShowSubtotal = MyCompany.Cache.MyCompany.InvoiceDefaultShowSubtotal

            Me.IncludeExpense = MyCompany.Cache.MyCompany.InvoiceDefaultIncludeExpense
            Me.PrintExpense = MyCompany.Cache.MyCompany2.PrintExpense
            Me.IncludeExpenseNotes = MyCompany.Cache.MyCompany2.InvoiceDefaultIncludeExpenseNotes
            Me.InlineExpenses = MyCompany.Cache.MyCompany.InvoiceInlineExpenses
            Me.PrintWorkCodes = MyCompany.Cache.MyCompany.InvoicePrintWorkCodes
            Me.DefaultLongWorkCodes = MyCompany.Cache.MyCompany.InvoiceDefaultLongWorkCodes
            Me.IncludeBillingHeading = MyCompany.Cache.MyCompany.InvoiceDefaultUseHeader
            ' The heading has to be in place before the project alias is appended to it on the
            ' next step.
            Me.BillingHeading = MyCompany.Cache.MyCompany.InvoiceDefaultHeaderParagraph

            ' A ProjectID of zero or below means no project, so the heading is left as the
            ' default.
            If Me.ProjectID > 0 Then Me.AppendProjectHeading(Me.ProjectID)

            Me.BillingDesc = MyCompany.Cache.MyCompany.InvoiceDefaultDescParagraph
            Me.IncludeBillingClosing = MyCompany.Cache.MyCompany.InvoiceDefaultUseClosing
            Me.BillingClosing = MyCompany.Cache.MyCompany.InvoiceDefaultClosingParagraph
            Me.DiscountDescription = MyCompany.Cache.MyCompany.InvoiceDefaultDiscountDesc
            Me.TotalLineDescription = MyCompany.Cache.MyCompany.InvoiceDefaultTotalLineDesc
            Me.ExpenseOverrideDesc = MyCompany.Cache.MyCompany.InvoiceDefaultTotalLineDescExp
            Me.lblTotalBalanceDueDesc = MyCompany.Cache.MyCompany.invoiceDefaultBalanceDueDesc
            Me.lblPaymentDesc = MyCompany.Cache.MyCompany.InvoiceDefaultPaymentDesc
            Me.lblPreviousBalanceDesc = MyCompany.Cache.MyCompany.InvoiceDefaultPrevBalanceDesc
            Me.ZeroAmountDesc = MyCompany.Cache.MyCompany.invoiceDefaultZeroAmountDesc
            Me.DefaultPrintHours = MyCompany.Cache.MyCompany.InvoiceDefaultPrintHours
            Me.DefaultPrintRates = MyCompany.Cache.MyCompany.InvoiceDefaultPrintRates
            Me.DefaultPrintStaff = MyCompany.Cache.MyCompany2.InvoiceDefaultPrintStaff
            Me.PrintAmounts = MyCompany.Cache.MyCompany.InvoicePrintAmounts
            Me.DefaultPrintColumns = MyCompany.Cache.MyCompany.InvoiceDefaultPrintColumns
            Me.PrintTimeCardNotes = MyCompany.Cache.MyCompany.InvoicePrintTimeCardNotes


            Me.IncludeLine = MyCompany.Cache.MyCompany.InvoiceIncludeLine
            Me.DblUnderline = MyCompany.Cache.MyCompany.InvoiceDblUnderline

            Me.FontType = MyCompany.Cache.MyCompany.InvoiceFontType
            Me.FontSize = MyCompany.Cache.MyCompany.InvoiceFontSize

            Me.DefaultToBeEmailed = MyCompany.Cache.MyCompany.InvoiceDefaultToBeEmailed
            Me.DefaultEmailFormat = MyCompany.Cache.MyCompany.InvoiceDefaultEmailFormat
            Me.LateChargeEnable = MyCompany.Cache.MyCompany.LateChargeEnable
            Me.LateChargeDescription = MyCompany.Cache.MyCompany.LateChargeDescription
            Me.LateChargeType = MyCompany.Cache.MyCompany.LateChargeType
            Me.LateChargeInterestRate = MyCompany.Cache.MyCompany.LateChargeInterestRate
            ' The company flat fee goes through CDbl before it is stored on the invoice.
            Me.LateChargeFlatFee = CDbl(MyCompany.Cache.MyCompany.LateChargeFlatFee)
            Me.SalesTaxDescription = MyCompany.Cache.MyCompany2.SalesTaxDescription
            Me.SalesTaxDescription2 = MyCompany.Cache.MyCompany2.SalesTaxDescription2

            Me.DefaultPrintStaffOptions = MyCompany.Cache.MyCompany2.InvoiceDefaultPrintStaffOptions
            Me.HideZeroTimeCards = MyCompany.Cache.MyCompany2.HideZeroTimeCards
            Me.PaymentCouponLocation = MyCompany.Cache.MyCompany2.PaymentCouponLocation
            Me.PageMargin = MyCompany.Cache.MyCompany2.PageMargin
            Me.PrintGrandSubtotal = MyCompany.Cache.MyCompany2.PrintGrandSubtotal
            Me.PrintSecondPageHeader = MyCompany.Cache.MyCompany2.PrintSecondPageHeader
            Me.AlwaysPrintAmountInTotals = MyCompany.Cache.MyCompany2.AlwaysPrintAmountInTotals
            Me.SummarizeExpense = MyCompany.Cache.MyCompany2.SummarizeExpense
            Me.PrintAccountNumber = MyCompany.Cache.MyCompany.InvoicePrintAccountNumber
            Me.GrandSubtotalDesc = MyCompany.Cache.MyCompany2.GrandSubtotalDesc
            Me.TopMargin = MyCompany.Cache.MyCompany2.TopMargin
            Me.FooterSize = MyCompany.Cache.MyCompany2.InvoiceFooterSize


        Else
            ' Each block below follows one pattern. For example, an InvoicePrintAgingSource of 1
            ' copies the company's InvoiceDefaultPrintAging, while 0, 2 or any other value copies
            ' the contact's InvoiceDefaultPrintAging.
            With Me.ContactObject
                ' Invoice type and level of detail share one source flag, so they always come from
                ' the same place.
                If .InvoiceTypeSource = 1 Then
                    Me.InvoiceTypeNew = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoiceDefaultTypeNew
                    Me.LevelOfDetail = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoiceDefaultLevelofDetail
                Else
                    Me.InvoiceTypeNew = .InvoiceDefaultTypeNew
                    Me.LevelOfDetail = .InvoiceDefaultLevelOfDetail
                End If

                If .InvoiceUseLetterheadSource = 1 Then
                    Me.PrintOnLetterhead = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoiceDefaultUseLetterHead
                Else
                    Me.PrintOnLetterhead = .InvoiceDefaultUseLetterhead
                End If

                If .InvoiceUseLetterheadGraphicSource = 1 Then
                    Me.UseLetterheadGraphic = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoiceDefaultUseLetterheadGraphic
                Else
                    Me.UseLetterheadGraphic = .InvoiceDefaultUseLetterheadGraphic
                End If

                If .InvoicePrintInvoiceNumberSource = 1 Then
                    Me.PrintInvoiceNumber = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.PrintInvoiceNumber
                Else
                    Me.PrintInvoiceNumber = .PrintInvoiceNumber
                End If

                If .InvoiceToBePrintedSource = 1 Then
                    Me.ToBePrinted = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoiceDefaultToBePrinted
                Else
                    Me.ToBePrinted = .InvoiceDefaultToBePrinted
                End If

                If .InvoicePrintPrevBalancePaymentSource = 1 Then
                    Me.PrintPreviousBalancePayment = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoiceDefaultPrintPrevBalancePayment
                Else
                    Me.PrintPreviousBalancePayment = .InvoiceDefaultPrintPrevBalancePayment
                End If

                If .InvoicePrintAgingSource = 1 Then
                    Me.PrintAging = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoiceDefaultPrintAging
                Else
                    Me.PrintAging = .InvoiceDefaultPrintAging
                End If

                If .InvoiceShowSubtotalSource = 1 Then
                    Me.ShowSubtotal = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoiceDefaultShowSubtotal
                Else
                    Me.ShowSubtotal = .InvoiceDefaultShowSubtotal
                End If

                If .InvoiceIncludeExpenseSource = 1 Then
                    Me.IncludeExpense = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoiceDefaultIncludeExpense
                Else
                    Me.IncludeExpense = .InvoiceDefaultIncludeExpense
                End If

                ' PrintExpense and the other options read from MyCompany2 use the second company
                ' settings object, not MyCompany.
                If .PrintExpenseSource = 1 Then
                    Me.PrintExpense = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany2.PrintExpense
                Else
                    Me.PrintExpense = ContactObject.PrintExpense
                End If

                If .InvoiceDefaultIncludeExpenseNotesSource = 1 Then
                    Me.IncludeExpenseNotes = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany2.InvoiceDefaultIncludeExpenseNotes
                Else
                    Me.IncludeExpenseNotes = .InvoiceDefaultIncludeExpenseNotes
                End If

                If .InvoiceInlineExpensesSource = 1 Then
                    Me.InlineExpenses = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoiceInlineExpenses
                Else
                    Me.InlineExpenses = .InvoiceInlineExpenses
                End If

                If .InvoicePrintWorkCodesSource = 1 Then
                    Me.PrintWorkCodes = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoicePrintWorkCodes
                Else
                    Me.PrintWorkCodes = .InvoicePrintWorkCodes
                End If


                If .InvoiceLongWorkCodesSource = 1 Then
                    Me.DefaultLongWorkCodes = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoiceDefaultLongWorkCodes
                Else
                    Me.DefaultLongWorkCodes = .InvoiceDefaultLongWorkCodes
                End If

                If .InvoiceUseHeaderSource = 1 Then
                    Me.IncludeBillingHeading = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoiceDefaultUseHeader
                Else
                    Me.IncludeBillingHeading = .InvoiceDefaultUseHeader
                End If

                ' The heading is resolved after InvoiceTypeNew has been set above, which
                ' AppendProjectHeading depends on.
                If .InvoiceHeaderSource = 1 Then
                    Me.BillingHeading = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoiceDefaultHeaderParagraph
                Else
                    Me.BillingHeading = .InvoiceDefaultHeaderParagraph
                End If

                ' The alias is appended only after both the heading and the invoice type are
                ' final.
                If Me.ProjectID > 0 Then Me.AppendProjectHeading(Me.ProjectID)

                If .InvoiceDescSource = 1 Then
                    Me.BillingDesc = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoiceDefaultDescParagraph
                Else
                    Me.BillingDesc = .InvoiceDefaultDescParagraph
                End If

                If .InvoiceUseClosingSource = 1 Then
                    Me.IncludeBillingClosing = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoiceDefaultUseClosing
                Else
                    Me.IncludeBillingClosing = .InvoiceDefaultUseClosing
                End If

                If .InvoiceClosingSource = 1 Then
                    Me.BillingClosing = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoiceDefaultClosingParagraph
                Else
                    Me.BillingClosing = .InvoiceDefaultClosingParagraph
                End If

                If .InvoiceDiscountDescSource = 1 Then
                    Me.DiscountDescription = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoiceDefaultDiscountDesc
                Else
                    Me.DiscountDescription = .InvoiceDefaultDiscountDesc
                End If

                If .InvoiceTotalLineDescSource = 1 Then
                    Me.TotalLineDescription = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoiceDefaultTotalLineDesc
                Else
                    Me.TotalLineDescription = .InvoiceDefaultTotalLineDesc
                End If

                If .InvoiceTotalLineDescExpSource = 1 Then
                    Me.ExpenseOverrideDesc = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoiceDefaultTotalLineDescExp
                Else
                    Me.ExpenseOverrideDesc = .InvoiceDefaultTotalLineDescExp
                End If

                If .InvoiceBalanceDueDescSource = 1 Then
                    Me.lblTotalBalanceDueDesc = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.invoiceDefaultBalanceDueDesc
                Else
                    Me.lblTotalBalanceDueDesc = .InvoiceDefaultBalanceDueDesc
                End If

                If .InvoicePaymentDescSource = 1 Then
                    Me.lblPaymentDesc = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoiceDefaultPaymentDesc
                Else
                    Me.lblPaymentDesc = .InvoiceDefaultPaymentDesc
                End If

                If .InvoicePrevBalanceDescSource = 1 Then
                    Me.lblPreviousBalanceDesc = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoiceDefaultPrevBalanceDesc
                Else
                    Me.lblPreviousBalanceDesc = .InvoiceDefaultPrevBalanceDesc
                End If

                If .InvoiceZeroAmountDescSource = 1 Then
                    Me.ZeroAmountDesc = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.invoiceDefaultZeroAmountDesc
                Else
                    Me.ZeroAmountDesc = .InvoiceDefaultZeroAmountDesc
                End If

                If .InvoicePrintHoursSource = 1 Then
                    Me.DefaultPrintHours = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoiceDefaultPrintHours
                Else
                    Me.DefaultPrintHours = .InvoiceDefaultPrintHours
                End If

                If .InvoicePrintRatesSource = 1 Then
                    Me.DefaultPrintRates = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoiceDefaultPrintRates
                Else
                    Me.DefaultPrintRates = .InvoiceDefaultPrintRates
                End If

                ' Staff printing and its options share one flag, so the options always match the
                ' source of the staff setting.
                If .InvoicePrintStaffSource = 1 Then
                    Me.DefaultPrintStaff = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany2.InvoiceDefaultPrintStaff
                    Me.DefaultPrintStaffOptions = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany2.InvoiceDefaultPrintStaffOptions
                Else
                    Me.DefaultPrintStaff = .InvoiceDefaultPrintStaff
                    Me.DefaultPrintStaffOptions = .InvoiceDefaultPrintStaffOptions
                End If

                If .InvoicePrintAmountsSource = 1 Then
                    Me.PrintAmounts = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoicePrintAmounts
                Else
                    Me.PrintAmounts = .InvoicePrintAmounts
                End If

                If .InvoicePrintColumnsSource = 1 Then
                    Me.DefaultPrintColumns = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoiceDefaultPrintColumns
                Else
                    Me.DefaultPrintColumns = .InvoiceDefaultPrintColumns
                End If

                If .InvoicePrintTimeCardNotesSource = 1 Then
                    Me.PrintTimeCardNotes = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoicePrintTimeCardNotes
                Else
                    Me.PrintTimeCardNotes = .InvoicePrintTimeCardNotes
                End If

                ' Line, double underline, font type and font size have no contact-level choice
                ' here; they always come from the contact's company.
                Me.IncludeLine = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoiceIncludeLine
                Me.DblUnderline = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoiceDblUnderline

                Me.FontType = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoiceFontType
                Me.FontSize = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoiceFontSize

                ' Here the test is reversed. Only a value of 2 uses the contact's own setting,
                ' while 1, 0 or anything else uses the company default.
                If .InvoiceDefaultEmailSource = 2 Then
                    Me.DefaultToBeEmailed = .InvoiceDefaultToBeEmailed
                Else
                    Me.DefaultToBeEmailed = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoiceDefaultToBeEmailed
                End If

                ' DefaultEmailFormat follows the same InvoiceDefaultEmailSource flag as
                ' DefaultToBeEmailed, so the two settings always come from the same source.
                If .InvoiceDefaultEmailSource = 2 Then
                    Me.DefaultEmailFormat = .InvoiceDefaultEmailFormat
                Else
                    Me.DefaultEmailFormat = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoiceDefaultEmailFormat
                End If

                If .LateChargeEnableSource = 1 Then
                    Me.LateChargeEnable = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.LateChargeEnable
                Else
                    Me.LateChargeEnable = .LateChargeEnable
                End If
                If .LateChargeDescriptionSource = 1 Then
                    Me.LateChargeDescription = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.LateChargeDescription
                Else
                    Me.LateChargeDescription = .LateChargeDescription
                End If
                ' Late-charge type, interest rate and flat fee are taken together, so a type is
                ' never paired with a rate or fee from the other source.
                If .LateChargeTypeSource = 1 Then
                    Me.LateChargeType = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.LateChargeType
                    Me.LateChargeInterestRate = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.LateChargeInterestRate
                    ' Only the company value goes through CDbl; the contact's LateChargeFlatFee is
                    ' assigned directly.
                    Me.LateChargeFlatFee = CDbl(MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.LateChargeFlatFee)
                Else
                    Me.LateChargeType = .LateChargeType
                    Me.LateChargeInterestRate = .LateChargeInterestRate
                    Me.LateChargeFlatFee = .LateChargeFlatFee
                End If

                ' On the contact side the sales-tax texts come from fields named
                ' InvoiceDefaultPrimarySalesTaxDesc and InvoiceDefaultSecondarySalesTaxDesc, not
                ' from SalesTaxDescription.
                If .InvoicePrimarySalesTaxDescSource = 1 Then
                    Me.SalesTaxDescription = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany2.SalesTaxDescription
                Else
                    Me.SalesTaxDescription = .InvoiceDefaultPrimarySalesTaxDesc
                End If

                If .InvoiceSecondarySalesTaxDescSource = 1 Then
                    Me.SalesTaxDescription2 = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany2.SalesTaxDescription2
                Else
                    Me.SalesTaxDescription2 = .InvoiceDefaultSecondarySalesTaxDesc
                End If
                If .HideZeroTimeCardsSource = 1 Then
                    Me.HideZeroTimeCards = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany2.HideZeroTimeCards
                Else
                    Me.HideZeroTimeCards = .HideZeroTimeCards
                End If

                If .PaymentCouponLocationSource = 1 Then
                    Me.PaymentCouponLocation = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany2.PaymentCouponLocation
                Else
                    Me.PaymentCouponLocation = .PaymentCouponLocation
                End If

                If .PageMarginSource = 1 Then
                    Me.PageMargin = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany2.PageMargin
                Else
                    Me.PageMargin = .PageMargin
                End If

                If .PrintGrandSubtotalSource = 1 Then
                    Me.PrintGrandSubtotal = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany2.PrintGrandSubtotal
                Else
                    Me.PrintGrandSubtotal = .PrintGrandSubtotal
                End If

                If .PrintSecondPageHeaderSource = 1 Then
                    Me.PrintSecondPageHeader = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany2.PrintSecondPageHeader
                Else
                    Me.PrintSecondPageHeader = .PrintSecondPageHeader
                End If

                If .AlwaysPrintAmountInTotalsSource = 1 Then
                    Me.AlwaysPrintAmountInTotals = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany2.AlwaysPrintAmountInTotals
                Else
                    Me.AlwaysPrintAmountInTotals = .AlwaysPrintAmountInTotals
                End If

                If .SummarizeExpenseSource = 1 Then
                    Me.SummarizeExpense = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany2.SummarizeExpense
                Else
                    Me.SummarizeExpense = .SummarizeExpense
                End If

                If .PrintAccountNumberSource = 1 Then
                    Me.PrintAccountNumber = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany.InvoicePrintAccountNumber
                Else
                    Me.PrintAccountNumber = .PrintAccountNumber
                End If

                If .GrandSubtotalDescSource = 1 Then
                    Me.GrandSubtotalDesc = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany2.GrandSubtotalDesc
                Else
                    Me.GrandSubtotalDesc = .GrandSubtotalDesc
                End If

                If .TopMarginSource = 1 Then
                    Me.TopMargin = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany2.TopMargin
                Else
                    Me.TopMargin = .TopMargin
                End If

                ' Footer size is the last option resolved; nothing after this reads from
                ' ContactObject.
                If .InvoiceFooterSizeSource = 1 Then
                    Me.FooterSize = MyCompany.Cache(Me.ContactObject.CompanyID).MyCompany2.InvoiceFooterSize
                Else
                    Me.FooterSize = .InvoiceFooterSize
                End If
            End With
        End If

    End Sub

    ''' <summary>
    ''' Acts only when projectID is positive and the invoice type is Legal_Invoice. Both tests are
    ''' evaluated because VB And does not short-circuit. The method looks for the first RTF
    ''' paragraph end, "\par" plus a newline and "}". Example: "{\rtf1 Re: Matter\par" newline "}"
    ''' becomes "{\rtf1 Re: Matter Alias\par" newline "}".
    ''' </summary>
    Private Sub AppendProjectHeading(projectID As Integer)

        If projectID > 0 And Me.InvoiceTypeNew = InvoiceManager.InvoiceType.Legal_Invoice Then
            Dim i As Integer
            ' InStr gives a 1-based position, or 0 when the marker is absent, for example when the
            ' heading is plain text or empty.
            i = InStr(Me.BillingHeading, "\par" & vbNewLine & "}")

            If i = 0 Then
                ' Without the marker, the alias is joined straight onto the end with no separating
                ' space.
                Me.BillingHeading = Me.BillingHeading & DataStoreRepository.GetProjectAlias(projectID)

            Else
                ' The heading is cut just before the first marker, a space and the alias are
                ' inserted, and the marker is rebuilt. Anything after that first marker is
                ' dropped.
                Me.BillingHeading = Left(Me.BillingHeading, i - 1) & " " & DataStoreRepository.GetProjectAlias(
                    projectID) & "\par" & vbNewLine & "}"
            End If

        End If
    End Sub

    ''' <summary>
    ''' Saves the invoice. if the manager property is set, will call the manager (which will then raise the RequestSave event)
    ''' If manager property is not set (ie in the sampleinvoice from usrInvoiceApproval) will raise the RequestSave event
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Save()
        ' With a manager set, saving is handed to it. Without one, the SaveRequested event is
        ' raised for whoever holds the invoice to handle the save.
        If Me.manager IsNot Nothing Then
            manager.Save(Me)
        Else
            RaiseEvent SaveRequested(Me)
        End If
    End Sub

    ''' <summary>
    ''' Replaces the time card manager with a new one built from this invoice, then refreshes
    ''' expense and mileage items, so both lists are rebuilt on each call.
    ''' </summary>
    Public Sub RefreshTimeCards()
        Me._TimeCards = New TimeCardManager(Me)
        Me.RefreshExpenseMileageItems()
    End Sub

    ''' <summary>
    ''' Returns False at the first blocking rule and True only when none applies. The rules, in
    ''' order: any payment link row exists; the status is Paid_In_Full; the status is Final or
    ''' Partial_Paid and the company's fldInvoiceProtectFinal is true; or PayNowStatus is set.
    ''' </summary>
    Public Function CanDelete() As Boolean

        ' COUNT over the payment link table for this InvoiceID; nz maps a null result to 0, so an
        ' invoice with no links passes this test.
        If CInt(nz(DLookup("COUNT(fldPaymentInvoiceID)", "tblPaymentInvoice", "fldPIInvoiceID = " & InvoiceID), 0)) > 0 Then
            Return False
        ElseIf Me.InvoiceStatus = InvoiceManager.InvoiceStatus.Paid_In_Full Then
            Return False
        ElseIf (Me.InvoiceStatus = InvoiceManager.InvoiceStatus.Final Or Me.InvoiceStatus = InvoiceManager.InvoiceStatus.Partial_Paid) And
               nz(
                   DLookup("fldInvoiceProtectFinal",
                           "tblMyCompanyInfo",
                           "fldCompanyID = " & GetContactCompanyID(Me.ContactID)),
                   False) = True Then
            ' The protect-final flag is read from tblMyCompanyInfo for the contact's company, and
            ' a null flag counts as False. With the flag off, Final and Partial_Paid invoices fall
            ' through to the PayNowStatus check.
            Return False
        Else
            ' Any non-Nothing PayNowStatus blocks deletion, whatever its value.
            If Me.PayNowStatus IsNot Nothing Then
                Return False
            Else
                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' Gets the payments for this invoice.
    ''' </summary>
    ''' <param name="invID">The identifier of the invoice to fetch payments for.</param>
    ''' <returns>A payment management with all linked payments.</returns>
    Public Shared Function GetPayments(invID As Integer) As PaymentManager

        ' Shared, so it needs no Invoice instance. The PaymentManager is keyed by invID and told
        ' that the ID is an invoice ID, not another kind of ID.
        Return New PaymentManager(invID, PaymentManager.enIdType.InvoiceID)

    End Function

    ''' <summary>
    ''' Returns a message for the first rule that blocks deletion, or an empty string when none
    ''' does. It reads InvoiceProtectFinal from MyCompany.Cache for the contact's company, while
    ''' CanDelete reads the same setting from tblMyCompanyInfo. Partial_Paid and Final each get
    ''' their own message.
    ''' </summary>
    Public Function GetDeleteDeniedReason() As String
        ' The same payment-link count as in CanDelete; it is checked before status, so an invoice
        ' with payments always gets this message first.
        If CInt(nz(DLookup("COUNT(fldPaymentInvoiceID)", "tblPaymentInvoice", "fldPIInvoiceID = " & InvoiceID), 0)) > 0 Then
            Return "This invoice has payments associated to it."
        ElseIf Me.InvoiceStatus = InvoiceManager.InvoiceStatus.Paid_In_Full Then
            Return "This invoice has been paid in full."
        ElseIf Me.InvoiceStatus = InvoiceManager.InvoiceStatus.Partial_Paid And
               MyCompany.Cache(GetContactCompanyID(Me.ContactID)).MyCompany.InvoiceProtectFinal = True Then
            ' A Partial_Paid invoice is refused only when the company protects final invoices;
            ' otherwise the status checks fall through to PayNowStatus.
            Return "This invoice has been partially paid."
        ElseIf (Me.InvoiceStatus = InvoiceManager.InvoiceStatus.Final) And
               MyCompany.Cache(GetContactCompanyID(Me.ContactID)).MyCompany.InvoiceProtectFinal = True Then
            ' Final invoices are likewise refused only under the protect-final setting, and the
            ' message names that setting as the cause.
            Return "Your current settings prevent you from deleting Final invoices."

        Else
            If Me.PayNowStatus IsNot Nothing Then
                ' Reached only when every earlier check passed and PayNowStatus is not Nothing.
                Return "This invoice has an APX PayNow link"
            Else
                Return ""
            End If

        End If
    End Function


    ''' <summary>
    ''' Sums fldPIAmount over this invoice's payment link rows. ISNULL in the query and nz both turn
    ''' "no rows" into 0. Example: links of 100 and 50.25 return 150.25.
    ''' </summary>
    Public Function GetInvoicePaymentAmounts() As Double
        Return nz(DLookup("ISNULL(SUM(fldPIAmount),0)", "tblPaymentInvoice", "fldPIInvoiceID = " & InvoiceID), 0)
    End Function

End Class
