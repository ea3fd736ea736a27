' Keeps an in-memory list of invoice line items loaded through the LINQ to SQL context `db`, and
' writes additions, edits and deletions back to it while raising the base list's Added, Modified
' and Deleted notifications. The constructors load rows and record the invoice ID, type and detail
' level, then call PopulateSortOrder, which may call SortItems and Save in turn. SortItems picks a
' chain of comparison keys by invoice type and detail level, and caches the employee, work code
' and project ranks and the staff names it looks up, for that one call only. The invoice ID is
' shared state: AddNew needs it to be nonzero, and Save uses it to number new custom lines after
' the stored maximum. Deletes submit each row at once and shift the SortOrder of later custom
' lines down by one in memory.
Imports System.Data.Linq
Imports System.Data.Linq.SqlClient

Public Class InvLineItemManager
    Inherits IRefreshableList(Of InvLineItem)

    ''' <summary>
    ''' The invoice this list is bound to. It is 0 after the parameterless constructor, which blocks
    ''' AddNew and makes Save's numbering lookup search under invoice 0.
    ''' </summary>
    Private InvID As Integer
    ''' <summary>
    ''' Chooses the comparison chain in SortItems. Values below 2 leave the list in its current
    ''' order.
    ''' </summary>
    Private InvType As InvoiceManager.InvoiceType
    ''' <summary>
    ''' Picks the variant inside the Date branch and inside the final fallback branch of SortItems.
    ''' </summary>
    Private InvDetailLevel As InvoiceManager.InvoiceDetailLevel

#Region " Constructors "

    ''' <summary>
    ''' Loads the line items of every invoice. InvType stays 0 here, so SortItems does nothing. InvID
    ''' also stays 0, so PopulateSortOrder leaves the stored orders as they are, and AddNew throws
    ''' on a manager built this way.
    ''' </summary>
    Public Sub New()
        ' No filter is applied, so every row of InvoiceLineItems becomes an InvLineItem.
        Dim lineItems = (From x As InvoiceLineItem In db.InvoiceLineItems Select x)

        For Each itm In lineItems
            Dim LI As InvLineItem = New InvLineItem(itm)
            Add(LI)
        Next
        PopulateSortOrder()
    End Sub

    Public Sub New(InvoiceID As Integer)
        ' The query is deferred and only runs at the For Each, so it sees the fields set just
        ' below.
        Dim lineItems = (From x As InvoiceLineItem In db.InvoiceLineItems Select x Where x.InvoiceID = InvoiceID)
        InvID = InvoiceID
        ' If the invoice row or field is missing, nz falls back to Summary_Invoice, and the detail
        ' level below falls back to Summary_Detail. Both fields must be set before
        ' PopulateSortOrder, because SortItems reads them.
        InvType = nz(DLookup("fldInvoiceTypeNewID", "tblInvoice", "fldInvoiceID = " & InvoiceID), InvoiceManager.InvoiceType.Summary_Invoice)
        InvDetailLevel = nz(DLookup("fldInvoiceLevelofDetail", "tblInvoice", "fldInvoiceID = " & InvoiceID), InvoiceManager.InvoiceDetailLevel.Summary_Detail)

        For Each itm In lineItems
            Dim LI As InvLineItem = New InvLineItem(itm)
            MyBase.Add(LI)
        Next
        PopulateSortOrder()
    End Sub

    Public Sub New(Inv As Invoice)
        Dim lineItems = (From x As InvoiceLineItem In db.InvoiceLineItems Select x Where x.InvoiceID = Inv.InvoiceID)
        InvID = Inv.InvoiceID
        ' Type and detail level come from the Invoice object itself instead of a lookup in
        ' tblInvoice.
        InvType = Inv.InvoiceTypeNew
        InvDetailLevel = Inv.LevelOfDetail

        For Each itm In lineItems
            Dim LI As InvLineItem = New InvLineItem(itm)
            MyBase.Add(LI)
        Next
        PopulateSortOrder()
    End Sub

#End Region

#Region " Public Methods "

    Public Overrides Function AddNew() As InvLineItem
        If InvID = 0 Then
            Throw New Exception("Invoice ID must be set before you can add Line Items.")
        End If
        ' The item is bound to InvID and added to the list only; it keeps LineItemID 0 until Save
        ' inserts it.
        Dim obj As New InvLineItem(InvID)
        Add(obj)
        Return obj
    End Function

    Public Overloads Function AddNew(tcm As TimeCardManager) As InvLineItem
        If InvID = 0 Then
            Throw New Exception("Invoice ID must be set before you can add Line Items.")
        End If
        Dim obj As New InvLineItem(InvID)
        ' Time cards are attached before the item enters the list; nothing is written to the
        ' database here.
        obj.AssociateTimeCards(tcm)
        Add(obj)
        Return obj

    End Function


    Public Overrides Sub Save()
        ' Each changed item is submitted on its own, and unchanged items are skipped by Save(itm).
        For Each itm In Me
            Save(itm)
        Next
    End Sub

    Public Overrides Sub Save(itm As InvLineItem)
        Dim bAdd As Boolean
        If itm.HasChanged Then
            ' Captured before the submit, so the choice between Added and Modified reflects
            ' whether the row existed before this write.
            bAdd = (itm.LineItemID = 0)
            If itm.LineItemID = 0 Then
                ' This only queues the insert; the row is written at SubmitChanges.
                db.InvoiceLineItems.InsertOnSubmit(itm.InvoiceLineItemsTable)
            End If

            'Haven't added as Sort Order because Date Invoice will be different
            If itm.SortOrder = 0 AndAlso itm.LineItemTypeID = InvoiceManager.InvoiceType.Custom_Invoice Then
                ' The lookup runs before SubmitChanges, so the new row is not counted. With a
                ' stored maximum of 4 the item gets 5; with no rows nz gives 0 and the item gets
                ' 1. Only custom-type items still at 0 are numbered here.
                itm.SortOrder = nz(DLookup("max( SortOrder )", "InvoiceLineItems", "InvoiceID = " & InvID), 0) + 1
            End If

            SubmitChanges(db)

            ' Runs only after the row has been written.
            itm.OverRideTimeCards()

            ' If SubmitChanges throws, these steps are skipped, so HasChanged stays set and no
            ' event is raised.
            itm.HasChanged = False
            If bAdd Then
                RaiseAdded(itm)
            Else
                RaiseModified(itm)
            End If
        End If
    End Sub

    Public Overrides Sub Delete(itm As InvLineItem)
        ' Called for every item, whether saved or not.
        itm.Delete()
        ' An unsaved item (ID 0) skips the event and the database and is only removed from the
        ' list.
        If itm.LineItemID <> 0 Then
            If itm.LineItemTypeID = InvoiceManager.InvoiceType.Custom_Invoice Then
                ' Each item after this one by list position loses one from its SortOrder, in
                ' memory only. For example, orders 1,2,3,4 with the second item deleted become
                ' 1,2,3 once it is removed. This relies on list position matching SortOrder.
                For i = IndexOf(itm) + 1 To Me.Count - 1
                    Dim li As InvLineItem = Me(i)
                    With li
                        .SortOrder -= 1
                    End With

                Next
            End If
            ' Deleted is raised before the row delete is submitted.
            RaiseDeleted(itm)
            db.InvoiceLineItems.DeleteOnSubmit(itm.InvoiceLineItemsTable)
            SubmitChanges(db)
        End If
        MyBase.Remove(itm)
    End Sub

    ''' <summary>
    ''' Removal from the list waits until every item is processed, so IndexOf still finds each item
    ''' at its original place while the shifts are applied. Each row is submitted separately, so a
    ''' failure part way leaves earlier rows deleted and nothing removed from the list.
    ''' </summary>
    Public Overloads Sub Delete(itmList As List(Of InvLineItem))
        For Each itm In itmList
            itm.Delete()
            If itm.LineItemID <> 0 Then
                If itm.LineItemTypeID = InvoiceManager.InvoiceType.Custom_Invoice Then
                    For i = IndexOf(itm) + 1 To Me.Count - 1
                        Dim li As InvLineItem = Me(i)
                        With li
                            .SortOrder -= 1
                        End With

                    Next
                End If
                RaiseDeleted(itm)
                db.InvoiceLineItems.DeleteOnSubmit(itm.InvoiceLineItemsTable)
                SubmitChanges(db)
            End If
        Next
        For Each itm In itmList
            MyBase.Remove(itm)
        Next
    End Sub

    Public Overrides Sub RefreshItem(itemID As Integer)
        Dim li = FirstOrDefault(itemID)
        If li Is Nothing Then
            ' When the ID is not in the list, the row is fetched and appended if it exists. If it
            ' exists nowhere, nothing happens.
            Dim dbItem = (From x As InvoiceLineItem In db.InvoiceLineItems Where x.LineItemID = itemID).FirstOrDefault
            If dbItem IsNot Nothing Then
                Add(New InvLineItem(dbItem))
            End If
        Else
            RefreshItem(li)
        End If
    End Sub

    Public Overrides Sub RefreshItem(itm As InvLineItem)
        ' OverwriteCurrentValues replaces in-memory edits with the stored values, which is why
        ' HasChanged is cleared afterwards.
        db.Refresh(System.Data.Linq.RefreshMode.OverwriteCurrentValues, itm.InvoiceLineItemsTable)
        itm.HasChanged = False
    End Sub

    Public Sub DeleteAll()
        ' The bound is fixed at the start, and index 0 is taken each time because every Remove
        ' shifts the rest down.
        For i = 0 To Count - 1
            Dim itm As InvLineItem = Me(0)
            If itm.LineItemID <> 0 Then
                ' Unlike Delete, Deleted is raised before itm.Delete here, and no SortOrder
                ' shifting is done since every item goes.
                RaiseDeleted(itm)
                itm.Delete()
                db.InvoiceLineItems.DeleteOnSubmit(itm.InvoiceLineItemsTable)
                SubmitChanges(db)
            End If
            MyBase.Remove(itm)
        Next
    End Sub

    Public Sub SortItems()

        ' Invoice types below 2 keep the list's current order.
        If InvType >= 2 Then

            ' Read once per call. It decides whether the staff keys take part in the comparisons.
            Dim bPrintStaff As Boolean = nz(DLookup("fldInvoiceDefaultPrintStaff", "tblInvoice", "fldInvoiceID = " & InvID), False)
            ' Returns ret when value is null or empty, and value otherwise.
            Dim LDStr = Function(value As String, ret As String) As String
                            If nz(value, "") = "" Then
                                Return ret
                            Else
                                Return value
                            End If
                        End Function

            ' The comparer runs many times per sort, so each dictionary keeps one lookup per ID
            ' for the length of this call. An ID without a sort order gets 999999, which puts it
            ' after the numbered ones.
            Dim empSortDict As New Dictionary(Of Integer, Double)
            Dim empSortFunc = Function(EmployeeID As Integer) As Double
                                  If Not empSortDict.ContainsKey(EmployeeID) Then
                                      empSortDict.Add(EmployeeID, nz(DLookup("fldSortOrder", "tblEmployees", "fldEmployeeID = " & EmployeeID), 999999))
                                  End If
                                  Return empSortDict(EmployeeID)
                              End Function

            Dim workCodeSortDict As New Dictionary(Of Integer, Double)
            Dim workCodeSortFunc = Function(WorkCodeID As Integer) As Double
                                       If Not workCodeSortDict.ContainsKey(WorkCodeID) Then
                                           workCodeSortDict.Add(WorkCodeID, nz(DLookup("fldSortOrder", "valTblWorkCodes", "fldWorkCodeID = " & WorkCodeID), 999999))
                                       End If
                                       Return workCodeSortDict(WorkCodeID)
                                   End Function

            Dim projectSortDict As New Dictionary(Of Integer, Double)
            Dim projectSortFunc = Function(ProjectID As Integer) As Double
                                      If Not projectSortDict.ContainsKey(ProjectID) Then
                                          ' The project's rank comes from its description record
                                          ' through a left join, so a project without one falls
                                          ' back to 999999.
                                          projectSortDict.Add(ProjectID, nz(DLookup("SortOrder", "tblProject left join valTblProjectDescriptions on fldProjectDescID = fldProjectDescriptionID", "fldProjectID = " & ProjectID), 999999))
                                      End If
                                      Return projectSortDict(ProjectID)
                                  End Function

            ' -1 means the option has not been read yet. It is read on the first name lookup and
            ' reused: 1 gives initials, 2 gives first initial plus last name, and anything else
            ' gives the full name. A missing name becomes an empty string.
            Dim staffNameOption As Integer = -1
            Dim staffNameDict As New Dictionary(Of Integer, String)
            Dim staffNameFunc = Function(EmployeeID As Integer) As String
                                    If Not staffNameDict.ContainsKey(EmployeeID) Then
                                        If staffNameOption = -1 Then
                                            staffNameOption = nz(DLookup("fldInvoiceDefaultPrintStaffOptions", "tblInvoice", "fldInvoiceID = " & Me.InvID), 0)
                                        End If
                                        Dim nameField As String
                                        Select Case staffNameOption
                                            Case 1
                                                nameField = "fldInitials"
                                            Case 2
                                                nameField = "FirstInitialLastName"
                                            Case Else
                                                nameField = "FullName"
                                        End Select
                                        staffNameDict.Add(EmployeeID, nz(DLookup(nameField, "tblEmployees", "fldEmployeeID = " & EmployeeID), ""))
                                    End If
                                    Return staffNameDict(EmployeeID)
                                End Function

            Dim staffSortDict As New Dictionary(Of Integer, String)
            Dim staffSortFunc = Function(EmployeeID As Integer) As String
                                    If Not staffSortDict.ContainsKey(EmployeeID) Then
                                        ' The last-first name is used only as a key in the Legal
                                        ' ordering.
                                        staffSortDict.Add(EmployeeID, nz(DLookup("LastFirstName", "tblEmployees", "fldEmployeeID = " & EmployeeID), ""))
                                    End If
                                    Return staffSortDict(EmployeeID)
                                End Function


            If InvType = InvoiceManager.InvoiceType.Date_Invoice Then
                If InvDetailLevel = InvoiceManager.InvoiceDetailLevel.Summary_Detail Then
                    ' Each comparison consults a later key only when all the earlier ones tie.
                    Sort(Function(x, y)
                             ' Service date decides first and the stored order only breaks ties
                             ' within a date, so unnumbered date lines fall in by date.
                             Dim result As Integer = x.ServiceDate.CompareTo(y.ServiceDate)
                             If result = 0 Then
                                 result = x.SortOrder.CompareTo(y.SortOrder)
                             End If
                             Return result
                         End Function)
                ElseIf InvDetailLevel = InvoiceManager.InvoiceDetailLevel.Full_Detail Then
                    Sort(Function(x, y)
                             Dim result As Integer = x.ServiceDate.CompareTo(y.ServiceDate)
                             If result = 0 Then
                                 result = x.SortOrder.CompareTo(y.SortOrder)
                             End If
                             ' The staff keys apply only when staff are printed, and TimeCardID is
                             ' the final tie-break.
                             If result = 0 AndAlso bPrintStaff Then
                                 result = empSortFunc(x.EmployeeID).CompareTo(empSortFunc(y.EmployeeID))
                             End If
                             If result = 0 AndAlso bPrintStaff Then
                                 result = staffNameFunc(x.EmployeeID).CompareTo(staffNameFunc(y.EmployeeID))
                             End If
                             If result = 0 Then
                                 result = x.TimeCardID.CompareTo(y.TimeCardID)
                             End If
                             Return result
                         End Function)
                Else
                    ' For any other detail level, Description replaces TimeCardID as the last key.
                    Sort(Function(x, y)
                             Dim result As Integer = x.ServiceDate.CompareTo(y.ServiceDate)
                             If result = 0 Then
                                 result = x.SortOrder.CompareTo(y.SortOrder)
                             End If
                             If result = 0 AndAlso bPrintStaff Then
                                 result = empSortFunc(x.EmployeeID).CompareTo(empSortFunc(y.EmployeeID))
                             End If
                             If result = 0 AndAlso bPrintStaff Then
                                 result = staffNameFunc(x.EmployeeID).CompareTo(staffNameFunc(y.EmployeeID))
                             End If
                             If result = 0 Then
                                 result = x.Description.CompareTo(y.Description)
                             End If
                             Return result
                         End Function)
                End If
            ElseIf InvType = InvoiceManager.InvoiceType.Custom_Invoice Then
                ' Custom lines order by their stored number, then by description.
                Sort(Function(x, y)
                         Dim result As Integer = x.SortOrder.CompareTo(y.SortOrder)
                         If result = 0 Then
                             result = x.Description.CompareTo(y.Description)
                         End If
                         Return result
                     End Function)
            ElseIf InvType = InvoiceManager.InvoiceType.WorkCode_Invoice Then
                ' Order is stored number, work code rank, date, description, employee rank, then
                ' staff name when staff are printed. The employee rank applies here whether staff
                ' are printed or not.
                Sort(Function(x, y)
                         Dim result As Integer = x.SortOrder.CompareTo(y.SortOrder)
                         If result = 0 Then
                             result = workCodeSortFunc(x.WorkCodeID).CompareTo(workCodeSortFunc(y.WorkCodeID))
                         End If
                         If result = 0 Then
                             result = x.ServiceDate.CompareTo(y.ServiceDate)
                         End If
                         If result = 0 Then
                             result = x.Description.CompareTo(y.Description)
                         End If
                         If result = 0 Then
                             result = empSortFunc(x.EmployeeID).CompareTo(empSortFunc(y.EmployeeID))
                         End If
                         If result = 0 AndAlso bPrintStaff Then
                             result = staffNameFunc(x.EmployeeID).CompareTo(staffNameFunc(y.EmployeeID))
                         End If
                         Return result
                     End Function)
            ElseIf InvType = InvoiceManager.InvoiceType.Staff_Invoice Then
                ' Order is stored number, employee rank, date, group label, group ID, work code
                ' rank, then description.
                Sort(Function(x, y)
                         Dim result As Integer = x.SortOrder.CompareTo(y.SortOrder)
                         If result = 0 Then
                             result = empSortFunc(x.EmployeeID).CompareTo(empSortFunc(y.EmployeeID))
                         End If
                         If result = 0 Then
                             result = x.ServiceDate.CompareTo(y.ServiceDate)
                         End If
                         If result = 0 Then
                             result = x.GroupLabel.CompareTo(y.GroupLabel)
                         End If
                         If result = 0 Then
                             result = x.GroupID.CompareTo(y.GroupID)
                         End If
                         If result = 0 Then
                             result = workCodeSortFunc(x.WorkCodeID).CompareTo(workCodeSortFunc(y.WorkCodeID))
                         End If
                         If result = 0 Then
                             result = x.Description.CompareTo(y.Description)
                         End If
                         Return result
                     End Function)
            ElseIf InvType = InvoiceManager.InvoiceType.Project_Invoice Then
                ' Order is stored number, project rank, date, description, employee rank, then
                ' staff name when staff are printed.
                Sort(Function(x, y)
                         Dim result As Integer = x.SortOrder.CompareTo(y.SortOrder)
                         If result = 0 Then
                             result = projectSortFunc(x.ProjectID).CompareTo(projectSortFunc(y.ProjectID))
                         End If
                         If result = 0 Then
                             result = x.ServiceDate.CompareTo(y.ServiceDate)
                         End If
                         If result = 0 Then
                             result = x.Description.CompareTo(y.Description)
                         End If
                         If result = 0 Then
                             result = empSortFunc(x.EmployeeID).CompareTo(empSortFunc(y.EmployeeID))
                         End If
                         If result = 0 AndAlso bPrintStaff Then
                             result = staffNameFunc(x.EmployeeID).CompareTo(staffNameFunc(y.EmployeeID))
                         End If
                         Return result
                     End Function)
            ElseIf InvType = InvoiceManager.InvoiceType.Legal_Invoice Then
                Sort(Function(x, y)
                         Dim result As Integer = x.SortOrder.CompareTo(y.SortOrder)
                         If result = 0 Then
                             result = empSortFunc(x.EmployeeID).CompareTo(empSortFunc(y.EmployeeID))
                         End If
                         If result = 0 Then
                             result = staffSortFunc(x.EmployeeID).CompareTo(staffSortFunc(y.EmployeeID))
                         End If
                         If result = 0 Then
                             ' EmployeeID separates two employees with the same rank and name, so
                             ' each person's lines stay together before the date is compared.
                             result = x.EmployeeID.CompareTo(y.EmployeeID)
                         End If
                         If result = 0 Then
                             result = x.ServiceDate.CompareTo(y.ServiceDate)
                         End If
                         Return result
                     End Function)
            Else
                ' This fallback covers every type of 2 or above not named in the branches before
                ' it. A detail level matching none of the three branches leaves the order as it
                ' is.
                If InvDetailLevel = InvoiceManager.InvoiceDetailLevel.Full_Detail Then
                    Sort(Function(x, y)
                             Dim result As Integer = x.SortOrder.CompareTo(y.SortOrder)
                             If result = 0 Then
                                 result = x.GroupLabel.CompareTo(y.GroupLabel)
                             End If
                             If result = 0 Then
                                 result = x.GroupID.CompareTo(y.GroupID)
                             End If
                             If result = 0 Then
                                 result = x.Description.CompareTo(y.Description)
                             End If
                             ' The employee rank is used only when staff are printed, and it falls
                             ' after description.
                             If result = 0 AndAlso bPrintStaff Then
                                 result = empSortFunc(x.EmployeeID).CompareTo(empSortFunc(y.EmployeeID))
                             End If
                             If result = 0 Then
                                 result = x.ServiceDate.CompareTo(y.ServiceDate)
                             End If
                             If result = 0 Then
                                 result = x.TimeCardID.CompareTo(y.TimeCardID)
                             End If
                             Return result
                         End Function)
                ElseIf InvDetailLevel = InvoiceManager.InvoiceDetailLevel.Partial_Detail Then
                    ' Order is stored number, description, employee rank, then staff name when
                    ' staff are printed.
                    Sort(Function(x, y)
                             Dim result As Integer = x.SortOrder.CompareTo(y.SortOrder)
                             If result = 0 Then
                                 result = x.Description.CompareTo(y.Description)
                             End If
                             If result = 0 Then
                                 result = empSortFunc(x.EmployeeID).CompareTo(empSortFunc(y.EmployeeID))
                             End If
                             If result = 0 AndAlso bPrintStaff Then
                                 result = staffNameFunc(x.EmployeeID).CompareTo(staffNameFunc(y.EmployeeID))
                             End If
                             Return result
                         End Function)
                ElseIf InvDetailLevel = InvoiceManager.InvoiceDetailLevel.Summary_Detail Then
                    Sort(Function(x, y)
                             Dim result As Integer = x.SortOrder.CompareTo(y.SortOrder)
                             If result = 0 Then
                                 ' Blank or missing descriptions compare as "zzzzzz", so they go
                                 ' after most named lines instead of first.
                                 result = LDStr(x.Description, "zzzzzz").CompareTo(LDStr(y.Description, "zzzzzz"))
                             End If
                             Return result
                         End Function)
                End If
            End If
        End If
    End Sub

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Only runs for a manager bound to one invoice, when the list is non-empty and at least one
    ''' item has a SortOrder of zero or less.
    ''' In that case it sorts the whole list and renumbers every item from 1, then saves them all,
    ''' so building a manager can write to the database. For example, stored orders 0, 2, 5 become
    ''' 1, 2, 3.
    ''' </summary>
    Private Sub PopulateSortOrder()
        If InvID <> 0 AndAlso Me.FirstOrDefault IsNot Nothing Then
            ' Any item at zero or below triggers a full renumber of the list.
            If Not Me.All(Function(x) x.SortOrder > 0) Then
                ' The list is sorted first so the new numbers follow the invoice's comparison
                ' chain. Because the chains mostly lead with SortOrder, items at 0 come first
                ' unless date leads, as it does for Date invoices.
                SortItems()
                Dim sort = 1
                For Each itm In Me
                    itm.SortOrder = sort
                    sort += 1
                Next
                ' Save writes only the items whose HasChanged flag is set.
                Save()
            End If
        End If

    End Sub

#End Region

End Class
