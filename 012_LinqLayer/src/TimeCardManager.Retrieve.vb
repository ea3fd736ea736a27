' Fetches billable, uninvoiced time cards for one billing contact within a date range, optionally
' narrowed by project and work code, and wraps each matching row in a TimeCard. Retrieve refreshes
' the shared data context on every call after the first, tracked by the InitialLoad flag it
' clears.
Imports System.Data.Linq.SqlClient
Imports System.Windows
Imports System.Web
Imports otp.schd
Imports System.Linq

Partial Public Class TimeCardManager
    Inherits IRefreshableList(Of TimeCard)

    ''' <summary>
    ''' SearchStart is cut to midnight but SearchEnd is compared as given, so an end value at
    ''' midnight excludes cards timed later that day.
    ''' </summary>
    Public Function Retrieve(ByVal ActiveJobIDs As List(Of Integer), ByVal SearchStart As DateTime, ByVal SearchEnd As DateTime, ByVal ContactID As Integer, WorkCodeIDs As List(Of Integer), IncludeInvoiced As Boolean) As List(Of TimeCard)
        If Not InitialLoad Then
            RefreshDataContext()
        End If
        InitialLoad = False
        If ActiveJobIDs.Count > 0 Then
            ' Contact join, dates, project list, invoice and billable tests run in the database;
            ' the work-code filter runs in memory after ToList.
            Dim Result = db.tblTimeCards.Join(db.tblContacts, Function(t) t.fldTimeCardContactID, Function(c) c.fldContactID, Function(t, c) New With {.t = t, .c = c}).Where(Function(tc) tc.t.fldTimeCardDate >= SearchStart.Date And tc.t.fldTimeCardDate <= SearchEnd And tc.c.fldBillingContactID = ContactID And ActiveJobIDs.Contains(tc.t.fldTimeCardProjectID) And (tc.t.fldTimeCardInvoiceID = 0 Or tc.t.fldTimeCardInvoiceID Is Nothing) And tc.t.fldTimeCardBillable = True).ToList
            If WorkCodeIDs.Count > 0 Then Result.RemoveAll(Function(tc) Not WorkCodeIDs.Contains(tc.t.fldTimeCardWorkCodeID))
            Return Result.Select(Function(x) New TimeCard(x.t)).ToList
        Else
            Dim Result = db.tblTimeCards.Join(db.tblContacts, Function(t) t.fldTimeCardContactID, Function(c) c.fldContactID, Function(t, c) New With {.t = t, .c = c}).Where(Function(tc) tc.t.fldTimeCardDate >= SearchStart.Date And tc.t.fldTimeCardDate <= SearchEnd And tc.c.fldBillingContactID = ContactID And (tc.t.fldTimeCardInvoiceID = 0 Or tc.t.fldTimeCardInvoiceID Is Nothing) And tc.t.fldTimeCardBillable = True).ToList
            If WorkCodeIDs.Count > 0 Then
                Result.RemoveAll(Function(tc) Not WorkCodeIDs.Contains(tc.t.fldTimeCardWorkCodeID))
            Else
                ' With neither project nor work-code filters, every card with a positive ID is
                ' removed, leaving only cards whose ID is zero or below.
                Result.RemoveAll(Function(tc) tc.t.fldTimeCardID > 0)
            End If
            Return Result.Select(Function(x) New TimeCard(x.t)).ToList
        End If
    End Function
End Class
