' Loads time cards as TimeCard objects, either filtered by invoiced state for current contacts or
' matched to the IDs of one or more invoices. Each loader first refreshes the data context unless
' InitialLoad is set, then clears that flag, so only the first call after it is set skips the
' refresh.
Option Strict Off

Partial Public Class TimeCardManager
    Inherits IRefreshableList(Of TimeCard)

    Public Overridable Function LoadTimeCards(invoiced As InvoicedType) As List(Of TimeCard)
        If Not InitialLoad Then RefreshDataContext()
        InitialLoad = False

        Dim qry2 As IQueryable(Of TimeCard)
        ' Every branch joins to contacts and keeps only cards whose contact is current.
        Select Case invoiced
            ' Dont_Care ignores the invoiced flag but still requires billable, with a null
            ' billable flag counted as false.
            Case InvoicedType.Dont_Care
                qry2 = (
                 From x In db.tblTimeCards
                     Join y In db.tblContacts On x.fldTimeCardContactID Equals y.fldContactID
                     Where y.fldCurrent = True And x.fldTimeCardBillable.GetValueOrDefault(False) = True
                     Select New TimeCard(x))
            Case InvoicedType.Invoiced
                qry2 = (
                 From x In db.tblTimeCards
                     Join y In db.tblContacts On x.fldTimeCardContactID Equals y.fldContactID
                     Where y.fldCurrent = True And x.fldTimeCardInvoiced.GetValueOrDefault(False) = True And x.fldTimeCardBillable = True
                     Select New TimeCard(x))
            ' GetValueOrDefault counts a null invoiced flag as not invoiced, so such cards land
            ' here.
            Case InvoicedType.Not_Invoiced
                qry2 = (
                 From x In db.tblTimeCards
                     Join y In db.tblContacts On x.fldTimeCardContactID Equals y.fldContactID
                     Where y.fldCurrent = True And x.fldTimeCardInvoiced.GetValueOrDefault(False) = False And x.fldTimeCardBillable = True
                     Select New TimeCard(x))
            ' Any other value returns billable cards for current contacts whatever their invoiced
            ' state.
            Case Else
                qry2 = (
                 From x In db.tblTimeCards
                     Join y In db.tblContacts On x.fldTimeCardContactID Equals y.fldContactID
                     Where y.fldCurrent = True And x.fldTimeCardBillable = True
                     Select New TimeCard(x))
        End Select

        Return qry2.ToList()
    End Function

    Public Overridable Function LoadTimeCardsForInvoice(invoice As Invoice) As List(Of TimeCard)
        If Not InitialLoad Then RefreshDataContext()
        InitialLoad = False

        ' An invoice ID of 0 returns an empty list without querying.
        If invoice.InvoiceID = 0 Then Return New List(Of TimeCard)()

        Dim qry2 = From x In db.tblTimeCards Where x.fldTimeCardInvoiceID = invoice.InvoiceID

        Return (From x In qry2 Select New TimeCard(x)).ToList()
    End Function

    Public Overridable Function BulkLoadTimeCardsForInvoice(invoices As List(Of Invoice)) As List(Of TimeCard)
        If Not InitialLoad Then RefreshDataContext()
        InitialLoad = False

        If invoices.Count = 0 Then Return New List(Of TimeCard)()

        Dim invoiceIDs = New List(Of Integer)

        For Each invoice In invoices
            invoiceIDs.Add(invoice.InvoiceID)
        Next

        ' Contains matches every listed ID in one query, e.g. IDs 3 and 7 return cards linked to
        ' either invoice.
        Dim qry2 = From x In db.tblTimeCards Where invoiceIDs.Contains(x.fldTimeCardInvoiceID)

        Return (From x In qry2 Select New TimeCard(x)).ToList()
    End Function

End Class
