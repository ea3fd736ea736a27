' Returns time cards from db.tblTimeCards, each wrapped in a TimeCard, as lists filtered by
' project and invoiced state, by employee, by employee and day, or by employee and a day range.
' All four methods share the InitialLoad flag: a call made while it is True skips
' RefreshDataContext and clears it, so later calls refresh first.
Partial Public Class TimeCardManager
    Inherits IRefreshableList(Of TimeCard)
    Public Function GetItemsByProject(Invoiced As Boolean, ProjectID As Integer) As List(Of TimeCard)
        ' The refresh comes before the query is built, so results come from the refreshed context.
        If Not InitialLoad Then RefreshDataContext()
        InitialLoad = False

        Dim tcs As IQueryable(Of tblTimeCard)
        If Invoiced Then
            tcs =
            (From x In db.tblTimeCards
            Where x.fldTimeCardProjectID = ProjectID And
                  x.fldTimeCardInvoiced = True
            Select x)
        Else
            ' Not invoiced means False or null, so cards never marked either way are included.
            tcs =
            (From x In db.tblTimeCards
            Where x.fldTimeCardProjectID = ProjectID And
                  (x.fldTimeCardInvoiced = False Or
                  x.fldTimeCardInvoiced Is Nothing Or
                  x.fldTimeCardInvoiced.HasValue = False)
            Select x)
        End If

        Return (From x In tcs
                Select New TimeCard(x)).ToList()

    End Function
    Public Function GetItemsByEmployee(EmployeeID As Integer) As List(Of TimeCard)
        If Not InitialLoad Then RefreshDataContext()
        InitialLoad = False

        Return (From x In db.tblTimeCards
                Where x.fldTimeCardEmployeeID = EmployeeID
                Select New TimeCard(x)).ToList()

    End Function
    Public Function GetItemsByEmployeeAndDate(EmployeeID As Integer, TimeCardDate As Date) As List(Of TimeCard)
        If Not InitialLoad Then RefreshDataContext()
        InitialLoad = False

        Return (From x In db.tblTimeCards
                Where x.fldTimeCardEmployeeID = EmployeeID And
                      x.fldTimeCardDate.Value.Date = TimeCardDate.Date
                Select New TimeCard(x)).ToList()

    End Function
    Public Function GetItemsByEmployeeAndDateRange(EmployeeID As Integer, StartDate As Date, EndDate As Date) As List(Of TimeCard)
        If Not InitialLoad Then RefreshDataContext()
        InitialLoad = False

        ' Times are dropped and both ends count, so 3 Jan 17:00 to 5 Jan 08:00 returns cards from
        ' any time on 3, 4 or 5 Jan.
        Return (From x In db.tblTimeCards
                Where x.fldTimeCardEmployeeID = EmployeeID And
                      (x.fldTimeCardDate.Value.Date >= StartDate.Date And
                      x.fldTimeCardDate.Value.Date <= EndDate.Date)
                Order By x.fldTimeCardDate.Value.Date
                Select New TimeCard(x)).ToList()

    End Function

End Class
