' Builds invoices from time cards that have no invoice yet. A card counts as uninvoiced when its
' invoice ID is zero or null. Each path joins tblTimeCards to tblContacts, collects time card IDs
' for a billing contact, wraps them in a TimeCardManager and passes that to CreateNewInvoice. The
' mass overload groups cards by billing contact, reports progress per group and saves each invoice
' with the given status and date. The single-contact overload can narrow the cards to selected IDs
' before creating the invoice.
Imports otp.schd

Partial Public Class InvoiceManager
    Inherits IRefreshableList(Of Invoice)
    Implements IDisposable

    ''' <summary>
    ''' Creates a new Invoice record in the database from billable TimeCards.
    ''' </summary>
    ''' <returns>A reference to the newly created invoice.</returns>
    Public Function CreateInvoiceForBillableTimeCards(ContactID As Integer) As Invoice

        ' Selects billable cards whose contact bills to ContactID, with invoice code 1 or 4 and no
        ' invoice ID; only the IDs reach TimeCardManager.
        Dim tmr = New TimeCardManager(
            (From x In db.tblTimeCards
             Join c In db.tblContacts On x.fldTimeCardContactID Equals c.fldContactID
             Where x.fldTimeCardBillable = True And
                            c.fldBillingContactID = ContactID And
                        (x.fldTimeCardInvoiceCodeID = 1 _
                            Or x.fldTimeCardInvoiceCodeID = 4)
             Select x).
                        Where(Function(tc) tc.fldTimeCardInvoiceID = 0 Or tc.fldTimeCardInvoiceID.HasValue = False).
                        Select(Function(tc) tc.fldTimeCardID).ToList())

        ' The invoice is returned without Save being called here, unlike in the MarkedBill
        ' overloads.
        Return CreateNewInvoice(ContactID, tmr)

    End Function

    ''' <summary>
    ''' Creates invoices for time cards that have the invoice checkbox on.
    ''' </summary>
    ''' <returns>The number of invoices created</returns>
    Public Function CreateInvoiceForTimeCardsMarkedBill(InvoiceDate As Date,
                                                        InitialStatus As InvoiceStatus,
                                                        Optional SelectedTimeCards As List(Of Integer) = Nothing,
                                                        Optional cb As MassInvoiceProgressReportedHandler = Nothing) As Integer
        ' Grouping by the contact's billing contact means several contacts that share one billing
        ' contact yield one invoice; only invoice code 1 qualifies here.
        Dim q = (From x In db.tblTimeCards
                 Join c In db.tblContacts On x.fldTimeCardContactID Equals c.fldContactID
                 Where x.fldTimeCardBillable = True And
                        x.fldTimeCardInvoiceCodeID = 1 And
                        (x.fldTimeCardInvoiceID = 0 Or x.fldTimeCardInvoiceID.HasValue = False)).
                GroupBy(Function(tc) tc.c.fldBillingContactID)

        ' Count runs the grouped query once, and the For Each runs it again.
        Dim total = q.Count()
        Dim i = 0
        For Each g In q
            ' pct is the share finished before this group; for example, i = 1 of total = 4 gives
            ' 0.25, shown as 25.00%.
            Dim pct = Math.Round(i / total, 2)
            If cb Is Nothing Then
                Utility.DisplayStatusText($"Creating Invoices : {pct.ToString("#,##0.00%")} Complete", "PelriNor")
            Else
                ' The handler runs asynchronously with total and i, and the empty lambda serves as
                ' its completion callback.
                cb.BeginInvoke(total, i, Sub()
                                         End Sub, Nothing)
            End If

            Dim tclist = (From tc In g
                         Select tc.x.fldTimeCardID).ToList()

            ' The key is a nullable billing contact ID and is unwrapped when the invoice is
            ' created.
            Dim ContactID = g.Key

            Dim Tm As New TimeCardManager(tclist)

            If SelectedTimeCards IsNot Nothing Then
                ' The filter runs after grouping, so a group can be left with no cards, and an
                ' invoice is still created, saved and counted for it.
                Tm.RemoveAll(Function(t) Not SelectedTimeCards.Contains(t.TimeCardID))
            End If

            Dim Inv = CreateNewInvoice(ContactID.Value, Tm)
            Inv.InvoiceStatus = InitialStatus
            Inv.InvoiceDate = InvoiceDate
            Save(Inv)
            i += 1
        Next

        Utility.CloseStatusText()

        ' i equals the number of groups processed, which is the number of invoices saved.
        Return i
    End Function

    Public Function CreateInvoiceForTimeCardsMarkedBill(ContactID As Integer,
                                                        invoiceDate As Date,
                                                        InitialStatus As InvoiceStatus,
                                                        Optional SelectedTimeCards As List(Of Integer) = Nothing,
                                                        Optional SelectedTimeCardID As Integer = 0) As Integer
        ' This query does not check the billable flag, but it skips cards whose Invoiced flag is
        ' true; a null flag counts as false.
        Dim Tm As New TimeCardManager(
            (From x In db.tblTimeCards
             Join c In db.tblContacts On x.fldTimeCardContactID Equals c.fldContactID
             Where c.fldBillingContactID = ContactID And
                        x.fldTimeCardInvoiceCodeID = 1 And
                        x.fldTimeCardInvoiced.GetValueOrDefault(False) = False
             Select x).
                        Where(Function(tc) tc.fldTimeCardInvoiceID = 0 Or tc.fldTimeCardInvoiceID.HasValue = False).
                        Select(Function(tc) tc.fldTimeCardID).ToList())

        If SelectedTimeCards IsNot Nothing Then
            Tm.RemoveAll(Function(t) Not SelectedTimeCards.Contains(t.TimeCardID))
        End If

        ' Both filters apply in turn, and a SelectedTimeCardID of 0 or less leaves the list
        ' unchanged.
        If SelectedTimeCardID > 0 Then
            Tm.RemoveAll(Function(t) t.TimeCardID <> SelectedTimeCardID)
        End If

        Dim Inv = CreateNewInvoice(ContactID, Tm)
        Inv.InvoiceStatus = InitialStatus
        Inv.InvoiceDate = invoiceDate
        Save(Inv)

        ' Returns the saved invoice's ID rather than a count.
        Return Inv.InvoiceID
    End Function

End Class
