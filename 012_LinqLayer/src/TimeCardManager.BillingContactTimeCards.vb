' Returns the time cards charged to one billing contact within a date window, filtered by invoice
' state. GetTimeCards reads the manager's data context and its InitialLoad flag, which it also
' clears, so it shares that state with the manager. Every branch joins time cards to contacts and
' keeps those whose contact has the given billingContactID. Each branch orders the rows by date,
' then start time, newest first, and wraps each row in a new TimeCard.
Imports System.Data.Linq.SqlClient
Imports System.Data.Linq

Partial Public Class TimeCardManager
    Inherits IRefreshableList(Of TimeCard)

    Partial Friend NotInheritable Class BillingContactTimeCardsQuery

        ''' <summary>
        ''' ToList runs the query at once against manager.db, so the caller gets a fixed list that
        ''' later context refreshes do not change.
        ''' </summary>
        Friend Function GetTimeCards() As List(Of TimeCard)

            ' The first call skips the refresh; every later call refreshes the context before
            ' querying, so results show changes made since the last lookup.
            If Not manager.InitialLoad Then
                ' The flag is tested before it is cleared on the next line; reversing the two
                ' would make even the first call refresh.
                manager.RefreshDataContext()
            End If
            ' Clearing the flag here means every call after the first takes the refresh path
            ' above.
            manager.InitialLoad = False

            ' invoiceType picks one of five queries. All share the billing contact join and the
            ' date window. Only Include_Non_Billable drops the billable and invoice code tests.
            Select Case invoiceType
                Case InvoicedType.Dont_Care
                    ' The invoiced flag is not tested, so invoiced, uninvoiced and null entries
                    ' all appear. Time components are dropped from startDate and endDate.
                    ' If endDate is 5 Mar 14:30, the upper bound is 5 Mar 23:59:00.
                    Return (From x In manager.db.tblTimeCards
                            Join c In manager.db.tblContacts _
                             On x.fldTimeCardContactID Equals c.fldContactID
                            Where c.fldBillingContactID = billingContactID And
                                      x.fldTimeCardBillable = True _
                                      And (x.fldTimeCardInvoiceCodeID <> 3 And x.fldTimeCardInvoiceCodeID <> 2) _
                                      And (x.fldTimeCardDate >= startDate.Date And x.fldTimeCardDate <= endDate.Date.AddDays(1).AddMinutes(-1))
                            Order By x.fldTimeCardDate Descending, x.fldTimeCardStartTime Descending
                            Select New TimeCard(x)).ToList

                ' Equality with a null flag is never true, so null-flagged cards are left out
                ' here.
                Case InvoicedType.Invoiced
                    ' Beyond the shared tests, this query keeps only cards whose invoiced flag is
                    ' True.
                    Return (From x In manager.db.tblTimeCards
                            Join c In manager.db.tblContacts _
                             On x.fldTimeCardContactID Equals c.fldContactID
                            Where x.fldTimeCardInvoiced = True And
                                  c.fldBillingContactID = billingContactID And
                                      x.fldTimeCardBillable = True _
                                      And (x.fldTimeCardInvoiceCodeID <> 3 And x.fldTimeCardInvoiceCodeID <> 2) _
                                      And (x.fldTimeCardDate >= startDate.Date And x.fldTimeCardDate <= endDate.Date.AddDays(1).AddMinutes(-1))
                            Order By x.fldTimeCardDate Descending, x.fldTimeCardStartTime Descending
                            Select New TimeCard(x)).ToList

                ' Not invoiced here means the flag is False or has no value.
                Case InvoicedType.Not_Invoiced
                    ' The HasValue test is needed because a null flag fails the "= False"
                    ' comparison and would otherwise be dropped.
                    Return (From x In manager.db.tblTimeCards
                            Join c In manager.db.tblContacts _
                             On x.fldTimeCardContactID Equals c.fldContactID
                            Where (x.fldTimeCardInvoiced.HasValue = False Or x.fldTimeCardInvoiced = False) And
                                  c.fldBillingContactID = billingContactID And
                                      x.fldTimeCardBillable = True _
                                      And (x.fldTimeCardInvoiceCodeID <> 3 And x.fldTimeCardInvoiceCodeID <> 2) _
                                      And (x.fldTimeCardDate >= startDate.Date And x.fldTimeCardDate <= endDate.Date.AddDays(1).AddMinutes(-1))
                            Order By x.fldTimeCardDate Descending, x.fldTimeCardStartTime Descending
                            Select New TimeCard(x)).ToList

                ' This case skips the billable test and the invoice code test, so codes 2 and 3
                ' appear here. The invoiced flag is also not tested.
                Case InvoicedType.Include_Non_Billable

                    ' The inner join drops any time card whose contact ID matches no contact row,
                    ' in this and every other branch.
                    Return (From x In manager.db.tblTimeCards
                            Join c In manager.db.tblContacts _
                             On x.fldTimeCardContactID Equals c.fldContactID
                            Where c.fldBillingContactID = billingContactID _
                                      And (x.fldTimeCardDate >= startDate.Date And x.fldTimeCardDate <= endDate.Date.AddDays(1).AddMinutes(-1))
                            Order By x.fldTimeCardDate Descending, x.fldTimeCardStartTime Descending
                            Select New TimeCard(x)).ToList

                ' Any other invoiceType value gets the same filter as Dont_Care.
                Case Else
                    Return (From x In manager.db.tblTimeCards
                            Join c In manager.db.tblContacts _
                             On x.fldTimeCardContactID Equals c.fldContactID
                            Where c.fldBillingContactID = billingContactID And
                                           x.fldTimeCardBillable = True _
                                         And (x.fldTimeCardInvoiceCodeID <> 3 And x.fldTimeCardInvoiceCodeID <> 2) _
                                         And (x.fldTimeCardDate >= startDate.Date And x.fldTimeCardDate <= endDate.Date.AddDays(1).AddMinutes(-1))
                            Order By x.fldTimeCardDate Descending, x.fldTimeCardStartTime Descending
                            Select New TimeCard(x)).ToList
            End Select
        End Function

    End Class

 End Class
