' Builds invoice line items from the invoice's billable time cards, grouped by work-code group, by
' employee department or by time card date. The full-detail paths handle one card at a time. For
' each card they either reuse the line item that LineItemExistsForGroup finds or add a new one.
' They then save it and link the card through a single-card TimeCardManager. The summary paths
' first bucket the cards, then write one line item per bucket with the bucket's totals. Each
' method opens its own data context and its own InvLineItemManager for InvoiceID.
Imports System.Data.Linq.SqlClient
Imports LinqLayer.InvoiceManager
Imports otCryptoProvider
Imports OTAudit

Partial Public Class Invoice
    Inherits ManagedDTO
    Implements IComparable(Of Invoice)
    Implements IQbRefItem

    ''' <summary>
    ''' For each billable card, the matched or new line item gets that card's own amount, quantity
    ''' and ids. On a reused item these values replace the old ones rather than being added to them.
    ''' </summary>
    Private Sub CreateGroupFullLineItems()
        Dim invLMgr As New InvLineItemManager(InvoiceID)
        Using db As New PelriNorDataContext(Utility.GetSQLConnectionString(120))
            ' q is a deferred LINQ to SQL query, so every enumeration of it, including the loop
            ' below, runs it against the database while db is open.
            Dim q = From tc In db.tblTimeCards Where
                    tc.fldTimeCardBillable = True And
                    tc.fldTimeCardInvoiceID = Me.InvoiceID

            ' Runs before any line item is updated or created, and gets the same card query the
            ' loop uses.
            RemoveFullDetailLineItemsWithNoTimeCards(invLMgr, q)

            For Each tCard As tblTimeCard In q
                'Determine if item can be added to an existing line item.
                Dim l = LineItemExistsForGroup(invLMgr, tCard)
                'Create a time card manager to collect details for our line item.
                Dim tcMgr As TimeCardManager

                If l IsNot Nothing Then
                    tcMgr = New TimeCardManager(-1)
                    tcMgr.AddTimeCard(tCard.fldTimeCardID)
                    l.AssociateTimeCards(tcMgr)

                    With l
                        ' Only billable time times rate is rounded to cents; markup dollars and
                        ' override dollars are added unrounded, and nulls count as 0. Example: 2.5
                        ' h at 41.30 gives 103.25, plus 5.00 markup and no override gives 108.25.
                        .Amount = (Math.Round(nz(tCard.fldTimeCardBillableTime, 0) * nz(tCard.fldTimeCardBillableRate, 0), 2, MidpointRounding.AwayFromZero) +
                                                nz(tCard.fldTimeCardMarkUpDollars, 0)) + nz(tCard.OverrideDollars, 0)

                        .WorkCodeID = nz(tCard.fldTimeCardWorkCodeID, 0)
                        .EmployeeID = nz(tCard.fldTimeCardEmployeeID, 0)
                        .ProjectID = nz(tCard.fldTimeCardProjectID, 0)
                        .ServiceDate = tCard.fldTimeCardDate
                        ' The group is the work-code group of the card's work code; a card without
                        ' a work code is looked up as work code 0.
                        .GroupByID = Utility.GetWorkCodeGroup(nz(tCard.fldTimeCardWorkCodeID, 0))
                        .ShowQuantity = True
                        ' Quantity is billable hours plus markup hours, e.g. 2.5 + 0.5 = 3.
                        .Quantity = nz(tCard.fldTimeCardBillableTime, 0) + nz(tCard.fldTimeCardMarkUpHrs, 0)
                        .InvoiceID = Me.InvoiceID
                        .LineItemTypeID = InvoiceType.Group_Invoice
                    End With
                    invLMgr.Save(l)
                Else
                    tcMgr = New TimeCardManager(-1)
                    tcMgr.AddTimeCard(tCard.fldTimeCardID)
                    l = invLMgr.AddNew
                    With l
                        .Amount = (Math.Round(nz(tCard.fldTimeCardBillableTime, 0) * nz(tCard.fldTimeCardBillableRate, 0), 2, MidpointRounding.AwayFromZero) +
                            nz(tCard.fldTimeCardMarkUpDollars, 0)) + nz(tCard.OverrideDollars, 0)
                        .WorkCodeID = nz(tCard.fldTimeCardWorkCodeID, 0)
                        .EmployeeID = nz(tCard.fldTimeCardEmployeeID, 0)
                        .ProjectID = nz(tCard.fldTimeCardProjectID, 0)
                        .ServiceDate = tCard.fldTimeCardDate
                        .GroupByID = Utility.GetWorkCodeGroup(nz(tCard.fldTimeCardWorkCodeID, 0))
                        .ShowQuantity = True
                        .Quantity = nz(tCard.fldTimeCardBillableTime, 0) + nz(tCard.fldTimeCardMarkUpHrs, 0)
                        .InvoiceID = Me.InvoiceID
                        .LineItemTypeID = InvoiceManager.InvoiceType.Group_Invoice

                        ' A description is set only on newly added items and only at partial
                        ' detail. It falls back from the billing description to the group
                        ' description and then to "Other" when each is empty.
                        If LevelOfDetail = InvoiceDetailLevel.Partial_Detail Then
                            .Description = Utility.IsEmptyString(
                                Utility.IsEmptyString(Utility.GetWorkCodeGroupBillingDesc(.GroupByID),
                                        Utility.GetWorkCodeGroupDesc(.GroupByID)), "Other")
                        End If

                        ' A new item is saved before its card is associated, while an existing
                        ' item is associated first and saved afterwards.
                        invLMgr.Save(l)
                        l.AssociateTimeCards(tcMgr)
                    End With
                End If
            Next
        End Using
    End Sub
    ''' <summary>
    ''' Only Full_Detail gets one line item per card; every other level, partial included, gets one
    ''' summarized line item per department.
    ''' </summary>
    Private Sub CreateDeptLineItems(ByVal detailLevel As InvoiceDetailLevel)
        Select Case detailLevel
            Case InvoiceDetailLevel.Full_Detail
                CreateDeptFullLineItems()
            Case Else
                CreateDeptSummaryLineItems()
        End Select
    End Sub
    ''' <summary>
    ''' Groups the invoice's billable cards by employee department and keeps one line item per
    ''' department. It also removes line items whose department no longer has any cards.
    ''' </summary>
    Private Sub CreateDeptSummaryLineItems()
        Dim invLMgr = New InvLineItemManager(InvoiceID)

        Using db As New PelriNorDataContext(Utility.GetSQLConnectionString(120))
            Dim q = From tc In db.tblTimeCards Where
                        tc.fldTimeCardBillable = True And
                        tc.fldTimeCardInvoiceID = Me.InvoiceID

            ' Maps a department id to the ids of the cards whose employee belongs to it; cards
            ' from the same department share one list.
            Dim groups As New Dictionary(Of Integer, List(Of Integer))

            For Each tCard As tblTimeCard In q
                Dim tcEmpID = tCard.fldTimeCardEmployeeID
                ' A card with no employee uses employee 0, as the full-detail path does.
                Dim tcEmpDeptID = Utility.GetEmployeeDepartment(nz(tcEmpID, 0))

                If groups.ContainsKey(tcEmpDeptID) Then
                    groups(tcEmpDeptID).Add(tCard.fldTimeCardID)
                Else
                    Dim tcList As New List(Of Integer)
                    tcList.Add(tCard.fldTimeCardID)
                    groups.Add(tcEmpDeptID, tcList)
                End If
            Next

            'Get all line items.
            Dim li = From l In invLMgr Where _
                        Not groups.ContainsKey(l.GroupByID)

            'Delete the invalid line items associating the time cards to line item 0
            '  so that the time cards are not brought back in the manager as 
            '  orphan timecards.
            For Each invLi In li
                For Each tsAs In invLi.AssociatedTimeCards
                    tsAs.LineItemID = 0
                Next
                invLi.AssociatedTimeCards.Save()
            Next

            ' li is deferred over invLMgr, so Count re-runs the filter. ToList hands Delete a
            ' fixed list instead of a live query over the manager being changed.
            If li.Count > 0 Then
                invLMgr.Delete(li.ToList)
            End If

            'Create line item for each department.
            For Each tcGroup In groups
                ' A department's existing line item is found by comparing its GroupByID with the
                ' department id.
                Dim l = LineItemExistsForGroup(invLMgr, Function(item) item.GroupByID = tcGroup.Key)

                If l IsNot Nothing Then
                    'Gather time cards and associate them.
                    Dim tcMgr = New TimeCardManager(-1)
                    tcMgr.AddTimeCardsFromList(tcGroup.Value)
                    l.AssociateTimeCards(tcMgr)
                    ' Quantity and amount come from the cards gathered in tcMgr, not from a single
                    ' card. An existing item keeps its description.
                    GetQtyAndAmount(l, tcMgr)
                    l.GroupByID = tcGroup.Key
                    ' Summary items are dated with the invoice date, not with any card date.
                    l.ServiceDate = Me.InvoiceDate
                    l.ShowQuantity = True
                    l.InvoiceID = InvoiceID
                    l.LineItemTypeID = InvoiceManager.InvoiceType.Department_Invoice
                    invLMgr.Save(l)
                    ' The card manager is saved after the association so the cards' link to this
                    ' line item is stored.
                    tcMgr.Save()
                Else
                    'Gather time cards and associate them.
                    Dim tcMgr = New TimeCardManager(-1)

                    tcMgr.AddTimeCardsFromList(tcGroup.Value)
                    l = invLMgr.AddNew
                    GetQtyAndAmount(l, tcMgr)
                    l.GroupByID = tcGroup.Key
                    l.ServiceDate = Me.InvoiceDate
                    l.ShowQuantity = True
                    l.InvoiceID = InvoiceID
                    l.LineItemTypeID = InvoiceManager.InvoiceType.Department_Invoice

                    ' The department description becomes both the line description and the group
                    ' header, with "Other" when the description is empty.
                    Dim dept As String = Utility.IsEmptyString(Utility.GetEmployeeDeptDesc(tcGroup.Key), "Other")

                    l.Description = dept
                    l.GroupHeaderName = l.Description

                    invLMgr.Save(l)
                    l.AssociateTimeCards(tcMgr)
                    tcMgr.Save()
                End If
            Next

        End Using

    End Sub
    ''' <summary>
    ''' Works like the work-group full-detail builder, but the group is the department of the card's
    ''' employee. A card with no employee is looked up as employee 0.
    ''' </summary>
    Private Sub CreateDeptFullLineItems()
        Dim invLMgr As New InvLineItemManager(InvoiceID)
        Using db As New PelriNorDataContext(Utility.GetSQLConnectionString(120))
            Dim q = From tc In db.tblTimeCards Where
                    tc.fldTimeCardBillable = True And
                    tc.fldTimeCardInvoiceID = Me.InvoiceID

            RemoveFullDetailLineItemsWithNoTimeCards(invLMgr, q)

            For Each tCard As tblTimeCard In q
                'Determine if item can be added to an existing line item.
                Dim l = LineItemExistsForGroup(invLMgr, tCard)
                'Create a time card manager to collect details for our line item.
                Dim tcMgr As TimeCardManager

                If l IsNot Nothing Then
                    tcMgr = New TimeCardManager(-1)
                    tcMgr.AddTimeCard(tCard.fldTimeCardID)
                    l.AssociateTimeCards(tcMgr)

                    With l
                        ' Same amount rule as the group path: only time times rate is rounded to
                        ' two places, away from zero on a midpoint.
                        .Amount = (Math.Round(nz(tCard.fldTimeCardBillableTime, 0.0) * nz(tCard.fldTimeCardBillableRate, 0.0), 2, MidpointRounding.AwayFromZero) +
                                nz(tCard.fldTimeCardMarkUpDollars, 0D)) + nz(tCard.OverrideDollars, 0.0)

                        .WorkCodeID = nz(tCard.fldTimeCardWorkCodeID, 0)
                        .EmployeeID = nz(tCard.fldTimeCardEmployeeID, 0)
                        .ProjectID = nz(tCard.fldTimeCardProjectID, 0)
                        .ServiceDate = tCard.fldTimeCardDate
                        .GroupByID = Utility.GetEmployeeDepartment(nz(tCard.fldTimeCardEmployeeID, 0))
                        .ShowQuantity = True
                        .Quantity = nz(tCard.fldTimeCardBillableTime, 0.0) + nz(tCard.fldTimeCardMarkUpHrs, 0.0)
                        .InvoiceID = Me.InvoiceID
                        .LineItemTypeID = InvoiceManager.InvoiceType.Department_Invoice
                    End With

                    invLMgr.Save(l)
                Else
                    tcMgr = New TimeCardManager(-1)
                    tcMgr.AddTimeCard(tCard.fldTimeCardID)
                    l = invLMgr.AddNew
                    With l
                        .Amount = (Math.Round(nz(tCard.fldTimeCardBillableTime, 0.0) * nz(tCard.fldTimeCardBillableRate, 0.0), 2, MidpointRounding.AwayFromZero) +
                                nz(tCard.fldTimeCardMarkUpDollars, 0.0)) + nz(tCard.OverrideDollars, 0.0)

                        .WorkCodeID = nz(tCard.fldTimeCardWorkCodeID, 0)
                        .EmployeeID = nz(tCard.fldTimeCardEmployeeID, 0)
                        .ProjectID = nz(tCard.fldTimeCardProjectID, 0)
                        .ServiceDate = tCard.fldTimeCardDate
                        .GroupByID = Utility.GetEmployeeDepartment(nz(tCard.fldTimeCardEmployeeID, 0))
                        .ShowQuantity = True
                        .Quantity = nz(tCard.fldTimeCardBillableTime, 0D) + nz(tCard.fldTimeCardMarkUpHrs, 0D)
                        .InvoiceID = Me.InvoiceID
                        .LineItemTypeID = InvoiceManager.InvoiceType.Department_Invoice
                        Dim dept As String = Utility.GetEmployeeDeptDesc(.GroupByID)

                        ' As in the group path, only new items at partial detail get a
                        ' description, here the department's description or "Other".
                        If LevelOfDetail = InvoiceDetailLevel.Partial_Detail Then
                            .Description = Utility.IsEmptyString(Utility.GetEmployeeDeptDesc(.GroupByID), "Other")
                        End If

                        invLMgr.Save(l)
                        .AssociateTimeCards(tcMgr)
                    End With
                End If
            Next
        End Using
    End Sub
    ''' <summary>
    ''' Any detail level other than the three listed creates no date line items.
    ''' </summary>
    Private Sub CreateDateLineItems(ByVal detailLevel As InvoiceDetailLevel)
        Select Case detailLevel
            Case InvoiceDetailLevel.Summary_Detail
                CreateDateSummaryLineItems()

            Case InvoiceDetailLevel.Partial_Detail
                CreateDatePartialLineItems()

            Case InvoiceDetailLevel.Full_Detail
                CreateDateFullLineItems()

        End Select
    End Sub
    ''' <summary>
    ''' Builds one line item per time card date, with the summed amount, the summed quantity and a
    ''' description listing the work codes of that day's cards.
    ''' </summary>
    Private Sub CreateDateSummaryLineItems()
        Dim invLMgr As New InvLineItemManager(InvoiceID)

        ' Appends a work code's name to the running description, putting ", " before it only when
        ' the text is already non-empty. The long description is used when DefaultLongWorkCodes is
        ' on and it is non-empty; otherwise the full name is used. Example: "" then Labor gives
        ' "Labor", then Travel gives "Labor, Travel". Names repeat once per card.
        Dim makeDescriptionLine = Function(ByVal l As String, w As WorkCode) As String
                                      Dim sep = If(l = "", "", ", ")
                                      Dim it = If(Not DefaultLongWorkCodes OrElse w.LongDescription = "", w.FullName, w.LongDescription)
                                      l += If(it = "", "", sep & it)
                                      Return l
                                  End Function
        ' The inner join drops cards whose WorkCodeID has no matching work code, so such cards
        ' count in no date's totals. The rest are grouped by TimeCardDate, with amount and
        ' quantity summed per date and the cards kept for association.
        Dim q = (From t In (New TimeCardManager(Me))
                 Join w In (New WorkCodeManager(Load_Type.LoadAll)) On
                     t.WorkCodeID Equals w.WorkCodeID
                 Select t, w
                 Group By TimeCardDate = t.TimeCardDate Into
                     g = Group).Select(Function(g) New With {
                         .ServiceDate = g.TimeCardDate,
                         .Description = g.g.Aggregate("", Function(d, x) makeDescriptionLine(d, x.w)),
                         .Amount = g.g.Sum(Function(x) x.t.BillableAmountPlusOverRide),
                         .Quantity = g.g.Sum(Function(x) x.t.BillableTimeWithMarkups),
                         .TimeCards = g.g.Select(Function(x) x.t)})


        'Get all line items.
        Dim liAll = From l In invLMgr Where
                    l.LineItemTypeID = InvoiceManager.InvoiceType.Date_Invoice
        ' Every date-type line item of the invoice is handed to Delete before the per-date items
        ' are written.
        invLMgr.Delete(liAll.ToList())

        For Each dataGroup In q

            'Determine if item can be added to an existing line item.
            Dim l = LineItemExistsForGroup(invLMgr, Function(item) item.ServiceDate = dataGroup.ServiceDate)

            ' A matched item gets new totals and date, but its description is left as it was.
            If l IsNot Nothing Then

                'Create a time card manager to collect details for our line item.
                Dim tcMgr As New TimeCardManager((From t In dataGroup.TimeCards Select t.TimeCardID).ToList())
                l.AssociateTimeCards(tcMgr)

                l.Amount = dataGroup.Amount
                l.ServiceDate = dataGroup.ServiceDate
                l.LineItemTypeID = InvoiceManager.InvoiceType.Date_Invoice
                l.InvoiceID = Me.InvoiceID
                l.Quantity = dataGroup.Quantity
                invLMgr.Save(l)
            Else
                ' Only a newly added item takes the aggregated work-code description. It is saved
                ' before its cards are associated.
                l = invLMgr.AddNew
                l.Amount = dataGroup.Amount
                l.ServiceDate = dataGroup.ServiceDate
                l.LineItemTypeID = InvoiceManager.InvoiceType.Date_Invoice
                l.Description = dataGroup.Description
                l.InvoiceID = Me.InvoiceID
                l.Quantity = dataGroup.Quantity
                invLMgr.Save(l)

                'Save assoc. time cards.
                Dim tcMgr As New TimeCardManager((From t In dataGroup.TimeCards Select t.TimeCardID).ToList())
                l.AssociateTimeCards(tcMgr)
            End If
        Next
    End Sub
End Class
