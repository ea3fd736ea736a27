' Loads time cards for a contact that are billable and not yet invoiced (invoice ID zero or
' Nothing), optionally limited to one project, and wraps each row in a TimeCard. The database
' filters run in the query, and the work-code filter then runs in memory on the materialized list.
Partial Public Class TimeCardManager
    Inherits IRefreshableList(Of TimeCard)


#Region "Read Operations"

    ''' <summary>
    ''' wcList must not be Nothing because its Count is read. A pID of zero or less drops the
    ''' project condition.
    ''' </summary>
    Overloads Function Load(cID As Integer, pID As Integer, stDate As DateTime, endDate As DateTime, wcList As List(Of Integer)) As List(Of TimeCard)

        ' Every call after the first refreshes the data context before querying, while the first
        ' call uses it as it is.
        If Not InitialLoad Then RefreshDataContext()
        InitialLoad = False

        Dim lst As List(Of TimeCard)

        If pID > 0 Then
            Dim qString = (From value In db.tblTimeCards
                       Where value.fldTimeCardContactID = cID And
                             value.fldTimeCardProjectID = pID And
                             (value.fldTimeCardInvoiceID = 0 Or value.fldTimeCardInvoiceID Is Nothing) And
                             value.fldTimeCardBillable = True
                       Select value).ToList()

            ' With an empty wcList every card for the project is kept. With work codes {3, 5},
            ' only cards with code 3 or 5 remain.
            If wcList.Count > 0 Then qString.RemoveAll(Function(tc) Not wcList.Contains(tc.fldTimeCardWorkCodeID))

            lst = (From lstItm In qString Select New TimeCard(lstItm)).ToList()
        Else
            Dim qString = (From value In db.tblTimeCards
                   Where value.fldTimeCardContactID = cID And
                         (value.fldTimeCardInvoiceID = 0 Or value.fldTimeCardInvoiceID Is Nothing) And
                         value.fldTimeCardBillable = True
                   Select value).ToList()

            If wcList.Count > 0 Then
                qString.RemoveAll(Function(tc) Not wcList.Contains(tc.fldTimeCardWorkCodeID))
            Else
                ' With no project and no work codes, every card with a positive ID is removed,
                ' leaving only cards whose ID is zero or less.
                qString.RemoveAll(Function(tc) tc.fldTimeCardID > 0)
            End If
            lst = (From lstItm In qString Select New TimeCard(lstItm)).ToList()
        End If

        Return lst

    End Function

#End Region

#Region "Write Operations"

#End Region

End Class
