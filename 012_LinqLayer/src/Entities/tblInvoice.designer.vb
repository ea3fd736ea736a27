Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblInvoice. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblInvoice")>  _
Partial Public Class tblInvoice
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldInvoiceID As Integer
    
    Private _AlwaysPrintAmountInTotals As System.Nullable(Of Boolean)
    
    Private _ExcludeSalesTax As System.Nullable(Of Boolean)
    
    Private _FinanceChargeIsFlatFee As System.Nullable(Of Boolean)
    
    Private _FooterSize As System.Nullable(Of Integer)
    
    Private _GrandSubtotalDesc As String
    
    Private _Note As String
    
    Private _PageMargin As System.Nullable(Of Integer)
    
    Private _PayNowIsCanceled As System.Nullable(Of Boolean)
    
    Private _PayNowIssueDate As System.Nullable(Of Date)
    
    Private _PayNowLastSent As System.Nullable(Of Date)
    
    Private _PayNowLink As String
    
    Private _PayNowSurchargeApplied As System.Nullable(Of Boolean)
    
    Private _PaymentCouponLocation As System.Nullable(Of Integer)
    
    Private _Portal2ID As System.Nullable(Of Integer)
    
    Private _PortalID As System.Nullable(Of Integer)
    
    Private _PrintAccountNumber As System.Nullable(Of Boolean)
    
    Private _PrintGrandSubtotal As System.Nullable(Of Boolean)
    
    Private _PrintSecondPageHeader As System.Nullable(Of Boolean)
    
    Private _ProFileID As String
    
    Private _QBOId As String
    
    Private _QBOSyncToken As String
    
    Private _SalesTax As System.Nullable(Of Double)
    
    Private _SalesTax2 As System.Nullable(Of Double)
    
    Private _SalesTaxDescription As String
    
    Private _SalesTaxDescription2 As String
    
    Private _SummarizeExpense As System.Nullable(Of Boolean)
    
    Private _TaxRate As System.Nullable(Of Double)
    
    Private _TaxRate2 As System.Nullable(Of Double)
    
    Private _TopMargin As System.Nullable(Of Integer)
    
    Private _fldAddedToQB As System.Nullable(Of Boolean)
    
    Private _fldApplyAmount As System.Nullable(Of Double)
    
    Private _fldDateSortedHideHours As System.Nullable(Of Boolean)
    
    Private _fldDateSortedHideRate As System.Nullable(Of Boolean)
    
    Private _fldDateSortedHideStaff As System.Nullable(Of Boolean)
    
    Private _fldExpenseOverride As System.Nullable(Of Integer)
    
    Private _fldFinanceChargeAmount As System.Nullable(Of Double)
    
    Private _fldHasLateCharge As System.Nullable(Of Boolean)
    
    Private _fldInvoiceAmount As System.Nullable(Of Double)
    
    Private _fldInvoiceBillingAddress As String
    
    Private _fldInvoiceBillingClosing As String
    
    Private _fldInvoiceBillingDesc As String
    
    Private _fldInvoiceBillingHeading As String
    
    Private _fldInvoiceCompanyAddressLine1 As String
    
    Private _fldInvoiceCompanyAddressLine2 As String
    
    Private _fldInvoiceCompanyCity As String
    
    Private _fldInvoiceCompanyName As String
    
    Private _fldInvoiceContactID As System.Nullable(Of Integer)
    
    Private _fldInvoiceDate As System.Nullable(Of Date)
    
    Private _fldInvoiceDblUnderline As System.Nullable(Of Boolean)
    
    Private _fldInvoiceDefaultLongWorkCodes As System.Nullable(Of Boolean)
    
    Private _fldInvoiceDefaultPrintHours As System.Nullable(Of Boolean)
    
    Private _fldInvoiceDefaultPrintStaff As System.Nullable(Of Boolean)
    
    Private _fldInvoiceDefaultPrintStaffOptions As System.Nullable(Of Integer)
    
    Private _fldInvoiceDiscount As System.Nullable(Of Double)
    
    Private _fldInvoiceDiscountDesc As String
    
    Private _fldInvoiceExpenseOverrideAmount As System.Nullable(Of Double)
    
    Private _fldInvoiceExpenseOverrideDesc As String
    
    Private _fldInvoiceFontType As String
    
    Private _fldInvoiceGLID As System.Nullable(Of Integer)
    
    Private _fldInvoiceHideZeroTimeCards As System.Nullable(Of Boolean)
    
    Private _fldInvoiceIncludeBillingClosing As System.Nullable(Of Boolean)
    
    Private _fldInvoiceIncludeBillingHeading As System.Nullable(Of Boolean)
    
    Private _fldInvoiceIncludeExpense As System.Nullable(Of Boolean)
    
    Private _fldInvoiceIncludeExpenseNotes As System.Nullable(Of Boolean)
    
    Private _fldInvoiceIncludeLine As System.Nullable(Of Boolean)
    
    Private _fldInvoiceInlineExpenses As System.Nullable(Of Boolean)
    
    Private _fldInvoiceLblPaymentDesc As String
    
    Private _fldInvoiceLblPreviousBalanceDesc As String
    
    Private _fldInvoiceLblTotalBalanceDueDesc As String
    
    Private _fldInvoiceLevelofDetail As System.Nullable(Of Integer)
    
    Private _fldInvoiceNetDays As System.Nullable(Of Integer)
    
    Private _fldInvoiceNowDate As System.Nullable(Of Date)
    
    Private _fldInvoiceNumber As System.Nullable(Of Integer)
    
    Private _fldInvoicePrintAging As System.Nullable(Of Boolean)
    
    Private _fldInvoicePrintAmounts As System.Nullable(Of Boolean)
    
    Private _fldInvoicePrintExpense As System.Nullable(Of Boolean)
    
    Private _fldInvoicePrintInvoiceNumber As System.Nullable(Of Boolean)
    
    Private _fldInvoicePrintOnLetterhead As System.Nullable(Of Boolean)
    
    Private _fldInvoicePrintPrevBalancePayment As System.Nullable(Of Boolean)
    
    Private _fldInvoicePrintTimeCardNotes As System.Nullable(Of Boolean)
    
    Private _fldInvoicePrintWorkCodes As System.Nullable(Of Boolean)
    
    Private _fldInvoiceProjectID As System.Nullable(Of Integer)
    
    Private _fldInvoiceReconciled As System.Nullable(Of Boolean)
    
    Private _fldInvoiceSelectForPayment As System.Nullable(Of Boolean)
    
    Private _fldInvoiceShowSubtotal As System.Nullable(Of Boolean)
    
    Private _fldInvoiceStatusID As System.Nullable(Of Integer)
    
    Private _fldInvoiceSummaryAmount As System.Nullable(Of Double)
    
    Private _fldInvoiceSupressPennies As System.Nullable(Of Boolean)
    
    Private _fldInvoiceToBePrinted As System.Nullable(Of Boolean)
    
    Private _fldInvoiceTotalLineDescription As String
    
    Private _fldInvoiceTotalLineDescriptionExp As String
    
    Private _fldInvoiceTypeNewID As System.Nullable(Of Integer)
    
    Private _fldInvoiceUnderlineTotal As System.Nullable(Of Boolean)
    
    Private _fldInvoiceUseLetterheadGraphic As System.Nullable(Of Boolean)
    
    Private _fldLateChargeDescription As String
    
    Private _fldLateChargeEnable As System.Nullable(Of Boolean)
    
    Private _fldLateChargeFlatFee As System.Nullable(Of Decimal)
    
    Private _fldLateChargeInterestRate As System.Nullable(Of Double)
    
    Private _fldLateChargeType As System.Nullable(Of Integer)
    
    Private _fldLetterShowRates As System.Nullable(Of Boolean)
    
    Private _fldPayNowExpiryDate As System.Nullable(Of Date)
    
    Private _fldPayNowIsPaid As System.Nullable(Of Boolean)
    
    Private _fldPayNowMerchantProfileID As String
    
    Private _fldPayNowToken As String
    
    Private _fldQBHide As System.Nullable(Of Boolean)
    
    Private _fldQBID As String
    
    Private _fldinvoiceBalanceTotal As System.Nullable(Of Double)
    
    Private _fldinvoiceCompanyState As String
    
    Private _fldinvoiceDefaultEmailFormat As System.Nullable(Of Integer)
    
    Private _fldinvoiceDefaultPrintColumns As System.Nullable(Of Boolean)
    
    Private _fldinvoiceDefaultPrintRates As System.Nullable(Of Boolean)
    
    Private _fldinvoiceDefaultToBeEmailed As System.Nullable(Of Boolean)
    
    Private _fldinvoiceFontSize As System.Nullable(Of Integer)
    
    Private _fldinvoiceZeroAmountDesc As String
    
    Private _fldinvoicecompanyZip As String
    
    Private _QBOHide As System.Nullable(Of Boolean)
    
    Private _tblPaymentInvoices As System.Data.Linq.EntitySet(Of tblPaymentInvoice)
    
    Public Sub New()
        MyBase.New
        Me._tblPaymentInvoices = New System.Data.Linq.EntitySet(Of tblPaymentInvoice)(AddressOf Me.attach_tblPaymentInvoices, AddressOf Me.detach_tblPaymentInvoices)
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceID() As Integer
        Get
            Return Me._fldInvoiceID
        End Get
        Set
            If ((Me._fldInvoiceID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceID = value
                Me.SendPropertyChanged("fldInvoiceID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AlwaysPrintAmountInTotals", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ExcludeSalesTax", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ExcludeSalesTax() As System.Nullable(Of Boolean)
        Get
            Return Me._ExcludeSalesTax
        End Get
        Set
            If (Me._ExcludeSalesTax.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ExcludeSalesTax = value
                Me.SendPropertyChanged("ExcludeSalesTax")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_FinanceChargeIsFlatFee", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property FinanceChargeIsFlatFee() As System.Nullable(Of Boolean)
        Get
            Return Me._FinanceChargeIsFlatFee
        End Get
        Set
            If (Me._FinanceChargeIsFlatFee.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._FinanceChargeIsFlatFee = value
                Me.SendPropertyChanged("FinanceChargeIsFlatFee")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_FooterSize", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property FooterSize() As System.Nullable(Of Integer)
        Get
            Return Me._FooterSize
        End Get
        Set
            If (Me._FooterSize.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._FooterSize = value
                Me.SendPropertyChanged("FooterSize")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_GrandSubtotalDesc", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Note", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property Note() As String
        Get
            Return Me._Note
        End Get
        Set
            If (String.Equals(Me._Note, value) = false) Then
                Me.SendPropertyChanging
                Me._Note = value
                Me.SendPropertyChanged("Note")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PageMargin", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PayNowIsCanceled", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PayNowIsCanceled() As System.Nullable(Of Boolean)
        Get
            Return Me._PayNowIsCanceled
        End Get
        Set
            If (Me._PayNowIsCanceled.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._PayNowIsCanceled = value
                Me.SendPropertyChanged("PayNowIsCanceled")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PayNowIssueDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PayNowIssueDate() As System.Nullable(Of Date)
        Get
            Return Me._PayNowIssueDate
        End Get
        Set
            If (Me._PayNowIssueDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._PayNowIssueDate = value
                Me.SendPropertyChanged("PayNowIssueDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PayNowLastSent", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PayNowLastSent() As System.Nullable(Of Date)
        Get
            Return Me._PayNowLastSent
        End Get
        Set
            If (Me._PayNowLastSent.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._PayNowLastSent = value
                Me.SendPropertyChanged("PayNowLastSent")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PayNowLink", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PayNowLink() As String
        Get
            Return Me._PayNowLink
        End Get
        Set
            If (String.Equals(Me._PayNowLink, value) = false) Then
                Me.SendPropertyChanging
                Me._PayNowLink = value
                Me.SendPropertyChanged("PayNowLink")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PayNowSurchargeApplied", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PayNowSurchargeApplied() As System.Nullable(Of Boolean)
        Get
            Return Me._PayNowSurchargeApplied
        End Get
        Set
            If (Me._PayNowSurchargeApplied.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._PayNowSurchargeApplied = value
                Me.SendPropertyChanged("PayNowSurchargeApplied")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PaymentCouponLocation", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Portal2ID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property Portal2ID() As System.Nullable(Of Integer)
        Get
            Return Me._Portal2ID
        End Get
        Set
            If (Me._Portal2ID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._Portal2ID = value
                Me.SendPropertyChanged("Portal2ID")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PrintAccountNumber", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PrintAccountNumber() As System.Nullable(Of Boolean)
        Get
            Return Me._PrintAccountNumber
        End Get
        Set
            If (Me._PrintAccountNumber.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._PrintAccountNumber = value
                Me.SendPropertyChanged("PrintAccountNumber")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PrintGrandSubtotal", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PrintSecondPageHeader", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProFileID", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ProFileID() As String
        Get
            Return Me._ProFileID
        End Get
        Set
            If (String.Equals(Me._ProFileID, value) = false) Then
                Me.SendPropertyChanging
                Me._ProFileID = value
                Me.SendPropertyChanged("ProFileID")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SalesTax", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property SalesTax() As System.Nullable(Of Double)
        Get
            Return Me._SalesTax
        End Get
        Set
            If (Me._SalesTax.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._SalesTax = value
                Me.SendPropertyChanged("SalesTax")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SalesTax2", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property SalesTax2() As System.Nullable(Of Double)
        Get
            Return Me._SalesTax2
        End Get
        Set
            If (Me._SalesTax2.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._SalesTax2 = value
                Me.SendPropertyChanged("SalesTax2")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SalesTaxDescription", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SalesTaxDescription2", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SummarizeExpense", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_TaxRate", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property TaxRate() As System.Nullable(Of Double)
        Get
            Return Me._TaxRate
        End Get
        Set
            If (Me._TaxRate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._TaxRate = value
                Me.SendPropertyChanged("TaxRate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_TaxRate2", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property TaxRate2() As System.Nullable(Of Double)
        Get
            Return Me._TaxRate2
        End Get
        Set
            If (Me._TaxRate2.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._TaxRate2 = value
                Me.SendPropertyChanged("TaxRate2")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_TopMargin", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldAddedToQB", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldAddedToQB() As System.Nullable(Of Boolean)
        Get
            Return Me._fldAddedToQB
        End Get
        Set
            If (Me._fldAddedToQB.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldAddedToQB = value
                Me.SendPropertyChanged("fldAddedToQB")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldApplyAmount", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldApplyAmount() As System.Nullable(Of Double)
        Get
            Return Me._fldApplyAmount
        End Get
        Set
            If (Me._fldApplyAmount.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldApplyAmount = value
                Me.SendPropertyChanged("fldApplyAmount")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDateSortedHideHours", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDateSortedHideHours() As System.Nullable(Of Boolean)
        Get
            Return Me._fldDateSortedHideHours
        End Get
        Set
            If (Me._fldDateSortedHideHours.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDateSortedHideHours = value
                Me.SendPropertyChanged("fldDateSortedHideHours")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDateSortedHideRate", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDateSortedHideRate() As System.Nullable(Of Boolean)
        Get
            Return Me._fldDateSortedHideRate
        End Get
        Set
            If (Me._fldDateSortedHideRate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDateSortedHideRate = value
                Me.SendPropertyChanged("fldDateSortedHideRate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDateSortedHideStaff", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDateSortedHideStaff() As System.Nullable(Of Boolean)
        Get
            Return Me._fldDateSortedHideStaff
        End Get
        Set
            If (Me._fldDateSortedHideStaff.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDateSortedHideStaff = value
                Me.SendPropertyChanged("fldDateSortedHideStaff")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldExpenseOverride", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldExpenseOverride() As System.Nullable(Of Integer)
        Get
            Return Me._fldExpenseOverride
        End Get
        Set
            If (Me._fldExpenseOverride.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldExpenseOverride = value
                Me.SendPropertyChanged("fldExpenseOverride")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldFinanceChargeAmount", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldFinanceChargeAmount() As System.Nullable(Of Double)
        Get
            Return Me._fldFinanceChargeAmount
        End Get
        Set
            If (Me._fldFinanceChargeAmount.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldFinanceChargeAmount = value
                Me.SendPropertyChanged("fldFinanceChargeAmount")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldHasLateCharge", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldHasLateCharge() As System.Nullable(Of Boolean)
        Get
            Return Me._fldHasLateCharge
        End Get
        Set
            If (Me._fldHasLateCharge.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldHasLateCharge = value
                Me.SendPropertyChanged("fldHasLateCharge")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceAmount", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceAmount() As System.Nullable(Of Double)
        Get
            Return Me._fldInvoiceAmount
        End Get
        Set
            If (Me._fldInvoiceAmount.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceAmount = value
                Me.SendPropertyChanged("fldInvoiceAmount")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceBillingAddress", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceBillingAddress() As String
        Get
            Return Me._fldInvoiceBillingAddress
        End Get
        Set
            If (String.Equals(Me._fldInvoiceBillingAddress, value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceBillingAddress = value
                Me.SendPropertyChanged("fldInvoiceBillingAddress")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceBillingClosing", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceBillingClosing() As String
        Get
            Return Me._fldInvoiceBillingClosing
        End Get
        Set
            If (String.Equals(Me._fldInvoiceBillingClosing, value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceBillingClosing = value
                Me.SendPropertyChanged("fldInvoiceBillingClosing")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceBillingDesc", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceBillingDesc() As String
        Get
            Return Me._fldInvoiceBillingDesc
        End Get
        Set
            If (String.Equals(Me._fldInvoiceBillingDesc, value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceBillingDesc = value
                Me.SendPropertyChanged("fldInvoiceBillingDesc")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceBillingHeading", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceBillingHeading() As String
        Get
            Return Me._fldInvoiceBillingHeading
        End Get
        Set
            If (String.Equals(Me._fldInvoiceBillingHeading, value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceBillingHeading = value
                Me.SendPropertyChanged("fldInvoiceBillingHeading")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceCompanyAddressLine1", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceCompanyAddressLine1() As String
        Get
            Return Me._fldInvoiceCompanyAddressLine1
        End Get
        Set
            If (String.Equals(Me._fldInvoiceCompanyAddressLine1, value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceCompanyAddressLine1 = value
                Me.SendPropertyChanged("fldInvoiceCompanyAddressLine1")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceCompanyAddressLine2", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceCompanyAddressLine2() As String
        Get
            Return Me._fldInvoiceCompanyAddressLine2
        End Get
        Set
            If (String.Equals(Me._fldInvoiceCompanyAddressLine2, value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceCompanyAddressLine2 = value
                Me.SendPropertyChanged("fldInvoiceCompanyAddressLine2")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceCompanyCity", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceCompanyCity() As String
        Get
            Return Me._fldInvoiceCompanyCity
        End Get
        Set
            If (String.Equals(Me._fldInvoiceCompanyCity, value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceCompanyCity = value
                Me.SendPropertyChanged("fldInvoiceCompanyCity")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceCompanyName", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceCompanyName() As String
        Get
            Return Me._fldInvoiceCompanyName
        End Get
        Set
            If (String.Equals(Me._fldInvoiceCompanyName, value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceCompanyName = value
                Me.SendPropertyChanged("fldInvoiceCompanyName")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceContactID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceContactID() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoiceContactID
        End Get
        Set
            If (Me._fldInvoiceContactID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceContactID = value
                Me.SendPropertyChanged("fldInvoiceContactID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDate() As System.Nullable(Of Date)
        Get
            Return Me._fldInvoiceDate
        End Get
        Set
            If (Me._fldInvoiceDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDate = value
                Me.SendPropertyChanged("fldInvoiceDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDblUnderline", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDblUnderline() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoiceDblUnderline
        End Get
        Set
            If (Me._fldInvoiceDblUnderline.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDblUnderline = value
                Me.SendPropertyChanged("fldInvoiceDblUnderline")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultLongWorkCodes", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDefaultLongWorkCodes() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoiceDefaultLongWorkCodes
        End Get
        Set
            If (Me._fldInvoiceDefaultLongWorkCodes.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDefaultLongWorkCodes = value
                Me.SendPropertyChanged("fldInvoiceDefaultLongWorkCodes")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultPrintHours", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDefaultPrintHours() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoiceDefaultPrintHours
        End Get
        Set
            If (Me._fldInvoiceDefaultPrintHours.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDefaultPrintHours = value
                Me.SendPropertyChanged("fldInvoiceDefaultPrintHours")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultPrintStaff", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDefaultPrintStaffOptions", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDiscount", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDiscount() As System.Nullable(Of Double)
        Get
            Return Me._fldInvoiceDiscount
        End Get
        Set
            If (Me._fldInvoiceDiscount.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDiscount = value
                Me.SendPropertyChanged("fldInvoiceDiscount")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceDiscountDesc", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceDiscountDesc() As String
        Get
            Return Me._fldInvoiceDiscountDesc
        End Get
        Set
            If (String.Equals(Me._fldInvoiceDiscountDesc, value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceDiscountDesc = value
                Me.SendPropertyChanged("fldInvoiceDiscountDesc")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceExpenseOverrideAmount", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceExpenseOverrideAmount() As System.Nullable(Of Double)
        Get
            Return Me._fldInvoiceExpenseOverrideAmount
        End Get
        Set
            If (Me._fldInvoiceExpenseOverrideAmount.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceExpenseOverrideAmount = value
                Me.SendPropertyChanged("fldInvoiceExpenseOverrideAmount")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceExpenseOverrideDesc", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceExpenseOverrideDesc() As String
        Get
            Return Me._fldInvoiceExpenseOverrideDesc
        End Get
        Set
            If (String.Equals(Me._fldInvoiceExpenseOverrideDesc, value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceExpenseOverrideDesc = value
                Me.SendPropertyChanged("fldInvoiceExpenseOverrideDesc")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceFontType", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceFontType() As String
        Get
            Return Me._fldInvoiceFontType
        End Get
        Set
            If (String.Equals(Me._fldInvoiceFontType, value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceFontType = value
                Me.SendPropertyChanged("fldInvoiceFontType")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceGLID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceGLID() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoiceGLID
        End Get
        Set
            If (Me._fldInvoiceGLID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceGLID = value
                Me.SendPropertyChanged("fldInvoiceGLID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceHideZeroTimeCards", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceHideZeroTimeCards() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoiceHideZeroTimeCards
        End Get
        Set
            If (Me._fldInvoiceHideZeroTimeCards.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceHideZeroTimeCards = value
                Me.SendPropertyChanged("fldInvoiceHideZeroTimeCards")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceIncludeBillingClosing", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceIncludeBillingClosing() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoiceIncludeBillingClosing
        End Get
        Set
            If (Me._fldInvoiceIncludeBillingClosing.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceIncludeBillingClosing = value
                Me.SendPropertyChanged("fldInvoiceIncludeBillingClosing")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceIncludeBillingHeading", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceIncludeBillingHeading() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoiceIncludeBillingHeading
        End Get
        Set
            If (Me._fldInvoiceIncludeBillingHeading.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceIncludeBillingHeading = value
                Me.SendPropertyChanged("fldInvoiceIncludeBillingHeading")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceIncludeExpense", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceIncludeExpense() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoiceIncludeExpense
        End Get
        Set
            If (Me._fldInvoiceIncludeExpense.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceIncludeExpense = value
                Me.SendPropertyChanged("fldInvoiceIncludeExpense")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceIncludeExpenseNotes", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceIncludeExpenseNotes() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoiceIncludeExpenseNotes
        End Get
        Set
            If (Me._fldInvoiceIncludeExpenseNotes.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceIncludeExpenseNotes = value
                Me.SendPropertyChanged("fldInvoiceIncludeExpenseNotes")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceIncludeLine", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceIncludeLine() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoiceIncludeLine
        End Get
        Set
            If (Me._fldInvoiceIncludeLine.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceIncludeLine = value
                Me.SendPropertyChanged("fldInvoiceIncludeLine")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceInlineExpenses", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceInlineExpenses() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoiceInlineExpenses
        End Get
        Set
            If (Me._fldInvoiceInlineExpenses.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceInlineExpenses = value
                Me.SendPropertyChanged("fldInvoiceInlineExpenses")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceLblPaymentDesc", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceLblPaymentDesc() As String
        Get
            Return Me._fldInvoiceLblPaymentDesc
        End Get
        Set
            If (String.Equals(Me._fldInvoiceLblPaymentDesc, value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceLblPaymentDesc = value
                Me.SendPropertyChanged("fldInvoiceLblPaymentDesc")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceLblPreviousBalanceDesc", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceLblPreviousBalanceDesc() As String
        Get
            Return Me._fldInvoiceLblPreviousBalanceDesc
        End Get
        Set
            If (String.Equals(Me._fldInvoiceLblPreviousBalanceDesc, value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceLblPreviousBalanceDesc = value
                Me.SendPropertyChanged("fldInvoiceLblPreviousBalanceDesc")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceLblTotalBalanceDueDesc", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceLblTotalBalanceDueDesc() As String
        Get
            Return Me._fldInvoiceLblTotalBalanceDueDesc
        End Get
        Set
            If (String.Equals(Me._fldInvoiceLblTotalBalanceDueDesc, value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceLblTotalBalanceDueDesc = value
                Me.SendPropertyChanged("fldInvoiceLblTotalBalanceDueDesc")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceLevelofDetail", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceLevelofDetail() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoiceLevelofDetail
        End Get
        Set
            If (Me._fldInvoiceLevelofDetail.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceLevelofDetail = value
                Me.SendPropertyChanged("fldInvoiceLevelofDetail")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceNetDays", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceNetDays() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoiceNetDays
        End Get
        Set
            If (Me._fldInvoiceNetDays.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceNetDays = value
                Me.SendPropertyChanged("fldInvoiceNetDays")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceNowDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceNowDate() As System.Nullable(Of Date)
        Get
            Return Me._fldInvoiceNowDate
        End Get
        Set
            If (Me._fldInvoiceNowDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceNowDate = value
                Me.SendPropertyChanged("fldInvoiceNowDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceNumber", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceNumber() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoiceNumber
        End Get
        Set
            If (Me._fldInvoiceNumber.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceNumber = value
                Me.SendPropertyChanged("fldInvoiceNumber")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoicePrintAging", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoicePrintAging() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoicePrintAging
        End Get
        Set
            If (Me._fldInvoicePrintAging.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoicePrintAging = value
                Me.SendPropertyChanged("fldInvoicePrintAging")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoicePrintAmounts", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoicePrintAmounts() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoicePrintAmounts
        End Get
        Set
            If (Me._fldInvoicePrintAmounts.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoicePrintAmounts = value
                Me.SendPropertyChanged("fldInvoicePrintAmounts")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoicePrintExpense", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoicePrintExpense() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoicePrintExpense
        End Get
        Set
            If (Me._fldInvoicePrintExpense.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoicePrintExpense = value
                Me.SendPropertyChanged("fldInvoicePrintExpense")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoicePrintInvoiceNumber", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoicePrintInvoiceNumber() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoicePrintInvoiceNumber
        End Get
        Set
            If (Me._fldInvoicePrintInvoiceNumber.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoicePrintInvoiceNumber = value
                Me.SendPropertyChanged("fldInvoicePrintInvoiceNumber")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoicePrintOnLetterhead", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoicePrintOnLetterhead() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoicePrintOnLetterhead
        End Get
        Set
            If (Me._fldInvoicePrintOnLetterhead.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoicePrintOnLetterhead = value
                Me.SendPropertyChanged("fldInvoicePrintOnLetterhead")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoicePrintPrevBalancePayment", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoicePrintPrevBalancePayment() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoicePrintPrevBalancePayment
        End Get
        Set
            If (Me._fldInvoicePrintPrevBalancePayment.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoicePrintPrevBalancePayment = value
                Me.SendPropertyChanged("fldInvoicePrintPrevBalancePayment")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoicePrintTimeCardNotes", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoicePrintTimeCardNotes() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoicePrintTimeCardNotes
        End Get
        Set
            If (Me._fldInvoicePrintTimeCardNotes.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoicePrintTimeCardNotes = value
                Me.SendPropertyChanged("fldInvoicePrintTimeCardNotes")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoicePrintWorkCodes", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoicePrintWorkCodes() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoicePrintWorkCodes
        End Get
        Set
            If (Me._fldInvoicePrintWorkCodes.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoicePrintWorkCodes = value
                Me.SendPropertyChanged("fldInvoicePrintWorkCodes")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceProjectID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceProjectID() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoiceProjectID
        End Get
        Set
            If (Me._fldInvoiceProjectID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceProjectID = value
                Me.SendPropertyChanged("fldInvoiceProjectID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceReconciled", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceReconciled() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoiceReconciled
        End Get
        Set
            If (Me._fldInvoiceReconciled.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceReconciled = value
                Me.SendPropertyChanged("fldInvoiceReconciled")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceSelectForPayment", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceSelectForPayment() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoiceSelectForPayment
        End Get
        Set
            If (Me._fldInvoiceSelectForPayment.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceSelectForPayment = value
                Me.SendPropertyChanged("fldInvoiceSelectForPayment")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceShowSubtotal", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceShowSubtotal() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoiceShowSubtotal
        End Get
        Set
            If (Me._fldInvoiceShowSubtotal.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceShowSubtotal = value
                Me.SendPropertyChanged("fldInvoiceShowSubtotal")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceStatusID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceStatusID() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoiceStatusID
        End Get
        Set
            If (Me._fldInvoiceStatusID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceStatusID = value
                Me.SendPropertyChanged("fldInvoiceStatusID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceSummaryAmount", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceSummaryAmount() As System.Nullable(Of Double)
        Get
            Return Me._fldInvoiceSummaryAmount
        End Get
        Set
            If (Me._fldInvoiceSummaryAmount.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceSummaryAmount = value
                Me.SendPropertyChanged("fldInvoiceSummaryAmount")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceSupressPennies", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceSupressPennies() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoiceSupressPennies
        End Get
        Set
            If (Me._fldInvoiceSupressPennies.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceSupressPennies = value
                Me.SendPropertyChanged("fldInvoiceSupressPennies")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceToBePrinted", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceToBePrinted() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoiceToBePrinted
        End Get
        Set
            If (Me._fldInvoiceToBePrinted.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceToBePrinted = value
                Me.SendPropertyChanged("fldInvoiceToBePrinted")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceTotalLineDescription", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceTotalLineDescription() As String
        Get
            Return Me._fldInvoiceTotalLineDescription
        End Get
        Set
            If (String.Equals(Me._fldInvoiceTotalLineDescription, value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceTotalLineDescription = value
                Me.SendPropertyChanged("fldInvoiceTotalLineDescription")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceTotalLineDescriptionExp", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceTotalLineDescriptionExp() As String
        Get
            Return Me._fldInvoiceTotalLineDescriptionExp
        End Get
        Set
            If (String.Equals(Me._fldInvoiceTotalLineDescriptionExp, value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceTotalLineDescriptionExp = value
                Me.SendPropertyChanged("fldInvoiceTotalLineDescriptionExp")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceTypeNewID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceTypeNewID() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoiceTypeNewID
        End Get
        Set
            If (Me._fldInvoiceTypeNewID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceTypeNewID = value
                Me.SendPropertyChanged("fldInvoiceTypeNewID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceUnderlineTotal", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceUnderlineTotal() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoiceUnderlineTotal
        End Get
        Set
            If (Me._fldInvoiceUnderlineTotal.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceUnderlineTotal = value
                Me.SendPropertyChanged("fldInvoiceUnderlineTotal")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceUseLetterheadGraphic", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceUseLetterheadGraphic() As System.Nullable(Of Boolean)
        Get
            Return Me._fldInvoiceUseLetterheadGraphic
        End Get
        Set
            If (Me._fldInvoiceUseLetterheadGraphic.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceUseLetterheadGraphic = value
                Me.SendPropertyChanged("fldInvoiceUseLetterheadGraphic")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldLateChargeDescription", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldLateChargeDescription() As String
        Get
            Return Me._fldLateChargeDescription
        End Get
        Set
            If (String.Equals(Me._fldLateChargeDescription, value) = false) Then
                Me.SendPropertyChanging
                Me._fldLateChargeDescription = value
                Me.SendPropertyChanged("fldLateChargeDescription")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldLateChargeEnable", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldLateChargeEnable() As System.Nullable(Of Boolean)
        Get
            Return Me._fldLateChargeEnable
        End Get
        Set
            If (Me._fldLateChargeEnable.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldLateChargeEnable = value
                Me.SendPropertyChanged("fldLateChargeEnable")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldLateChargeFlatFee", DbType:="Money", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldLateChargeFlatFee() As System.Nullable(Of Decimal)
        Get
            Return Me._fldLateChargeFlatFee
        End Get
        Set
            If (Me._fldLateChargeFlatFee.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldLateChargeFlatFee = value
                Me.SendPropertyChanged("fldLateChargeFlatFee")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldLateChargeInterestRate", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldLateChargeInterestRate() As System.Nullable(Of Double)
        Get
            Return Me._fldLateChargeInterestRate
        End Get
        Set
            If (Me._fldLateChargeInterestRate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldLateChargeInterestRate = value
                Me.SendPropertyChanged("fldLateChargeInterestRate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldLateChargeType", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldLateChargeType() As System.Nullable(Of Integer)
        Get
            Return Me._fldLateChargeType
        End Get
        Set
            If (Me._fldLateChargeType.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldLateChargeType = value
                Me.SendPropertyChanged("fldLateChargeType")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldLetterShowRates", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldLetterShowRates() As System.Nullable(Of Boolean)
        Get
            Return Me._fldLetterShowRates
        End Get
        Set
            If (Me._fldLetterShowRates.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldLetterShowRates = value
                Me.SendPropertyChanged("fldLetterShowRates")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPayNowExpiryDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPayNowExpiryDate() As System.Nullable(Of Date)
        Get
            Return Me._fldPayNowExpiryDate
        End Get
        Set
            If (Me._fldPayNowExpiryDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPayNowExpiryDate = value
                Me.SendPropertyChanged("fldPayNowExpiryDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPayNowIsPaid", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPayNowIsPaid() As System.Nullable(Of Boolean)
        Get
            Return Me._fldPayNowIsPaid
        End Get
        Set
            If (Me._fldPayNowIsPaid.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPayNowIsPaid = value
                Me.SendPropertyChanged("fldPayNowIsPaid")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPayNowMerchantProfileID", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPayNowMerchantProfileID() As String
        Get
            Return Me._fldPayNowMerchantProfileID
        End Get
        Set
            If (String.Equals(Me._fldPayNowMerchantProfileID, value) = false) Then
                Me.SendPropertyChanging
                Me._fldPayNowMerchantProfileID = value
                Me.SendPropertyChanged("fldPayNowMerchantProfileID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPayNowToken", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPayNowToken() As String
        Get
            Return Me._fldPayNowToken
        End Get
        Set
            If (String.Equals(Me._fldPayNowToken, value) = false) Then
                Me.SendPropertyChanging
                Me._fldPayNowToken = value
                Me.SendPropertyChanged("fldPayNowToken")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldQBHide", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldQBHide() As System.Nullable(Of Boolean)
        Get
            Return Me._fldQBHide
        End Get
        Set
            If (Me._fldQBHide.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldQBHide = value
                Me.SendPropertyChanged("fldQBHide")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldQBID", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldQBID() As String
        Get
            Return Me._fldQBID
        End Get
        Set
            If (String.Equals(Me._fldQBID, value) = false) Then
                Me.SendPropertyChanging
                Me._fldQBID = value
                Me.SendPropertyChanged("fldQBID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldinvoiceBalanceTotal", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldinvoiceBalanceTotal() As System.Nullable(Of Double)
        Get
            Return Me._fldinvoiceBalanceTotal
        End Get
        Set
            If (Me._fldinvoiceBalanceTotal.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldinvoiceBalanceTotal = value
                Me.SendPropertyChanged("fldinvoiceBalanceTotal")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldinvoiceCompanyState", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldinvoiceCompanyState() As String
        Get
            Return Me._fldinvoiceCompanyState
        End Get
        Set
            If (String.Equals(Me._fldinvoiceCompanyState, value) = false) Then
                Me.SendPropertyChanging
                Me._fldinvoiceCompanyState = value
                Me.SendPropertyChanged("fldinvoiceCompanyState")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldinvoiceDefaultEmailFormat", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldinvoiceDefaultEmailFormat() As System.Nullable(Of Integer)
        Get
            Return Me._fldinvoiceDefaultEmailFormat
        End Get
        Set
            If (Me._fldinvoiceDefaultEmailFormat.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldinvoiceDefaultEmailFormat = value
                Me.SendPropertyChanged("fldinvoiceDefaultEmailFormat")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldinvoiceDefaultPrintColumns", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldinvoiceDefaultPrintColumns() As System.Nullable(Of Boolean)
        Get
            Return Me._fldinvoiceDefaultPrintColumns
        End Get
        Set
            If (Me._fldinvoiceDefaultPrintColumns.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldinvoiceDefaultPrintColumns = value
                Me.SendPropertyChanged("fldinvoiceDefaultPrintColumns")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldinvoiceDefaultPrintRates", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldinvoiceDefaultPrintRates() As System.Nullable(Of Boolean)
        Get
            Return Me._fldinvoiceDefaultPrintRates
        End Get
        Set
            If (Me._fldinvoiceDefaultPrintRates.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldinvoiceDefaultPrintRates = value
                Me.SendPropertyChanged("fldinvoiceDefaultPrintRates")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldinvoiceDefaultToBeEmailed", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldinvoiceDefaultToBeEmailed() As System.Nullable(Of Boolean)
        Get
            Return Me._fldinvoiceDefaultToBeEmailed
        End Get
        Set
            If (Me._fldinvoiceDefaultToBeEmailed.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldinvoiceDefaultToBeEmailed = value
                Me.SendPropertyChanged("fldinvoiceDefaultToBeEmailed")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldinvoiceFontSize", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldinvoiceFontSize() As System.Nullable(Of Integer)
        Get
            Return Me._fldinvoiceFontSize
        End Get
        Set
            If (Me._fldinvoiceFontSize.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldinvoiceFontSize = value
                Me.SendPropertyChanged("fldinvoiceFontSize")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldinvoiceZeroAmountDesc", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldinvoiceZeroAmountDesc() As String
        Get
            Return Me._fldinvoiceZeroAmountDesc
        End Get
        Set
            If (String.Equals(Me._fldinvoiceZeroAmountDesc, value) = false) Then
                Me.SendPropertyChanging
                Me._fldinvoiceZeroAmountDesc = value
                Me.SendPropertyChanged("fldinvoiceZeroAmountDesc")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldinvoicecompanyZip", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldinvoicecompanyZip() As String
        Get
            Return Me._fldinvoicecompanyZip
        End Get
        Set
            If (String.Equals(Me._fldinvoicecompanyZip, value) = false) Then
                Me.SendPropertyChanging
                Me._fldinvoicecompanyZip = value
                Me.SendPropertyChanged("fldinvoicecompanyZip")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QBOHide", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property QBOHide() As System.Nullable(Of Boolean)
        Get
            Return Me._QBOHide
        End Get
        Set
            If (Me._QBOHide.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._QBOHide = value
                Me.SendPropertyChanged("QBOHide")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="tblInvoice_tblPaymentInvoice", Storage:="_tblPaymentInvoices", ThisKey:="fldInvoiceID", OtherKey:="fldPIInvoiceID")>  _
    Public Property tblPaymentInvoices() As System.Data.Linq.EntitySet(Of tblPaymentInvoice)
        Get
            Return Me._tblPaymentInvoices
        End Get
        Set
            Me._tblPaymentInvoices.Assign(value)
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, tblInvoice.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
    
    Private Sub attach_tblPaymentInvoices(ByVal entity As tblPaymentInvoice)
        Me.SendPropertyChanging
        entity.tblInvoice = Me
    End Sub
    
    Private Sub detach_tblPaymentInvoices(ByVal entity As tblPaymentInvoice)
        Me.SendPropertyChanging
        entity.tblInvoice = Nothing
    End Sub
End Class
