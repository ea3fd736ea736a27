Imports System.Data.Linq
Partial Public Class TimeCardManager
    Inherits IRefreshableList(Of TimeCard)

    ''' <summary> 
    ''' Gets Time Cards, used to generate invoices and for reporting for each client. 
    ''' </summary>
    ''' <param name="client">Client for which the Time Cards are being returned.</param>
    ''' <param name="invoiceType">Filter on the invoiced state of the Time Cards.</param>
    ''' <param name="cont">Contact linked to the Time Card.</param>
    Friend Function GetTimeCards(ByVal client As Client, ByVal invoiceType As InvoicedType, ByVal cont As TimeCardContact) As List(Of TimeCard)
        ' The first call uses the data context as it is, and every later call refreshes it before
        ' querying.
        If Not InitialLoad Then
            RefreshDataContext()
        End If

        InitialLoad = False

        Dim retval As List(Of TimeCard)

        ' List for all contacts that have this client as a Billing Contact.
        Dim billedContactIDs = (From c In db.tblContacts
                  Where c.fldBillingContactID = client.tblContact.fldContactID
                  Select c.fldContactID).ToList()

        ' Sort time cards by date and filter on the invoiced state.
        Select Case invoiceType
            Case InvoicedType.Dont_Care
                ' A card matches when its contact's billing contact is in billedContactIDs, so an empty list
                ' returns no cards. Results are newest first, with start time ordering cards on
                ' the same date.
                retval = (From x In db.tblTimeCards
                        Join c In db.tblContacts On x.fldTimeCardContactID Equals c.fldContactID
                        Where (billedContactIDs.Contains(c.fldBillingContactID) And _
                               x.fldTimeCardBillable = True) And _
                              ((x.fldTimeCardInvoiceCodeID <> TimeCard.InvoiceCode.NEVER) And _
                               (x.fldTimeCardInvoiceCodeID <> TimeCard.InvoiceCode.RETAINER))
                        Order By x.fldTimeCardDate Descending, x.fldTimeCardStartTime Descending
                        Select New TimeCard(x)).ToList()

            ' Cards with a null invoiced flag are left out.
            Case InvoicedType.Invoiced
                retval = (From x In db.tblTimeCards
                        Join c In db.tblContacts On x.fldTimeCardContactID Equals c.fldContactID
                        Where (x.fldTimeCardInvoiced = True And _
                               billedContactIDs.Contains(c.fldBillingContactID) And _
                               x.fldTimeCardBillable = True) And _
                              ((x.fldTimeCardInvoiceCodeID <> TimeCard.InvoiceCode.NEVER) And _
                               (x.fldTimeCardInvoiceCodeID <> TimeCard.InvoiceCode.RETAINER))
                        Order By x.fldTimeCardDate Descending, x.fldTimeCardStartTime Descending
                        Select New TimeCard(x)).ToList()

            ' Null invoiced flags count as not invoiced. The explicit Is Nothing test is needed
            ' because a SQL comparison with False never matches NULL.
            Case InvoicedType.Not_Invoiced
                retval = (From x In db.tblTimeCards
                        Join c In db.tblContacts On x.fldTimeCardContactID Equals c.fldContactID
                        Where ((x.fldTimeCardInvoiced Is Nothing Or x.fldTimeCardInvoiced = False) And _
                               billedContactIDs.Contains(c.fldBillingContactID) And _
                               x.fldTimeCardBillable = True) And _
                              ((x.fldTimeCardInvoiceCodeID <> TimeCard.InvoiceCode.NEVER) And _
                               (x.fldTimeCardInvoiceCodeID <> TimeCard.InvoiceCode.RETAINER))
                        Order By x.fldTimeCardDate Descending, x.fldTimeCardStartTime Descending
                        Select New TimeCard(x)).ToList()

            ' Only the billing-contact filter applies here, so non-billable, NEVER and RETAINER
            ' cards of every invoiced state are returned.
            Case InvoicedType.Include_Non_Billable 'Used for the client Detail Report
                retval = (From x In db.tblTimeCards
                         Join c In db.tblContacts On x.fldTimeCardContactID Equals c.fldContactID
                         Where billedContactIDs.Contains(c.fldBillingContactID)
                         Order By x.fldTimeCardDate Descending, x.fldTimeCardStartTime Descending
                         Select New TimeCard(x)).ToList()

            ' Any other value filters the same way as Dont_Care.
            Case Else
                retval = (From x In db.tblTimeCards
                        Join c In db.tblContacts On x.fldTimeCardContactID Equals c.fldContactID
                        Where (billedContactIDs.Contains(c.fldBillingContactID) And _
                               x.fldTimeCardBillable = True) And _
                              ((x.fldTimeCardInvoiceCodeID <> TimeCard.InvoiceCode.NEVER) And _
                               (x.fldTimeCardInvoiceCodeID <> TimeCard.InvoiceCode.RETAINER))
                        Order By x.fldTimeCardDate Descending, x.fldTimeCardStartTime Descending
                        Select New TimeCard(x)).ToList()

        End Select

        Return retval

    End Function

End Class
