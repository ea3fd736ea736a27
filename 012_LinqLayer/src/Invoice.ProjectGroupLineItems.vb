Partial Public Class Invoice
    Inherits ManagedDTO
    Implements IComparable(Of Invoice), IQbRefItem

#Region "Invoice Line Item Creation"
    ''' <summary>
    ''' Builds one invoice line per project from this invoice's billable time cards. It first clears
    ''' earlier card-generated lines for those projects.
    ''' </summary>
    Private Sub CreateProjectSummaryLineItems()
        Dim InvLineMan As New InvLineItemManager(Me.InvoiceID)
        Using context As New PelriNorDataContext(Utility.GetSQLConnectionString(120))
            ' Cards with no project are grouped under project 0, so they are billed together on
            ' one line.
            Dim TCsByProject = (From tc In context.tblTimeCards
                                     Where tc.fldTimeCardBillable = True And
                                     tc.fldTimeCardInvoiceID = Me.InvoiceID
                                     Group By projID = If(tc.fldTimeCardProjectID, 0) Into wcGroup = Group
                                     Select projID, wcGroup)
            Dim projIDs = TCsByProject.Select(Function(x) Utility.nz(x.projID, 0)).ToList().Distinct()

            'Before creating the line items we need to delete any old line items(other than expenses)
            'And any timecards associated with them will no longer be associated with the line item
            'This could potentially break once in a blue moon if no other tc's are associated with a grouped line item
            Dim oldLineItems As IEnumerable(Of InvLineItem) = From X In InvLineMan
                                                             Where X.AssociatedTimeCards.Count > 0 AndAlso
                                                               projIDs.Contains(X.ProjectID)

            'Delete the line items associations in the TimeCard since none of the line items are getting deleted and we need a clean slate.
            For Each lineItem In oldLineItems
                For Each tc In lineItem.AssociatedTimeCards
                    ' A LineItemID of 0 detaches the card. The change is written by the
                    ' AssociatedTimeCards.Save call below, not by the line item save.
                    tc.LineItemID = 0
                Next
                'This is contentious because it kind of subverts collection in favor of just updating. Good enough for now
                lineItem.AssociatedTimeCards.Save()
            Next
            ' Unlinking cards comes before the delete, so no saved time card is left pointing at a
            ' removed line item.
            If oldLineItems.Count > 0 Then
                ' Only lines that have time cards and belong to a project still on this invoice
                ' are deleted. Lines with no cards, such as expenses, are kept.
                InvLineMan.Delete(oldLineItems.ToList)
            End If

            For Each group In TCsByProject
                'It is possible that a line item is no longer generated from a timecard and "old" line items
                'Can't be deleted because they may have an expense or another timecard associated with them.
                Dim lineItem As InvLineItem = LineItemExistsForGroup(InvLineMan, Function(i) i.ProjectID = group.projID)

                ' An existing line keeps its Description and GroupHeaderName. Only the links,
                ' totals, project, date and type are refreshed.
                If Not lineItem Is Nothing Then
                    Dim tcMan As New TimeCardManager(-1)
                    tcMan.AddTimeCardsFromList(group.wcGroup.[Select](Function(tc) tc.fldTimeCardID).ToList)
                    ' The line already exists, so it can take the card links before it is saved.
                    lineItem.AssociateTimeCards(tcMan)
                    ' This uses the grouped query rows for the same reason as the new-line branch:
                    ' a project line spans all employees.
                    Me.GetQtyAndAmount(lineItem, group.wcGroup)
                    lineItem.ProjectID = Utility.nz(group.projID, 0)
                    ' Summary lines are dated on the invoice date, not on any card's date.
                    lineItem.ServiceDate = Me.InvoiceDate
                    lineItem.ShowQuantity = True
                    lineItem.InvoiceID = Me.InvoiceID
                    lineItem.LineItemTypeID = InvoiceManager.InvoiceType.Project_Invoice
                    InvLineMan.Save(lineItem)
                Else
                    Dim tcMan As New TimeCardManager(-1)
                    tcMan.AddTimeCardsFromList(group.wcGroup.[Select](Function(tc) tc.fldTimeCardID).ToList)
                    lineItem = InvLineMan.AddNew
                    'Using group.wcGroup instead of the tcMan.GetTimeCards because the Project Summary line item is the only professional service that works accross employee boundaries. So we want to get all employees for the project even if they don't charge the same rate.
                    Me.GetQtyAndAmount(lineItem, group.wcGroup)
                    lineItem.ProjectID = Utility.nz(group.projID, 0)
                    lineItem.ServiceDate = Me.InvoiceDate
                    lineItem.ShowQuantity = True
                    lineItem.InvoiceID = Me.InvoiceID
                    lineItem.LineItemTypeID = InvoiceManager.InvoiceType.Project_Invoice
                    ' The text falls back from the billing description to the project description,
                    ' then to "Other".
                    Dim desc As String = Utility.IsEmptyString(Utility.IsEmptyString(Utility.GetProjectBillingDescription(lineItem.ProjectID) _
                                                      , Utility.GetProjectDescription(lineItem.ProjectID)), "Other")
                    lineItem.Description = desc
                    ' The header always uses the plain project description, so it can differ from
                    ' the billing text above.
                    lineItem.GroupHeaderName = Utility.GetProjectDescription(Utility.nz(group.projID, 0))
                    InvLineMan.Save(lineItem)
                    'this has to be done when the line has been saved at least once
                    lineItem.AssociateTimeCards(tcMan)
                    ' This persists the card links made by AssociateTimeCards.
                    tcMan.Save()
                End If
            Next
        End Using

    End Sub

    ''' <summary>
    ''' Builds one invoice line per billable time card, dated on the card's own date.
    ''' </summary>
    Private Sub CreateProjectFullLineItems()
        Dim InvLineMan As New InvLineItemManager(Me.InvoiceID)
        Using context As New PelriNorDataContext(Utility.GetSQLConnectionString(120))
            ' This is a deferred query, so each enumeration runs it against the database again:
            ' once in the removal call and again in the loop.
            Dim tcs = From tc In context.tblTimeCards
                      Where tc.fldTimeCardBillable = True And
                      tc.fldTimeCardInvoiceID = Me.InvoiceID

            'Before creating the line items we need to delete any old line items(other than expenses)
            'And any timecards associated with them will no longer be associated with the line item
            'This could potentially break once in a blue moon if no other tc's are associated with a grouped line item
            RemoveFullDetailLineItemsWithNoTimeCards(InvLineMan, tcs)

            For Each tc In tcs
                'It is possible that a line item is no longer generated from a timecard and "old" line items
                'Can't be deleted because they may have an expense or another timecard associated with them.
                Dim lineItem As InvLineItem = LineItemExistsForGroup(InvLineMan, tc)
                If Not lineItem Is Nothing Then
                    Dim tcMan As New TimeCardManager(-1)
                    tcMan.AddTimeCard(tc.fldTimeCardID)
                    lineItem.AssociateTimeCards(tcMan)
                    ' The hours times the rate is rounded to cents, away from zero, before markup
                    ' and override dollars are added. For example, 1.333 h at 75.00 is 99.975,
                    ' which rounds to 99.98. Adding 10.00 markup gives 109.98.
                    lineItem.Amount = Math.Round(Utility.nz(tc.fldTimeCardBillableTime, 0) * _
                                                 Utility.nz(tc.fldTimeCardBillableRate, 0), 2, MidpointRounding.AwayFromZero) + _
                                                 Utility.nz(tc.fldTimeCardMarkUpDollars, 0) + _
                                                 Utility.nz(tc.OverrideDollars, 0)
                    lineItem.WorkCodeID = Utility.nz(tc.fldTimeCardWorkCodeID, 0)
                    lineItem.EmployeeID = Utility.nz(tc.fldTimeCardEmployeeID, 0)
                    lineItem.ProjectID = Utility.nz(tc.fldTimeCardProjectID, 0)
                    ' Every billable card must have a date, because .Value throws when it is
                    ' Nothing.
                    lineItem.ServiceDate = tc.fldTimeCardDate.Value
                    lineItem.ShowQuantity = True
                    ' Markup hours are billed as quantity but are not multiplied by the rate in
                    ' Amount. For example, 2.5 billable plus 0.5 markup gives 3.
                    lineItem.Quantity = Utility.nz(tc.fldTimeCardBillableTime, 0) + _
                                        Utility.nz(tc.fldTimeCardMarkUpHrs, 0)
                    lineItem.InvoiceID = Me.InvoiceID
                    lineItem.LineItemTypeID = InvoiceManager.InvoiceType.Project_Invoice
                    InvLineMan.Save(lineItem)
                Else
                    Dim tcMan As New TimeCardManager(-1)
                    tcMan.AddTimeCard(tc.fldTimeCardID)
                    lineItem = InvLineMan.AddNew
                    lineItem.Amount = Math.Round(Utility.nz(tc.fldTimeCardBillableTime, 0) * _
                                                 Utility.nz(tc.fldTimeCardBillableRate, 0), 2, MidpointRounding.AwayFromZero) + _
                                                 Utility.nz(tc.fldTimeCardMarkUpDollars, 0) + _
                                                 Utility.nz(tc.OverrideDollars, 0)
                    lineItem.WorkCodeID = Utility.nz(tc.fldTimeCardWorkCodeID, 0)
                    lineItem.EmployeeID = Utility.nz(tc.fldTimeCardEmployeeID, 0)
                    lineItem.ProjectID = Utility.nz(tc.fldTimeCardProjectID, 0)
                    lineItem.ServiceDate = tc.fldTimeCardDate.Value
                    lineItem.ShowQuantity = True
                    lineItem.Quantity = Utility.nz(tc.fldTimeCardBillableTime, 0) + _
                                        Utility.nz(tc.fldTimeCardMarkUpHrs, 0)
                    lineItem.InvoiceID = Me.InvoiceID
                    lineItem.LineItemTypeID = InvoiceManager.InvoiceType.Project_Invoice
                    ' New full-detail lines get no description. Only partial detail fills it from
                    ' the project.
                    If Me.LevelOfDetail = InvoiceManager.InvoiceDetailLevel.Partial_Detail Then
                        lineItem.Description = Utility.IsEmptyString(Utility.IsEmptyString(Utility.GetProjectBillingDescription(lineItem.ProjectID) _
                                                    , Utility.GetProjectDescription(lineItem.ProjectID)), "Other")
                    End If
                    InvLineMan.Save(lineItem)
                    lineItem.AssociateTimeCards(tcMan)
                End If
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Full_Detail gives one line per card. Every other level gives one line per work-code group.
    ''' </summary>
    Private Sub CreateGroupLineItems(ByVal detailLevel As InvoiceManager.InvoiceDetailLevel)
        Select Case detailLevel
            Case InvoiceManager.InvoiceDetailLevel.Full_Detail
                CreateGroupFullLineItems()
            Case Else 'Summary or partial detail
                CreateGroupSummaryLineItems()
        End Select
    End Sub

    ''' <summary>
    ''' Builds one invoice line per work-code group from this invoice's billable time cards.
    ''' </summary>
    Private Sub CreateGroupSummaryLineItems()
        Dim InvLineMan As New InvLineItemManager(Me.InvoiceID)

        Using context As New PelriNorDataContext(Utility.GetSQLConnectionString(120))
            Dim tcs = From tc In context.tblTimeCards
                      Where tc.fldTimeCardBillable = True And
                      tc.fldTimeCardInvoiceID = Me.InvoiceID
            ' Maps each work-code group ID to the IDs of its cards. Each group becomes one line
            ' item.
            Dim grps As New Dictionary(Of Integer, List(Of Integer))
            For Each tc In tcs
                ' A card with no work code uses work code 0, as the full-detail path does.
                Dim groupID As Integer = Utility.GetWorkCodeGroup(Utility.nz(tc.fldTimeCardWorkCodeID, 0))
                If grps.ContainsKey(groupID) Then
                    grps(groupID).Add(tc.fldTimeCardID)
                Else
                    Dim tcList As New List(Of Integer)
                    tcList.Add(tc.fldTimeCardID)
                    grps.Add(groupID, tcList)
                End If
            Next

            'Before creating the line items we need to delete any old line items(other than expenses)
            'And any timecards associated with them will no longer be associated with the line item
            'This could potentially break once in a blue moon if no other tc's are associated with a grouped line item
            Dim oldLineItems As IEnumerable(Of InvLineItem) = From X In InvLineMan
                                                             Where X.AssociatedTimeCards.Count > 0 AndAlso
                                                               grps.Keys.Any(Function(i) i = X.GroupByID)
            'Delete the line items associations in the TimeCard since none of the line items are getting deleted and we need a clean slate.
            For Each lineItem In oldLineItems
                For Each tc In lineItem.AssociatedTimeCards
                    tc.LineItemID = 0
                Next
                'This is contentious because it kind of subverts collection in favor of just updating. Good enough for now
                lineItem.AssociatedTimeCards.Save()
            Next
            If oldLineItems.Count > 0 Then
                InvLineMan.Delete(oldLineItems.ToList)
            End If

            For Each grp In grps
                'It is possible that a line item is no longer generated from a timecard and "old" line items
                'Can't be deleted because they may have an expense or another timecard associated with them.
                Dim lineItem As InvLineItem = LineItemExistsForGroup(InvLineMan, Function(i) i.GroupByID = grp.Key)

                If Not lineItem Is Nothing Then
                    Dim tcMan As New TimeCardManager(-1)
                    tcMan.AddTimeCardsFromList(grp.Value)
                    lineItem.AssociateTimeCards(tcMan)
                    ' Unlike the project summary, quantity and amount here come from the cards
                    ' loaded into tcMan.
                    Me.GetQtyAndAmount(lineItem, tcMan)
                    lineItem.GroupByID = grp.Key
                    lineItem.ServiceDate = Me.InvoiceDate
                    lineItem.ShowQuantity = True
                    lineItem.InvoiceID = Me.InvoiceID
                    lineItem.LineItemTypeID = InvoiceManager.InvoiceType.Group_Invoice
                    InvLineMan.Save(lineItem)
                    tcMan.Save()
                Else
                    Dim tcMan As New TimeCardManager(-1)
                    tcMan.AddTimeCardsFromList(grp.Value)
                    lineItem = InvLineMan.AddNew

                    Me.GetQtyAndAmount(lineItem, tcMan)
                    lineItem.GroupByID = grp.Key
                    lineItem.ServiceDate = Me.InvoiceDate
                    lineItem.ShowQuantity = True
                    lineItem.InvoiceID = Me.InvoiceID
                    lineItem.LineItemTypeID = InvoiceManager.InvoiceType.Group_Invoice
                    ' The text falls back from the group billing description to the group
                    ' description, then to "Other".
                    Dim desc As String = Utility.IsEmptyString(Utility.IsEmptyString(Utility.GetWorkCodeGroupBillingDesc(lineItem.GroupByID) _
                                                      , Utility.GetWorkCodeGroupDesc(lineItem.GroupByID)), "Other")

                    lineItem.Description = desc
                    lineItem.GroupHeaderName = Utility.GetWorkCodeGroupDesc(grp.Key)
                    InvLineMan.Save(lineItem)
                    'this has to be done when the line has been saved at least once
                    lineItem.AssociateTimeCards(tcMan)
                    tcMan.Save()
                End If
            Next
        End Using

    End Sub

#End Region

End Class
