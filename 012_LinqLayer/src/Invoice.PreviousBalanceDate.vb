Imports System.Data.SqlClient
Imports LinqDB.ConnectionProvider

Partial Public Class Invoice
    Inherits ManagedDTO

#Region " Properties "

    Public Function GetPreviousBalanceEffectiveDate() As Date

        Dim PreviousBalanceEffectiveDate As Date
        ' With BalanceToday set, the interval switch is never read and the time of day is dropped.
        Select Case MyCompany.Cache(Utility.GetContactCompanyID(ContactID)).MyCompany2.BalanceToday
            Case True
                PreviousBalanceEffectiveDate = Date.Now.Date
            Case Else

                ' Any switch value other than 0 to 3 matches no case, so the date keeps its
                ' default of 1/1/0001.
                Select Case MyCompany.Cache(Utility.GetContactCompanyID(ContactID)).MyCompany1.InvoiceBalanceIntervalSwitch
                    ' If no earlier active invoice matches, the date falls back to the day before
                    ' this invoice's date.
                    Case 0, 1
                        'For customers for whom we are creating AMS billing, we don't know anything about
                        'the previous invoiced dates or amounts, so we pick the max date we can find for all
                        'active, prior invoices, and in actual fact I found a bug where we are typically hitting
                        'anniversary dates, so even though they are up to date at the time, they always show
                        'prior balances, so no rule about intervals less than the interval switch respected.
                        'I am therefore refining this to use the max prior balance invoice date, while the
                        'prior balance amount is for the previous invoice.

                        PreviousBalanceEffectiveDate = Utility.nz(
                            Utility.DLookup("max( fldInvoiceDate )", "tblInvoice", _
                              String.Format("fldInvoiceStatusID in (3,4,5) and fldInvoiceDate <= '{0}' and fldInvoiceID != {1} and fldInvoiceAmount >= 0 and fldInvoiceContactID = {2}", _
                                            Utility.ToSQLLongDateFormat(InvoiceDate), _
                                            InvoiceID, _
                                            ContactID
                              )
                            ),
                            InvoiceDate.AddDays(-1)
                          )

                    Case 2
                        ' The date is counted back a fixed number of days from the invoice date,
                        ' not from today. Eg invoice date 3/15/2014 with an interval of 30 gives
                        ' 2/13/2014.
                        PreviousBalanceEffectiveDate = InvoiceDate.AddDays(-1 * MyCompany.Cache(Utility.GetContactCompanyID(ContactID)).MyCompany1.InvoicePreviousBalanceInterval)
                    Case 3
                        ' AddMonths keeps a valid day, so 3/31/2014 becomes 2/28/2014. Only the
                        ' month and year are used below, so the day does not matter.
                        Dim PreviousMonth As Date = InvoiceDate.AddMonths(-1)
                        'We must discover all previous period balances from invoice dates after
                        'previous month, up to and including invoice date.

                        'eg Assume invoice date is 1/15/2014
                        'Then the previous month was December, 2013.  (Previous Calendar month).
                        'They want to load active invoices for previous active accounts with invoice dates
                        'from 12/1/2013 - 1/15/2014.

                        'AND THEN, we need to include a demarcation line between
                        'previous balance and current line per month until we bill them up to date.
                        'So, we will want to include all previous balances between invoice creation date and
                        'current invoice date.

                        'Demarcation between contiguous periods is between previous month of most recent
                        'period and current month.  Eg invoice created on 1/3.  Prior balances create from
                        'month of 12/1/2013 - 12/31/2013 and then another balance finds all transactions
                        'from 1/1/2014-1/3/2014.  There's no demarcation between 1/1/2014 and 1/2/2014
                        'because there's no demarcation from non-anniversary to anniversary dates where
                        'non-anniversary dates are the result of invoice creation.

                        PreviousBalanceEffectiveDate = New Date(PreviousMonth.Year, PreviousMonth.Month, 1)
                End Select
        End Select
        Return PreviousBalanceEffectiveDate

    End Function

#End Region

#Region " Methods "

#End Region

End Class
