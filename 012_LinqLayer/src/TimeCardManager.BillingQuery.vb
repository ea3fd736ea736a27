' Builds the list of time cards for one billing client, chosen by invoiced status. Callers set
' Manager, InvoicedFilter and BillingClientID, then call GetTimeCards. GetTimeCards refreshes the
' manager's data context unless this is the first load, then runs one LINQ to SQL query over
' Manager.db. Each branch joins time cards to contacts on the card's contact ID and keeps cards
' whose contact's billing contact ID equals BillingClientID. Results are sorted by date, then
' start time, both descending.
Imports System.Linq.Expressions
Imports PortalServiceModel
Imports System.Data.Linq

Partial Public Class TimeCardManager
    Inherits IRefreshableList(Of TimeCard)

    Partial Friend NotInheritable Class BillingQuery
        ''' <summary>
        ''' Supplies the data context and the InitialLoad flag, and GetTimeCards both reads and
        ''' changes them.
        ''' </summary>
        Friend Manager As TimeCardManager
        ''' <summary>
        ''' Picks the branch in GetTimeCards, and a value outside the named cases goes to Case Else,
        ''' which returns the same rows as Dont_Care.
        ''' </summary>
        Friend InvoicedFilter As InvoicedType
        Friend BillingClientID As Integer

        ''' <summary>
        ''' Returns the billing client's time cards filtered by invoiced status, newest first.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend Function GetTimeCards() As List(Of TimeCard)

            ' While InitialLoad is set, the query uses the context as it stands; otherwise it
            ' refreshes first so the query sees current rows. Clearing the flag means only a call
            ' made while it is set skips the refresh.
            If Not Manager.InitialLoad Then
                Manager.RefreshDataContext()
            End If
            Manager.InitialLoad = False

            Dim theresults As List(Of TimeCard)

            Select Case InvoicedFilter
                Case InvoicedType.Dont_Care 'if we don't care if the timecard is billed yet look at all billable cards.
                    ' Keeps billable cards whose invoice code is neither 3 nor 2, whatever their
                    ' invoiced flag.
                    theresults = (From x In Manager.db.tblTimeCards
                                  Join c In Manager.db.tblContacts On x.fldTimeCardContactID Equals c.fldContactID
                                  Where c.fldBillingContactID = BillingClientID And x.fldTimeCardBillable = True And x.fldTimeCardInvoiceCodeID <> 3 And x.fldTimeCardInvoiceCodeID <> 2
                                  Order By x.fldTimeCardDate Descending,
                                        x.fldTimeCardStartTime Descending
                                  Select New TimeCard(x)).ToList
                Case InvoicedType.Not_Invoiced
                    ' A null invoiced flag counts the same as False, so cards never marked are
                    ' treated as not invoiced.
                    theresults = (From x In Manager.db.tblTimeCards
                                  Join c In Manager.db.tblContacts On x.fldTimeCardContactID Equals c.fldContactID
                                  Where (x.fldTimeCardInvoiced.HasValue = False Or x.fldTimeCardInvoiced = False) And c.fldBillingContactID = BillingClientID And x.fldTimeCardBillable = True And x.fldTimeCardInvoiceCodeID <> 3 And x.fldTimeCardInvoiceCodeID <> 2
                                  Order By x.fldTimeCardDate Descending,
                                        x.fldTimeCardStartTime Descending
                                  Select New TimeCard(x)).ToList
                Case InvoicedType.Invoiced
                    ' Comparing the nullable flag to True leaves out cards whose flag is null.
                    theresults = (From x In Manager.db.tblTimeCards
                                  Join c In Manager.db.tblContacts On x.fldTimeCardContactID Equals c.fldContactID
                                  Where x.fldTimeCardInvoiced = True And c.fldBillingContactID = BillingClientID And x.fldTimeCardBillable = True And x.fldTimeCardInvoiceCodeID <> 3 And x.fldTimeCardInvoiceCodeID <> 2
                                  Order By x.fldTimeCardDate Descending,
                                        x.fldTimeCardStartTime Descending
                                  Select New TimeCard(x)).ToList
                ' Drops the billable and invoice-code tests, so only the billing client match
                ' remains.
                Case InvoicedType.Include_Non_Billable
                    theresults = (From x In Manager.db.tblTimeCards
                                  Join c In Manager.db.tblContacts On x.fldTimeCardContactID Equals c.fldContactID
                                  Where c.fldBillingContactID = BillingClientID
                                  Order By x.fldTimeCardDate Descending,
                                        x.fldTimeCardStartTime Descending
                                  Select New TimeCard(x)).ToList
                Case Else 'shouldn't be possible to hit but stuff happens.
                    theresults = (From x In Manager.db.tblTimeCards
                                  Join c In Manager.db.tblContacts On x.fldTimeCardContactID Equals c.fldContactID
                                  Where c.fldBillingContactID = BillingClientID And x.fldTimeCardBillable = True And x.fldTimeCardInvoiceCodeID <> 3 And x.fldTimeCardInvoiceCodeID <> 2
                                  Order By x.fldTimeCardDate Descending,
                                        x.fldTimeCardStartTime Descending
                                  Select New TimeCard(x)).ToList
            End Select

            ' ToList in each branch has already run the query, so this is a filled list of
            ' TimeCard objects, empty when nothing matches.
            Return theresults

        End Function

    End Class

End Class
