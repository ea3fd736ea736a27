' Computes a contact's balance figures from invoice, payment and payment-to-invoice rows, and
' loads or refreshes the Invoice objects held in this list. CalculateBeginningBalance takes the
' invoice amount as of a date and subtracts payments and unapplied credits, each found by its own
' query. The Get overloads wrap a found row in a new Invoice and add it to the list. RefreshItem
' and Reload re-read tracked rows through the shared data context db.
Imports System.Data.Linq.SqlClient

Partial Public Class InvoiceManager
    Inherits IRefreshableList(Of Invoice)
    Implements IDisposable


    Public Function CalculateCreditsByDate(ByVal dtDate As Date, ByVal contactID As Integer) As Double
        Dim credits As Double = 0

        ' Credits count only when the contact's company has IncludeCredits set; otherwise the
        ' result stays 0.
        If LinqLayer.MyCompany.Cache(Utility.GetContactCompanyID(contactID)).MyCompany1.IncludeCredits = True Then
            ' Each payment counts with its amount minus what tblPaymentInvoice applied from it.
            ' The RIGHT JOIN keeps payments never applied, and COALESCE turns their missing sum
            ' into 0. A payment of 100 with 60 applied adds 40. The date is written in invariant
            ' ISO form, so the text comparison does not depend on the machine's culture.
            credits = nz(DLookup("SUM(p.fldPaymentAmount - COALESCE(pi.Amount, 0))",
                                 "( SELECT fldPIPaymentID, SUM(fldPIAmount) as Amount FROM tblPaymentInvoice GROUP BY fldPIPaymentID ) as PI RIGHT JOIN tblPayment p ON pi.fldPIPaymentID = p.fldPaymentID",
                                "p.fldPaymentContactID = " & contactID & " AND p.fldPaymentDate <= '" & dtDate.ToString("yyyy-MM-dd'T'HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "'"), 0)
        End If

        Return credits
    End Function
    ''' <summary>
    ''' Get the Beginning Balance from the Customer's first Invoice
    ''' as of the date passed
    ''' </summary>
    Public Function CalculateBeginningBalance(ByVal dtDate As Date, ByVal ContactID As Integer) As Double

        Dim Invoices As Double


        Invoices = Me.CalculateInvoiceAmountByDate(dtDate, ContactID, 0)

        Dim Payments As Double = Me.CalculatePaymentsByDate(dtDate, ContactID)

        '' so here we update this to find if the invoice is paid by a credit memo
        Dim Credits As Double = Me.CalculateCreditsByDate(dtDate, ContactID)


        ' Invoices of 500, payments of 300 and credits of 40 give a beginning balance of 160.
        Return Invoices - Payments - Credits

    End Function

    Public Function GetContactTotalInvoices(ByVal ContactID As Integer) As Double
        ' Only rows with status above 2 and a non-negative amount count here. Negative amounts are
        ' credit memos, which GetContactTotalCreditMemos sums.
        Dim qry = From x In db.tblInvoices Where x.fldInvoiceContactID = ContactID And x.fldInvoiceStatusID > 2 And x.fldInvoiceAmount >= 0
        Dim total As Double = 0

        For Each inv In qry
            ' Null amount, finance charge or discount fields count as 0.
            total += inv.fldInvoiceAmount.GetValueOrDefault() + inv.fldFinanceChargeAmount.GetValueOrDefault() + inv.fldInvoiceDiscount.GetValueOrDefault()
        Next

        Return Math.Round(total, 2)
    End Function

    Public Function GetContactTotalCreditMemos(ByVal ContactID As Integer) As Double
        Dim qry = From x In db.tblInvoices Where x.fldInvoiceContactID = ContactID And x.fldInvoiceAmount < 0 And x.fldInvoiceStatusID > 2
        Dim total As Double = 0

        For Each inv In qry
            ' Amount and discount are added as Decimal before the result is converted to Double.
            total += CDbl(Decimal.Add(inv.fldInvoiceAmount.GetValueOrDefault(), inv.fldInvoiceDiscount.GetValueOrDefault())) + inv.fldFinanceChargeAmount.GetValueOrDefault()
        Next

        Return Math.Round(total, 2)


    End Function
    Public Function GetAppliedCreditMemos(ByVal ContactID As Integer) As Double
        ' Joins each of the contact's credit memos to the payment-invoice rows that applied it,
        ' and sums only positive applied amounts.
        Dim qry = From x In db.tblInvoices Join y In db.tblPaymentInvoices On x.fldInvoiceID Equals y.fldPICreditMemoID Where x.fldInvoiceContactID = ContactID

        Dim total As Double = 0

        For Each row In qry
            If row.y.fldPIAmount > 0 Then
                total += row.y.fldPIAmount
            End If
        Next


        Return total


    End Function

    Public Function GetAppliedCreditMemos(ByVal ContactID As Integer, ByVal BeginDate As Date, ByVal EndDate As Date) As Double
        ' The window excludes BeginDate and includes EndDate. The memo itself must also be dated
        ' after BeginDate.
        Dim qry = From x In db.tblInvoices Join y In db.tblPaymentInvoices On x.fldInvoiceID Equals y.fldPICreditMemoID Where x.fldInvoiceContactID = ContactID And y.fldPIDate > BeginDate And y.fldPIDate <= EndDate And x.fldInvoiceDate > BeginDate

        Dim total As Double = 0

        For Each row In qry
            If row.y.fldPIAmount > 0 Then
                total += row.y.fldPIAmount
            End If
        Next


        Return total


    End Function

    Private Sub Inv_SaveRequested(ByRef inv As Invoice)
        Save(inv)
    End Sub

    Public Sub Reload(ByVal inv As Invoice)
        db.Refresh(System.Data.Linq.RefreshMode.OverwriteCurrentValues, inv.InvoiceTable)
    End Sub

    ''' <summary>
    ''' Get an Invoice from the db and add it to the list
    ''' </summary>
    ''' <param name="invoiceID">Specific invoice primary key (identifier (ID))</param>
    ''' <returns>Invoice object, null (Nothing in vb.net) if not found</returns>
    Public Overrides Function [Get](ByVal invoiceID As Integer) As Invoice
        Dim qry = db.tblInvoices.FirstOrDefault(Function(x) x.fldInvoiceID = invoiceID)

        If Not qry Is Nothing Then
            Dim inv = New Invoice(qry)
            Add(inv)
            Return inv
        Else
            Return Nothing
        End If
    End Function

    Public Overloads Function [Get](ByVal invoiceNumber As String) As Invoice

        ' The number is compared as a Double. A non-numeric string makes CDbl throw.
        Dim qry = db.tblInvoices.FirstOrDefault(Function(x) x.fldInvoiceNumber = CDbl(invoiceNumber))

        If Not qry Is Nothing Then
            Dim inv = New Invoice(qry)
            Add(inv)
            Return inv
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' If the invoice is in the list, requery the db and overwrite its values;
    ''' otherwise get it from the db and add it to the list
    ''' </summary>
    Public Overrides Sub RefreshItem(ByVal itemID As Integer)
        Dim inv = Me.FirstOrDefault(itemID)

        If inv Is Nothing Then
            Dim tbl = db.tblInvoices.FirstOrDefault(Function(x) x.fldInvoiceID = itemID)
            If Not tbl Is Nothing Then
                Add(New Invoice(tbl))
            End If
        Else
            ' An invoice already in the list is refreshed in place by the overload below instead
            ' of being added again.
            RefreshItem(inv)
        End If

    End Sub
    Public Overrides Sub RefreshItem(ByVal itm As Invoice)
        ' OverwriteCurrentValues replaces any unsaved changes on the tracked row with the database
        ' values.
        db.Refresh(System.Data.Linq.RefreshMode.OverwriteCurrentValues, itm.InvoiceTable)
    End Sub

End Class
