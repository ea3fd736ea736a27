' Builds date-ordered lists of Invoice objects for one contact from db.tblInvoices, each
' constructed with this manager as owner. All three functions share the InitialLoad flag: the
' first call queries the current data context as is, and every later call first refreshes it and
' runs FixNullDiscounts. They differ only in their status and credit-memo filters.
Imports System.Data.Linq
Imports System.Data.Linq.SqlClient
Imports System.Net.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Windows.Documents
Imports Telerik.WinControls.UI
Imports System

Partial Public Class InvoiceManager
    Inherits IRefreshableList(Of Invoice)
    Implements IDisposable

#Region "Accessor Functions"

    Private Function getInPartialPaidCustomerInvoices(contactID As Integer, Optional unpaidIncluded As Boolean = False) As List(Of Invoice)
        If Not InitialLoad Then
            RefreshDataContext()
            FixNullDiscounts()
        End If

        InitialLoad = False


        If unpaidIncluded Then
            ' With unpaidIncluded, any status value up to Partial_Paid qualifies and credit memos
            ' are kept; If(..., False) turns a Nothing result from nullable comparisons into
            ' False, so those rows are dropped.
            Return (From x In db.tblInvoices Where If(x.fldInvoiceContactID = contactID And x.fldInvoiceStatusID <= InvoiceStatus.Partial_Paid, False) Order By x.fldInvoiceDate Select New Invoice(x, Me)).ToList
        Else
            ' Otherwise only rows whose status is exactly Partial_Paid and that are not credit
            ' memos are returned.
            Return (From x In db.tblInvoices Where If(x.fldInvoiceContactID = contactID And x.fldInvoiceStatusID = InvoiceStatus.Partial_Paid And Not x.fldInvoiceTypeNewID = InvoiceType.Credit_Memo, False) Order By x.fldInvoiceDate Select New Invoice(x, Me)).ToList
        End If

    End Function


    Private Function getCustomerInvoices(contactID As Integer, Optional unpaidIncluded As Boolean = False, Optional creditMemoIncluded As Boolean = True) As List(Of Invoice)
        If Not InitialLoad Then
            RefreshDataContext()
            FixNullDiscounts()
        End If

        InitialLoad = False


        If unpaidIncluded Then
            If creditMemoIncluded Then
                Return (From x In db.tblInvoices Where If(x.fldInvoiceContactID = contactID And x.fldInvoiceStatusID <= InvoiceStatus.Partial_Paid, False) Order By x.fldInvoiceDate Select New Invoice(x, Me)).ToList
            Else
                Return (From x In db.tblInvoices Where If(x.fldInvoiceContactID = contactID And x.fldInvoiceStatusID <= InvoiceStatus.Partial_Paid And Not x.fldInvoiceTypeNewID = InvoiceType.Credit_Memo, False) Order By x.fldInvoiceDate Select New Invoice(x, Me)).ToList
            End If

        Else
            If creditMemoIncluded Then
                ' When unpaidIncluded is False there is no status condition, so invoices of every
                ' status for the contact are returned.
                Return (From x In db.tblInvoices Where If(x.fldInvoiceContactID = contactID, False) Order By x.fldInvoiceDate Select New Invoice(x, Me)).ToList
            Else
                Return (From x In db.tblInvoices Where If(x.fldInvoiceContactID = contactID And Not x.fldInvoiceTypeNewID = InvoiceType.Credit_Memo, False) Order By x.fldInvoiceDate Select New Invoice(x, Me)).ToList
            End If

        End If

    End Function

    ''' <summary>
    ''' Returns the same rows as getCustomerInvoices(contactID, True) with credit memos included.
    ''' </summary>
    Private Function getCustomerUnpaidOrPartialInvoices(contactID As Integer) As List(Of Invoice)
        If Not InitialLoad Then
            RefreshDataContext()
            FixNullDiscounts()
        End If

        InitialLoad = False


        Return (From x In db.tblInvoices Where If(x.fldInvoiceContactID = contactID And x.fldInvoiceStatusID <= InvoiceStatus.Partial_Paid, False) Order By x.fldInvoiceDate Select New Invoice(x, Me)).ToList


    End Function

#End Region

End Class
