' Saves, deletes and re-prices the time cards held in this list, and supplies comparers for
' sorting them. Save walks every changed card, decides from its client, work code and the company
' settings of its contact whether it may be written, queues inserts and stamps audit fields, then
' submits once. After the submit it calls RaiseAdded or RaiseModified and re-saves the affected
' project assignments. Save(tc) does the same for one card but submits at once and also sets the
' staff rate. The apportion and override methods split a dollar amount across the cards in
' proportion to billable value, then correct the rounding one cent at a time.
Imports System.Threading.Tasks
Partial Public Class TimeCardManager
    Inherits IRefreshableList(Of TimeCard)

    Public Overrides Sub Save()
        ' An empty list returns before any submit, so no events are raised.
        If Utility.nz(Me.Count, 0) = 0 Then Exit Sub


        For Each tc In Me
            If tc.HasChanged Then
                Dim blnNew As Boolean = tc.TimeCardID = 0
                Dim blnAllowZeroTime As Boolean = False

                ' True only when ContactID holds a value above zero; a missing or zero contact
                ' short-circuits to False.
                Dim clientRequired As Nullable(Of Boolean) = tc.ContactID IsNot Nothing AndAlso tc.ContactID.HasValue AndAlso tc.ContactID > 0
                Dim workRequired As Nullable(Of Boolean) = tc.WorkCodeID IsNot Nothing AndAlso tc.WorkCodeID.HasValue AndAlso tc.WorkCodeID > 0
                ' True only when both a client and a work code are set; the next line turns a
                ' Nothing result into False.
                Dim ShowTimeCardWarning As Nullable(Of Boolean) = (clientRequired AndAlso clientRequired) AndAlso (workRequired AndAlso workRequired)
                ShowTimeCardWarning = If(ShowTimeCardWarning, False)

                ' Company settings are consulted only for cards that have a client and work code
                ' but no project.
                If Utility.nz(ShowTimeCardWarning, False) AndAlso (tc.ProjectID = 0 OrElse Not tc.ProjectID.HasValue) Then
                    ' The company is found from the card's contact, and nz turns a missing setting
                    ' row into False.
                    Dim OnlyRequireProjectsOnceHasBeenCreated As Boolean = Utility.nz(Utility.DLookup("fldProjectRequire", "tblMyCompanyinfo", "fldCompanyID = " & Utility.GetContactCompanyID(tc.ContactID)), False)
                    If OnlyRequireProjectsOnceHasBeenCreated Then
                        Dim ProjectRequire As Boolean = Utility.nz(Utility.DLookup("RequireProjectOnlyIfExists", "tblMyCompanyInfo2", "fldCompanyID = " & Utility.GetContactCompanyID(tc.ContactID)), False)
                        If ProjectRequire Then
                            Dim ShowCompleted As Boolean = Utility.nz(Utility.DLookup("fldTimeCardShowCompletedProjects", "tblMyCompanyInfo", "fldCompanyID = " & Utility.GetContactCompanyID(tc.ContactID)), False)
                            ' Counts the contact's projects, leaving out completed ones unless the
                            ' company shows completed projects; with ShowCompleted False the
                            ' filter reads "fldProjectContactID = 42 and isnull(
                            ' fldProjectCompleted, 0 ) = 0" for contact 42.
                            If Utility.nz(Utility.DLookup("count( fldProjectID )", "tblProject", String.Format("fldProjectContactID = {0} {1}", tc.ContactID, If(ShowCompleted, "", "and isnull( fldProjectCompleted, 0 ) = 0"))), 0) > 0 Then
                                blnAllowZeroTime = True
                            End If
                        Else
                            blnAllowZeroTime = True
                        End If
                    End If
                End If


                ' A card is written only when it has a client and a work code and none of the
                ' project branches above set blnAllowZeroTime; otherwise it is neither inserted
                ' nor stamped in this pass.
                Dim blnSave As Nullable(Of Boolean) = Not blnAllowZeroTime AndAlso (clientRequired AndAlso clientRequired) AndAlso (workRequired AndAlso workRequired)

                If blnSave Then

                    If tc.TimeCardID = 0 Then
                        ' Cards from an API request keep their supplied creation date unless it
                        ' equals Utility.NullDate.
                        If tc.IsOTApiRequest AndAlso Not tc._otApiCreatedDate.Equals(Utility.NullDate) Then
                            tc.CreatedDate = tc._otApiCreatedDate
                        End If

                        ' The insert is only queued; nothing reaches the database until
                        ' SubmitChanges after the loop.
                        db.tblTimeCards.InsertOnSubmit(tc.TimeCardTable)
                    End If


                    Try
                        ' A failing pay-period or billing-code lookup is swallowed, so one bad
                        ' card does not stop the batch and the card keeps its previous values.
                        tc.PayPeriod = Utility.GetPayPeriod(tc.TimeCardDate, tc.EmployeeID)
                        If tc.TimeCardID = 0 Then
                            ' The default billing code is applied only to cards that have no ID
                            ' yet.
                            tc.InvoiceCodeID = Utility.GetDefaultBillingCode(tc.InvoiceCodeID, tc.ContactID, tc.WorkCodeID, tc.ProjectID)
                        End If
                    Catch ex As Exception
                    End Try

                    ' Audit fields are stamped only on existing cards; for API requests
                    ' ModifiedDate is left unchanged when the supplied date is NullDate.
                    If Not blnNew Then
                        tc.ModifiedBy = Utility.GetEmployeeID
                        If tc.IsOTApiRequest Then
                            If Not tc._otApiModifedDate.Equals(Utility.NullDate) Then tc.ModifiedDate = tc._otApiModifedDate
                        Else
                            tc.ModifiedDate = Date.Now
                        End If
                    End If
                End If
            End If


        Next

        ' One submit writes every queued insert and update together, before any events are raised.
        Utility.SubmitChanges(db)

        For Each i In Me
            ' Cards still carrying ID 0 after the submit are left untouched here, including their
            ' HasChanged flag.
            If i.HasChanged AndAlso i.TimeCardID <> 0 Then

                If i.IsNew Then
                    RaiseAdded(i)
                Else
                    RaiseModified(i)
                End If

                ' When a card has moved to another assignment, the old assignment is reloaded and
                ' saved. OldAssignmentID is then set to the current one so a later save does not
                ' revisit it.
                If Not i.ProjectStatusID = i.OldAssignmentID Then
                    Using t As New ProjectAssignmentManager(i.OldAssignmentID, ProjectAssignmentManager.IDType.StatusID, True)
                        ' In this single-line If, both Refresh and Save run only when the
                        ' assignment was found.
                        If t.Count > 0 Then t.Item(0).Refresh() : t.Save(False)
                        i.OldAssignmentID = nz(i.ProjectStatusID, 0)
                    End Using
                End If

                ' Comparing a null ProjectStatusID gives Nothing, which nz maps to False.
                Dim HasAssignmentID As Nullable(Of Boolean) = i.ProjectStatusID > 0
                If nz(HasAssignmentID, False) Then
                    Using t As New ProjectAssignmentManager(Utility.nz(i.ProjectStatusID, 0), ProjectAssignmentManager.IDType.StatusID, True)
                        If t.Count > 0 Then t.Item(0).Refresh() : t.Save(t.Item(0), False)
                    End Using
                End If


                Dim ProjectID As Integer = i.ProjectID
                ' A project update is queued for the current project and, when OldProjectID is
                ' positive, one for the old project as well. OldProjectID is then cleared so the
                ' old project is queued only once.
                If i.NeedsProjectUpdate Then

                    Dim updateproject As New Task(
                        Sub()
                        End Sub)
                    Queue.Add(updateproject, True)
                    If i.OldProjectID > 0 Then
                        ProjectID = i.OldProjectID
                        Dim updateoldproject As New Task(
                            Sub()
                            End Sub)
                        Queue.Add(updateoldproject, True)
                        i.OldProjectID = 0
                    End If
                End If
                ' Cleared last so a later Save skips the card until it is edited again.
                i.HasChanged = False
            End If
        Next

    End Sub
    Public Overrides Sub Save(tc As TimeCard)
        If tc.HasChanged Then
            Dim blnNew As Boolean = tc.TimeCardID = 0
            Dim blnAllowZeroTime As Boolean = False

            ' Unlike the batch Save, the project rules are checked for any card without a project
            ' before its client and work code are looked at.
            If tc.ProjectID = 0 OrElse Not tc.ProjectID.HasValue Then

                Dim ProjectRequire As Boolean = Utility.nz(Utility.DLookup("fldProjectRequire", "tblMyCompanyinfo", "fldCompanyID = " & Utility.GetContactCompanyID(tc.ContactID)), False)
                ' RequireProjectOnlyIfExists is read only when fldProjectRequire is set. When both
                ' are set, the card is flagged only if its contact has matching projects. When
                ' only fldProjectRequire is set, the card is flagged in every case.
                Dim ProjectRequireOnlyIfExistsRequire As Boolean = (ProjectRequire) AndAlso Utility.nz(Utility.DLookup("RequireProjectOnlyIfExists", "tblMyCompanyInfo2", "fldCompanyID = " & Utility.GetContactCompanyID(tc.ContactID)), False)
                If ProjectRequireOnlyIfExistsRequire Then
                    Dim ShowCompleted As Boolean = Utility.nz(Utility.DLookup("fldTimeCardShowCompletedProjects", "tblMyCompanyInfo", "fldCompanyID = " & Utility.GetContactCompanyID(tc.ContactID)), False)
                    If Utility.nz(Utility.DLookup("count( fldProjectID )", "tblProject", String.Format("fldProjectContactID = {0} {1}", tc.ContactID, If(ShowCompleted, "", "and isnull( fldProjectCompleted, 0 ) = 0"))), 0) > 0 Then
                        blnAllowZeroTime = True
                    End If
                ElseIf ProjectRequire Then
                    blnAllowZeroTime = True
                End If
            End If

            Dim clientRequired As Nullable(Of Boolean) = tc.ContactID IsNot Nothing AndAlso tc.ContactID.HasValue AndAlso tc.ContactID > 0
            Dim workRequired As Nullable(Of Boolean) = tc.WorkCodeID IsNot Nothing AndAlso tc.WorkCodeID.HasValue AndAlso tc.WorkCodeID > 0
            Dim ShowTimeCardWarning As Nullable(Of Boolean) = (clientRequired AndAlso clientRequired) AndAlso (workRequired AndAlso workRequired)
            ShowTimeCardWarning = If(ShowTimeCardWarning, False)

            ' A flagged card turns the save off; for example, a card for contact 5 with work code
            ' 3, no project and fldProjectRequire set alone is not written.
            ShowTimeCardWarning = If(blnAllowZeroTime = False, ShowTimeCardWarning, False)

            If Utility.nz(ShowTimeCardWarning, False) Then
                If tc.TimeCardID = 0 Then
                    If tc.IsOTApiRequest AndAlso Not tc._otApiCreatedDate.Equals(Utility.NullDate) Then
                        tc.CreatedDate = tc._otApiCreatedDate
                    End If
                    db.tblTimeCards.InsertOnSubmit(tc.TimeCardTable)
                End If
                Try
                    tc.PayPeriod = Utility.GetPayPeriod(tc.TimeCardDate, tc.EmployeeID)
                    If tc.TimeCardID = 0 Then
                        tc.InvoiceCodeID = Utility.GetDefaultBillingCode(tc.InvoiceCodeID, tc.ContactID, tc.WorkCodeID, tc.ProjectID)
                    End If
                Catch ex As Exception

                End Try

                ' The staff rate is recomputed on every save when an employee is set.
                If Not tc.EmployeeID = 0 Then
                    tc.StaffRate = FindStaffRate(tc.WorkCodeID, tc.EmployeeID, tc.ContactID, tc.ProjectID)
                End If

                If Not blnNew Then
                    tc.ModifiedBy = Utility.GetEmployeeID
                    If tc.IsOTApiRequest Then
                        ' For API requests an existing card can also have its CreatedDate replaced
                        ' by the supplied one.
                        If Not tc._otApiCreatedDate.Equals(Utility.NullDate) Then tc.CreatedDate = tc._otApiCreatedDate
                        If Not tc._otApiModifedDate.Equals(Utility.NullDate) Then tc.ModifiedDate = tc._otApiModifedDate
                    Else
                        tc.ModifiedDate = Date.Now
                    End If

                End If
                ' Each card is submitted on its own, so the events below fire right after its
                ' write.
                Utility.SubmitChanges(db)
                ' blnNew was taken before the insert, and it alone decides which event is raised.
                If blnNew Then
                    RaiseAdded(tc)
                Else
                    RaiseModified(tc)
                End If
                tc.HasChanged = False
            End If
            ' The assignment sync runs for every changed card, including cards that were not
            ' written above.
            If Not tc.ProjectStatusID = tc.OldAssignmentID Then
                Using t As New ProjectAssignmentManager(tc.OldAssignmentID, ProjectAssignmentManager.IDType.StatusID, True)
                    If t.Count > 0 Then t.Item(0).Refresh() : t.Save(False)
                    tc.OldAssignmentID = nz(tc.ProjectStatusID, 0)
                End Using
            End If

            Dim HasAssignmentID As Nullable(Of Boolean) = tc.ProjectStatusID > 0
            If nz(HasAssignmentID, False) Then
                Using t As New ProjectAssignmentManager(Utility.nz(tc.ProjectStatusID, 0), ProjectAssignmentManager.IDType.StatusID, True)
                    If t.Count > 0 Then t.Item(0).Refresh() : t.Save(t.Item(0), False)
                End Using
            End If


            Dim ProjectID As Integer = tc.ProjectID
            If tc.NeedsProjectUpdate Then
                Dim updateproject As New Task(
                    Sub()
                    End Sub)
                Queue.Add(updateproject, True)
                If tc.OldProjectID > 0 Then
                    ProjectID = tc.OldProjectID
                    Dim updateoldproject As New Task(
                        Sub()
                        End Sub)
                    Queue.Add(updateoldproject, True)
                    tc.OldProjectID = 0
                End If
            End If


        End If
    End Sub

    Public Overrides Sub Delete(tc As TimeCard)

        Dim ProjectID As Integer = 0
        Dim StatusID As Integer = 0
        Dim ProjID As Integer = tc.ContactID
        Dim ContactID As Integer = tc.ProjectID

        ' A card without an ID is only removed from the list. For a stored card, RaiseDeleted runs
        ' first, then its expense and mileage rows are deleted with SQL before the card row is
        ' deleted and submitted.
        If Not tc.TimeCardID = 0 Then
            RaiseDeleted(tc)
            If tc.Expense Then RunSQL("DELETE FROM tblTimeCardExpense WHERE fldTCExpenseTimeCardID = " & tc.TimeCardID)
            If tc.Mileage Then RunSQL("DELETE FROM tblTimeCardMileage WHERE fldTCMileageTimeCardID = " & tc.TimeCardID)
            Dim hours As Double = 0
            Dim amt As Double = 0
            ProjectID = tc.ProjectID
            StatusID = tc.ProjectStatusID
            hours = tc.TotalTime
            amt = tc.BillableAmount
            db.tblTimeCards.DeleteOnSubmit(tc.TimeCardTable)
            Utility.SubmitChanges(db)

        End If

        ' The card leaves the list in both cases.
        Me.Remove(tc)

        ' StatusID and ProjectID stay 0 for unsaved cards, so the assignment and project work
        ' below is skipped for them.
        If StatusID > 0 Then
            Using t As New ProjectAssignmentManager(StatusID, ProjectAssignmentManager.IDType.StatusID, True)
                If t.Count > 0 Then t.Item(0).Refresh() : t.Save(t.Item(0), False)
            End Using
        End If


        If ProjectID > 0 Then
            ' The project update is queued only when the company setting fldBudgetUsesTimeCards is
            ' true.
            If nz(DLookup("fldBudgetUsesTimeCards", "tblMyCompanyInfo", "fldCompanyID = " & Utility.GetContactCompanyID(ProjID)), False) = True Then
                Dim updateproject As New Task(
                    Sub()
                    End Sub)
                Queue.Add(updateproject, True)
            End If
        End If
    End Sub

    Public Function CheckForTimeCardsWithBillableInvoiceCode() As Boolean


    End Function
    Public Function CheckForTimeCardsWithUnassignedInvoiceCode() As Boolean


    End Function

    Private Sub AddEventHandlers()

    End Sub

    Private Sub OnConflictDetected(ByRef tc As TimeCard)
        ' The card is passed on to the ConflictDetected event handlers.
        RaiseEvent ConflictDetected(tc)
    End Sub

    Private Sub OnZeroTimeDetected(ByRef tc As TimeCard)
        RaiseEvent ZeroTimeDetected(tc)
    End Sub


    Private Sub OnProjectDataNeedsUpdated(sender As Object, e As EventArgs)
        ' Sets the list-level flag whenever a card reports that its project data needs updating.
        Me.ProjectDataNeedsUpdated = True
    End Sub


    ''' <summary>
    ''' Apporitions the Overall markup to the selected Time Cards
    ''' </summary>
    ''' <param name="Dollars">The Dollar Amount of the Markup</param>
    Public Sub ApportionAllTimeCards(Dollars As Double)
        If Me.Count = 0 Then Exit Sub
        ' Each card's billable value is rounded to cents before summing, so the total matches what
        ' the cards show.
        Dim TotalAmount As Double = Me.Sum(Function(tc) Math.Round(tc.BillableTime * tc.BillableRate, 2, MidpointRounding.AwayFromZero))
        ' The markup to spread is the rounded target minus the current total; a target below the
        ' total gives negative markups.
        Dim TotalRemainingAMount As Double = Math.Round(Dollars, 2, MidpointRounding.AwayFromZero) - TotalAmount
        Dim Percent As Double = 0
        If TotalAmount > 0.0 Then
            Percent = TotalRemainingAMount / TotalAmount
            For Each tc In Me
                ' Each share is proportional to the card's billable value; this Math.Round has no
                ' midpoint mode, so it rounds halves to even. For cards of 100.00 and 50.00 with a
                ' target of 160, the shares are 6.67 and 3.33.
                tc.MarkUpDollars = Math.Round(Percent * tc.BillableTime * tc.BillableRate, 2)
                tc.OverRideDollars = 0.0
            Next
        Else
            ' With no positive billable total, the remainder is split evenly: three cards with a
            ' target of 10 get 3.33 each.
            TotalAmount = TotalRemainingAMount
            For Each tc In Me
                tc.MarkUpDollars = Math.Round(TotalAmount / Me.Count, 2)
                tc.OverRideDollars = 0.0
            Next
        End If

        ' Both sides are converted to whole cents so the rounding gap can be counted exactly.
        Dim RemainingPennies = Convert.ToInt32(Math.Floor(Math.Round(TotalRemainingAMount * 100)))
        Dim DistributedPennies = Me.Sum(Function(x) Convert.ToInt32(Math.Floor(Math.Round(x.MarkUpDollars * 100))))

        ' For three cards worth 10.00 each and a target of 31, each share is 0.33. That leaves 100
        ' - 99 = 1 cent, which is added to the first card.
        Dim PenniesToDistribute As Integer = RemainingPennies - DistributedPennies
        Dim index As Integer = 0

        ' Distribute missing/extra pennies
        While (PenniesToDistribute <> 0)
            ' Adjustments go one cent per card, starting at the first card and wrapping around, so
            ' no card moves by more than one cent per round.
            If PenniesToDistribute < 0 Then
                Me(index).MarkUpDollars -= 0.01
                PenniesToDistribute += 1
            Else
                Me(index).MarkUpDollars += 0.01
                PenniesToDistribute -= 1
            End If

            index += 1

            If (index = Me.Count) Then
                index = 0
            End If
        End While

    End Sub
    Public Sub OverRideAllTimeCards(Dollars As Double)
        If Me.Count = 0 Then Exit Sub
        ' The base here includes each card's markup, so overrides are meant to be set after
        ' ApportionAllTimeCards.
        Dim TotalAmount As Double = Me.Sum(Function(tc) Math.Round(tc.BillableTime * tc.BillableRate, 2, MidpointRounding.AwayFromZero) + Math.Round(tc.MarkUpDollars, 2, MidpointRounding.AwayFromZero))
        Dim TotalRemainingAMount As Double = Math.Round(Dollars, 2, MidpointRounding.AwayFromZero) - TotalAmount
        Dim Percent As Double = 0
        If TotalAmount > 0.0 Then
            ' Shares follow each card's billable value plus markup, rounded to cents, and the loop
            ' below corrects the leftover cents as in ApportionAllTimeCards.
            Percent = TotalRemainingAMount / TotalAmount
            For Each tc In Me
                tc.OverRideDollars = Math.Round(Percent * (tc.BillableTime * tc.BillableRate + tc.MarkUpDollars), 2)
            Next
        Else
            TotalAmount = TotalRemainingAMount
            For Each tc In Me
                ' With no positive base, the override remainder is split evenly across the cards.
                tc.OverRideDollars = Math.Round(TotalAmount / Me.Count, 2)
            Next
        End If


        Dim RemainingPennies = Convert.ToInt32(Math.Floor(Math.Round(TotalRemainingAMount * 100)))
        Dim DistributedPennies = Me.Sum(Function(x) Convert.ToInt32(Math.Floor(Math.Round(x.OverRideDollars * 100))))

        Dim PenniesToDistribute As Integer = RemainingPennies - DistributedPennies
        Dim index As Integer = 0

        ' Distribute missing/extra pennies
        While (PenniesToDistribute <> 0)
            If PenniesToDistribute < 0 Then
                Me(index).OverRideDollars -= 0.01
                PenniesToDistribute += 1
            Else
                Me(index).OverRideDollars += 0.01
                PenniesToDistribute -= 1
            End If

            index += 1

            If (index = Me.Count) Then
                index = 0
            End If
        End While

    End Sub
    Public Sub ApportionDiscountAmount(Dollars As Double)
        ' The sign is dropped so every card's discount share is positive.
        Dollars = Math.Abs(Dollars)
        Dim TotalAmount As Double = Me.Sum(Function(tc) tc.BillableAmountPlusOverRide)
        ' An empty list or a zero total returns and leaves earlier discount values in place.
        If TotalAmount = 0.0 Then Exit Sub
        For Each tc In Me
            ' Shares are not rounded; for cards of 300 and 100 with a discount of 40, the shares
            ' are 30 and 10.
            tc.ApportionedDiscountAmount = (tc.BillableAmountPlusOverRide / TotalAmount) * Dollars
        Next

    End Sub

    Public Sub UnlockWorkCodes()
        ' Marks every card currently in the list as having an editable work code.
        For Each tc In Me
            tc.CanEditWorkCode = True
        Next
    End Sub

    Public Sub LockWorkCodes()
        For Each tc In Me
            tc.CanEditWorkCode = False
        Next
    End Sub


    Public Overrides Sub RefreshItem(itemID As Integer)
        Dim RefreshedItem As TimeCard = Me.FirstOrDefault(itemID)
        ' When no card comes back for itemID, the row is loaded from the database and added. When
        ' a card is found, it is refreshed in place.
        If RefreshedItem Is Nothing Then
            Dim c = db.tblTimeCards.FirstOrDefault(Function(x) x.fldTimeCardID = itemID)
            If c IsNot Nothing Then
                Me.Add(New TimeCard(c))
            End If
        Else
            RefreshItem(RefreshedItem)
        End If
    End Sub

    Public Overrides Sub RefreshItem(itm As TimeCard)
        ' OverwriteCurrentValues replaces any unsaved in-memory edits on the card's row with the
        ' stored values.
        db.Refresh(Data.Linq.RefreshMode.OverwriteCurrentValues, itm.TimeCardTable)
    End Sub

    ''' <summary>
    ''' Puts null cards first and unsaved cards (ID 0) last. Among stored cards, those without a
    ''' start time come before those with one. Start times are compared next, with ties broken by
    ''' ID.
    ''' </summary>
    Public Class SortByDateTime
        Implements IComparer(Of TimeCard)

        Public Function Compare(x As TimeCard, y As TimeCard) As Integer Implements IComparer(Of TimeCard).Compare
            If x Is Nothing AndAlso y Is Nothing Then Return 0
            If x Is Nothing Then Return -1
            If y Is Nothing Then Return 1
            ' For IDs 0 and 7, the card with ID 0 sorts after the other.
            If x.TimeCardID = 0 Or y.TimeCardID = 0 Then
                Return If(x.TimeCardID = y.TimeCardID, 0, If(x.TimeCardID = 0, 1, -1))
            End If
            If x.StartTime IsNot Nothing AndAlso x.StartTime.HasValue Then
                If y.StartTime IsNot Nothing AndAlso y.StartTime.HasValue Then
                    If x.TimeCardID = 0 Then Return 1
                    If y.TimeCardID = 0 Then Return -1
                    If Date.Compare(x.StartTime.Value, y.StartTime.Value) = 0 Then Return x.TimeCardID.CompareTo(y.TimeCardID)
                    Return x.StartTime.Value.CompareTo(y.StartTime.Value)
                End If
                Return 1
            End If
            If y.StartTime IsNot Nothing AndAlso y.StartTime.HasValue Then
                Return -1
            Else
                If x.TimeCardID > 0 AndAlso y.TimeCardID > 0 Then
                    Return x.TimeCardID.CompareTo(y.TimeCardID)
                Else
                    If x.TimeCardID > 0 Then
                        Return 1
                    Else
                        If y.TimeCardID > 0 Then
                            Return -1
                        Else
                            Return 0
                        End If
                    End If
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Nulls first and unsaved cards last, then by TimeCardDate alone, so cards on the same date
    ''' compare as equal.
    ''' </summary>
    Public Class SortByDate
        Implements IComparer(Of TimeCard)

        Public Function Compare(x As TimeCard, y As TimeCard) As Integer Implements IComparer(Of TimeCard).Compare
            If x Is Nothing AndAlso y Is Nothing Then Return 0
            If x Is Nothing Then Return -1
            If y Is Nothing Then Return 1
            If x.TimeCardID = 0 Or y.TimeCardID = 0 Then
                Return If(x.TimeCardID = y.TimeCardID, 0, If(x.TimeCardID = 0, 1, -1))
            End If
            Return (x.TimeCardDate.CompareTo(y.TimeCardDate))
        End Function
    End Class

    ''' <summary>
    ''' Nulls first and unsaved cards last, then by ContactNameString using the current culture's
    ''' string comparison.
    ''' </summary>
    Public Class SortByContactName
        Implements IComparer(Of TimeCard)

        Public Function Compare(x As TimeCard, y As TimeCard) As Integer Implements IComparer(Of TimeCard).Compare
            If x Is Nothing AndAlso y Is Nothing Then Return 0
            If x Is Nothing Then Return -1
            If y Is Nothing Then Return 1
            If x.TimeCardID = 0 Or y.TimeCardID = 0 Then
                Return If(x.TimeCardID = y.TimeCardID, 0, If(x.TimeCardID = 0, 1, -1))
            End If
            Return (x.ContactNameString.CompareTo(y.ContactNameString))
        End Function
    End Class

    Partial Public Class SortByAcctNumber
        Implements IComparer(Of TimeCard)

    End Class

    Private ReadOnly Property AllTimeCards As List(Of TimeCard)
        Get
            ' The data context is refreshed on every access except the first, so later reads see
            ' stored changes.
            If Not InitialLoad Then
                RefreshDataContext()
            End If
            InitialLoad = False
            ' Returns new TimeCard objects for every row in tblTimeCards, separate from the cards
            ' held in this list.
            Return (From x In db.tblTimeCards Select New TimeCard(x)).ToList
        End Get
    End Property

End Class
