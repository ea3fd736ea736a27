Imports otcore.S
Imports otcore
Imports ot.ImportLayer
Imports ot.Validation
Imports ElviLor.AccountingPackages
Imports Newtonsoft.Json.Linq
Imports OTLogistics.Extensions

Partial Public Class InvoiceManager
    Inherits IRefreshableList(Of Invoice)
    Implements IDisposable

#Region "Enums"
    ''' <summary> Types of ID's that can retrieve an invoice </summary>
    Public Enum ID_Type
        InvoiceID = 1
        InvoiceIDs = 2
        InvoiceNumber = 3
        InvoiceNumbers = 4
        ProgressBillID = 5
        ProFileID = 6
        ProjectID = 7
    End Enum
    Public Enum PayNowStatus
        Active = 0
        Expired = 1
        Paid = 2
        Canceled = 3
    End Enum
    Public Enum InvoiceStatus
        ' Enumeration of possible states of invoices (billing)
        In_Process = 1
        Review = 2
        Final = 3
        Partial_Paid = 4
        Paid_In_Full = 5
        Written_Off = 6
    End Enum
    ''' <summary> Levels of Detail for invoice report </summary>
    Public Enum InvoiceDetailLevel
        Summary_Detail = 256
        Partial_Detail = 512
        Full_Detail = 1024
    End Enum
    ''' <summary> Types of grouping for invoice report </summary>
    Public Enum InvoiceType
        Summary_Invoice = 1
        WorkCode_Invoice = 2
        Department_Invoice = 3
        Group_Invoice = 4
        Date_Invoice = 5
        Staff_Invoice = 6
        Legal_Invoice = 7
        Project_Invoice = 8
        Custom_Invoice = 9
        Credit_Memo = 10
    End Enum
    ''' <summary> Optimization </summary>
    Public Enum Optimization_Type
        None = 0
        QuickBooksSync = 1
    End Enum

    ''' <summary>
    ''' Enum representing standard sizes for invoice footers (measured in inches)
    ''' </summary>
    Public Enum FooterSize
        HalfInch = 1
        ThreeQuarterInch = 2
        OneInch = 3
        OneandOneQuarterInch = 4
        OneandOneHalfInch = 5
        OneandThreeQuartersInch = 6
        TwoInch = 7
    End Enum

    ''' <summary>
    ''' Enum representing standard page margin sizes (measured in inches)
    ''' </summary>
    Public Enum PageMargin
        Half = 1
        ThreeQuarters = 2
        One = 3
    End Enum

#End Region

#Region "Delegates"

    Public Delegate Sub MassInvoiceProgressReportedHandler(ByVal count As Integer, ByVal index As Integer)

#End Region

#Region "Properties"

    ''' <summary>The date range and pay-now filter Records applies (NullDate: no range).</summary>
    Private Property DateStart As Date = NullDate
    Private Property DateEnd As Date = NullDate
    Private Property NoDuplicateRefNum As Boolean = False

    Private _records As List(Of Invoice)
    ''' <summary> Set of invoices </summary>
    Private Property Records() As List(Of Invoice)
        Get
            Try
                ' The first read after a load uses the context as it stands. Every later read
                ' refreshes it and fixes null discounts first, so each access queries the database
                ' again and builds new Invoice objects.
                If Not InitialLoad Then
                    RefreshDataContext()
                    FixNullDiscounts()
                End If
                ' Cleared here so the refresh is skipped only once.
                InitialLoad = False

                ' The range applies only when both ends are set, and both end dates are included.
                ' If either one is NullDate, all invoices are loaded.
                If Me.DateStart <> NullDate AndAlso Me.DateEnd <> NullDate Then
                    ' With NoDuplicateRefNum, an invoice is left out only when it has a pay-now
                    ' token and its request is canceled. Invoices without a token are always kept.
                    Return (From x In db.tblInvoices
                                   Where If(NoDuplicateRefNum, If(x.fldPayNowToken <> String.Empty, Not x.PayNowIsCanceled = True, If(x.fldPayNowToken <> Nothing, Not x.PayNowIsCanceled = True, True)), True) _
                                   AndAlso (x.fldInvoiceDate >= Me.DateStart) _
                                   AndAlso (x.fldInvoiceDate <= Me.DateEnd) _
                                   Select New Invoice(x, Me)).ToList
                Else
                    Return (From x In db.tblInvoices
                                   Where If(NoDuplicateRefNum = True, If(x.fldPayNowToken <> String.Empty, Not x.PayNowIsCanceled = True, If(x.fldPayNowToken <> Nothing, Not x.PayNowIsCanceled = True, True)), True) _
                                   Select New Invoice(x, Me)).ToList
                End If
            Catch ex As Exception
                ' Any failure is passed on to the caller with its original stack trace.
                Throw
            End Try
        End Get
        Set(ByVal value As List(Of Invoice))
            _records = value
        End Set
    End Property

#End Region


End Class
