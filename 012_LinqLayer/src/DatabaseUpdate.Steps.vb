Imports System.Data.SqlClient

''' <summary>
''' Data fixes that RunCustomQueries runs by name for databases older than the schema this build
''' installs. Each one works on the rows that still need its fix, so it can run again.
''' </summary>
Partial Public Class DatabaseUpdate
    Implements IDisposable

    ''' <summary>
    ''' Sets each payment-invoice link's date again from its payment and invoice.
    ''' </summary>
    Private Sub FixPIDates()
        UpdatePIDate()
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Adds the activity list entries of open projects that are still unprocessed.")>
    Private Sub AddUnprocessedProjectEvents()
        ' FillNoStatus updates an existing entry, so a second run adds none.
        Using actMgr As New ActivityManager(ActivityManager.TimeSpanEnum.Days4), mgrEmp As New EmployeeManager(Load_Type.LoadAll)
            For Each emp As Employee In mgrEmp
                actMgr.FillNoStatus(New ActivityManager.RebuildEventArgs(emp.EmployeeID) With {.Projects = True})
            Next
        End Using
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Gives companies without an apportioning setting the default, apportioning off.")>
    Private Sub CheckApportioning()
        ' The name tells no more than this; the default is the one AlwaysApportionTimeCards reads.
        RunSQL("UPDATE tblMyCompanyInfo2 SET AlwaysApportionTimeCards = @p0 WHERE AlwaysApportionTimeCards IS NULL",
               New SqlParameter("@p0", New MyCompany.MyCompanyInfo2().AlwaysApportionTimeCards))
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Clears project links of time cards that point at no project.")>
    Private Sub CleanTimeCardProjectID()
        ' 0 is what TimeCard.ProjectID stores for no project.
        RunSQL("UPDATE tblTimeCard SET fldTimeCardProjectID = 0 WHERE fldTimeCardProjectID IS NULL OR (fldTimeCardProjectID <> 0 AND " &
               "NOT EXISTS (SELECT fldProjectID FROM tblProject WHERE tblProject.fldProjectID = tblTimeCard.fldTimeCardProjectID))")
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Links each project to the project it was rolled over from.")>
    Private Sub FindPreviousProjectID()
        ' The previous project is the one of the year before with the same contact, description
        ' and alias, the fields that tell projects apart (see the duplicate check in Project).
        Const previous As String = "FROM tblProject P WHERE P.fldProjectContactID = tblProject.fldProjectContactID " &
            "AND P.fldProjectDescriptionID = tblProject.fldProjectDescriptionID AND ISNULL(P.fldProjectAlias, '') = ISNULL(tblProject.fldProjectAlias, '') " &
            "AND P.fldProjectYear = tblProject.fldProjectYear - 1"
        RunSQL("UPDATE tblProject SET fldLastYearProjectID = (SELECT MAX(P.fldProjectID) " & previous & ") " &
               "WHERE ISNULL(fldLastYearProjectID, 0) = 0 AND EXISTS (SELECT P.fldProjectID " & previous & ")")
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Gives staff and companies without the project note to time card setting its default.")>
    Private Sub FixAllowProjNoteToTC()
        RunSQL("UPDATE tblEmployees SET fldAllowProjNoteToTC = @p0 WHERE fldAllowProjNoteToTC IS NULL", New SqlParameter("@p0", New Employee().AllowProjNoteToTC))
        RunSQL("UPDATE tblMyCompanyInfo2 SET fldAllowProjNoteToTC = @p0 WHERE fldAllowProjNoteToTC IS NULL", New SqlParameter("@p0", New MyCompany.MyCompanyInfo2().AllowProjNoteToTC))
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Adds or updates the activity list entries of open calls.")>
    Private Sub FixCallActivityList()
        Using actMgr As New ActivityManager(ActivityManager.TimeSpanEnum.Days4), mgrEmp As New EmployeeManager(Load_Type.LoadAll)
            For Each emp As Employee In mgrEmp
                actMgr.FillCalls(New ActivityManager.RebuildEventArgs(emp.EmployeeID) With {.Calls = True})
            Next
        End Using
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Unlinks time cards from projects of another contact.")>
    Private Sub FixCrossLinkedTimeCardProjects()
        ' A card's project belongs to the card's contact: TimeCard.ContactID clears the project
        ' and assignment when the contact changes, and this does the same for older cards.
        RunSQL("UPDATE tblTimeCard SET fldTimeCardProjectID = 0, fldStatusID = 0 WHERE ISNULL(fldTimeCardProjectID, 0) <> 0 AND " &
               "EXISTS (SELECT fldProjectID FROM tblProject WHERE tblProject.fldProjectID = tblTimeCard.fldTimeCardProjectID " &
               "AND tblProject.fldProjectContactID <> tblTimeCard.fldTimeCardContactID)")
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Sets invoices with a zero total that are marked paid back to Final.")>
    Private Sub FixInvoiceStatuses()
        ' Invoice.InvoiceStatus never stores Partial Paid or Paid In Full on a zero total.
        Using im As New InvoiceManager(InvoiceManager.Optimization_Type.None)
            For Each inv In im.Where(Function(x) (x.InvoiceStatus = InvoiceManager.InvoiceStatus.Partial_Paid OrElse
                                                  x.InvoiceStatus = InvoiceManager.InvoiceStatus.Paid_In_Full) AndAlso x.Invoice_Total = 0).ToList
                inv.InvoiceStatus = InvoiceManager.InvoiceStatus.Final
                im.Save(inv)
            Next
        End Using
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Gives projects without a current status the one new or completed projects get.")>
    Private Sub FixNullCurrentStatus()
        ' A new project starts at status 1 (Project.CreateProject); completing it sets 0.
        RunSQL("UPDATE tblProject SET fldProjectCurrentStatusID = CASE WHEN fldProjectCompleted = 1 THEN @p0 ELSE @p1 END WHERE fldProjectCurrentStatusID IS NULL",
               New SqlParameter("@p0", 0), New SqlParameter("@p1", 1))
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Sets the empty total time of time cards to 0.")>
    Private Sub FixNullTotalTime()
        RunSQL("UPDATE tblTimeCard SET fldTimeCardTotalTime = 0 WHERE fldTimeCardTotalTime IS NULL")
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Clears the current status of completed projects.")>
    Private Sub FixProjectCurrentStatus()
        ' Project.Completed sets the current status to 0 when a project is completed.
        RunSQL("UPDATE tblProject SET fldProjectCurrentStatusID = 0 WHERE fldProjectCompleted = 1 AND ISNULL(fldProjectCurrentStatusID, 0) <> 0")
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Sets the empty due date offsets of project descriptions to 0.")>
    Private Sub FixProjectDescriptionNullDates()
        ' ProjectDates adds months and days of each due date; one empty half makes the sum empty,
        ' so the description gave no due date at all. 0 adds nothing.
        RunSQL("UPDATE valTblProjectDescriptions SET " &
               "fldProjectDescFirstDueDateMonths = ISNULL(fldProjectDescFirstDueDateMonths, 0), fldProjectDescFirstDueDateDays = ISNULL(fldProjectDescFirstDueDateDays, 0), " &
               "fldProjectDescSecondDueDateMonths = ISNULL(fldProjectDescSecondDueDateMonths, 0), fldProjectDescSecondDueDateDays = ISNULL(fldProjectDescSecondDueDateDays, 0), " &
               "fldProjectDescThirdDueDateMonths = ISNULL(fldProjectDescThirdDueDateMonths, 0), fldProjectDescThirdDueDateDays = ISNULL(fldProjectDescThirdDueDateDays, 0) " &
               "WHERE fldProjectDescFirstDueDateMonths IS NULL OR fldProjectDescFirstDueDateDays IS NULL OR fldProjectDescSecondDueDateMonths IS NULL " &
               "OR fldProjectDescSecondDueDateDays IS NULL OR fldProjectDescThirdDueDateMonths IS NULL OR fldProjectDescThirdDueDateDays IS NULL")
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Marks the first extension on projects that have the second.")>
    Private Sub FixProjectExtensions()
        ' A second extension implies the first (Project.DueDateText), and the due date lookups
        ' read the second only when the first is set.
        RunSQL("UPDATE tblProject SET fldProject1stExtention = 1 WHERE fldProject2ndExtention = 1 AND ISNULL(fldProject1stExtention, 0) = 0")
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Names the activity list entries of project notes that have no name.")>
    Private Sub FixProjectNoteActName()
        ' Read from the name: an entry without a description is written again from its note.
        Using db As New PelriNorDataContext(GetSQLConnectionString(120)), actMgr As New ActivityManager(ActivityManager.TimeSpanEnum.Days4)
            Dim unnamed = (From e In db.tblCurrentEvents, n In db.tblProjectNotes
                           Where e.fldEventTypeID = Activity.EventTypes.ActivityProjectNote AndAlso e.fldID = n.fldProjectNoteID AndAlso (e.fldDesc Is Nothing OrElse e.fldDesc = "") AndAlso
                                 n.fldProjectNoteDate IsNot Nothing AndAlso n.fldProjectNoteTime IsNot Nothing
                           Select n, e.fldEmployeeID).ToList
            For Each x In unnamed
                Using note As New ProjectNotes(x.n)
                    CreateActivityListEvent(note, nz(x.fldEmployeeID, 0), True, actMgr)
                End Using
            Next
        End Using
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Sets the empty rollover flag of project notes to its default, on.")>
    Private Sub FixProjectNoteRollover()
        RunSQL("UPDATE tblProjectNotes SET Rollover = @p0 WHERE Rollover IS NULL", New SqlParameter("@p0", New ProjectNotes(New tblProjectNote).Rollover))
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Gives projects without a priority the default of their description or company.")>
    Private Sub FixProjectPriorityField()
        ' The same defaults Project.SetReminderValues gives a new project.
        RunSQL("UPDATE tblProject SET fldPriority = ISNULL((SELECT ISNULL(D.DefaultProjectPriority, @p0) FROM valTblProjectDescriptions D " &
               "WHERE D.fldProjectDescID = tblProject.fldProjectDescriptionID), @p1) WHERE fldPriority IS NULL",
               New SqlParameter("@p0", CInt(New ProjectDescription().DefaultProjectPriority)), New SqlParameter("@p1", CInt(MyCompany.DefaultProjectPriority)))
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Types invoices with a negative amount as credit memos.")>
    Private Sub FixQuickBooksCreditMemos()
        ' Read from the name and Invoice.IsCreditMemo: a negative summary is a credit memo, which
        ' InvoiceManager always makes a Credit Memo of summary detail.
        RunSQL("UPDATE tblInvoice SET fldInvoiceTypeNewID = @p0, fldInvoiceLevelofDetail = @p1 WHERE fldInvoiceSummaryAmount < 0 AND ISNULL(fldInvoiceTypeNewID, 0) <> @p0",
               New SqlParameter("@p0", CInt(InvoiceManager.InvoiceType.Credit_Memo)), New SqlParameter("@p1", CInt(InvoiceManager.InvoiceDetailLevel.Summary_Detail)))
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Gives administrators the rights that come with being one.")>
    Private Sub FixStaffRights()
        ' Employee.Admin turns these five rights on.
        RunSQL("UPDATE tblEmployees SET HRManager = 1, SystemSetup = 1, SystemManager = 1, StaffBudget = 1, StaffInformation = 1 WHERE fldAdmin = 1 AND " &
               "(ISNULL(HRManager, 0) = 0 OR ISNULL(SystemSetup, 0) = 0 OR ISNULL(SystemManager, 0) = 0 OR ISNULL(StaffBudget, 0) = 0 OR ISNULL(StaffInformation, 0) = 0)")
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Gives to-dos and calls with a popup but no reminder time the one new ones get.")>
    Private Sub FixToDoAndCallPopupDates()
        ' A new to-do or call starts with its reminder at its own date (ToDo.New, Calls.New).
        RunSQL("UPDATE tblToDos SET fldToDoReminderDateTime = fldToDoDate WHERE fldToDoPopup = 1 AND fldToDoReminderDateTime IS NULL AND fldToDoDate IS NOT NULL")
        RunSQL("UPDATE tblCalls SET fldCallReminderDateTime = fldCallDate WHERE fldCallPopup = 1 AND fldCallReminderDateTime IS NULL AND fldCallDate IS NOT NULL")
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Sets the popup reminder of open to-dos from their date, time and reminder setting.")>
    Private Sub FixToDoReminderDateTimes()
        ' The reminder ActivityManager.FillToDos works out for a to-do with a popup.
        Using db As New PelriNorDataContext(GetSQLConnectionString(120))
            For Each t In (From x In db.tblToDos Where x.fldToDoPopup = True AndAlso (x.fldToDoCompleted = False OrElse x.fldToDoCompleted.HasValue = False)).ToList
                Using todo As New ToDo(t)
                    Dim reminder As Date = GetReminderDate(StealTime(todo.ToDoDate, todo.ToDoTime), todo.ReminderUnit, todo.ReminderValue)
                    If todo.ReminderDateTime <> reminder Then t.fldToDoReminderDateTime = reminder
                End Using
            Next
            SubmitChanges(db)
        End Using
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Works out the empty fee and cost of staff budget items from their hours and rates.")>
    Private Sub FixZeroDollarBudgetItems()
        ' BudgetInfo.Dollars and Cost are hours times rate for an item with staff and work code.
        Const staffItem As String = " AND ISNULL(EmployeeID, 0) > 0 AND ISNULL(WorkCodeID, 0) > 0"
        RunSQL("UPDATE ProjectBudget SET BudgetFee = BudgetHours * BillingRate WHERE ISNULL(BudgetFee, 0) = 0 AND BudgetHours * BillingRate <> 0" & staffItem)
        RunSQL("UPDATE ProjectBudget SET BudgetCost = BudgetHours * StaffRate WHERE ISNULL(BudgetCost, 0) = 0 AND BudgetHours * StaffRate <> 0" & staffItem)
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Gives time cards without staff the employee who created them.")>
    Private Sub FixZerodTimeCardStaff()
        RunSQL("UPDATE tblTimeCard SET fldTimeCardEmployeeID = fldCreatedBy WHERE ISNULL(fldTimeCardEmployeeID, 0) = 0 AND ISNULL(fldCreatedBy, 0) > 0")
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Stores the defaults of the company invoice settings that are still empty.")>
    Private Sub PopulateNewInvoiceSettings()
        ' The settings a new invoice copies from the company (Invoice.SaveAndPayments.vb). Each reads its default
        ' while empty; writing that back stores it, and a stored value is written unchanged.
        Using db As New PelriNorDataContext(GetSQLConnectionString(120))
            For Each row In db.tblMyCompanyInfo2s
                With New MyCompany.MyCompanyInfo2(row)
                    .SalesTaxDescription = .SalesTaxDescription
                    .SalesTaxDescription2 = .SalesTaxDescription2
                    .InvoiceDefaultPrintStaffOptions = .InvoiceDefaultPrintStaffOptions
                    .HideZeroTimeCards = .HideZeroTimeCards
                    .PaymentCouponLocation = .PaymentCouponLocation
                    .PageMargin = .PageMargin
                    .PrintGrandSubtotal = .PrintGrandSubtotal
                    .PrintSecondPageHeader = .PrintSecondPageHeader
                    .AlwaysPrintAmountInTotals = .AlwaysPrintAmountInTotals
                    .SummarizeExpense = .SummarizeExpense
                    .GrandSubtotalDesc = .GrandSubtotalDesc
                    .TopMargin = .TopMargin
                    .InvoiceFooterSize = .InvoiceFooterSize
                End With
            Next
            SubmitChanges(db)
        End Using
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Dates the markups of time cards that have no override date.")>
    Private Sub PopulateTCOverrideDate()
        ' TimeCard stamps fldOverRideDate when a markup is set; for older cards the last change
        ' of the card is the nearest known date.
        RunSQL("UPDATE tblTimeCard SET fldOverRideDate = COALESCE(fldModifiedDate, fldCreatedDate, fldTimeCardDate) WHERE fldOverRideDate IS NULL " &
               "AND (ISNULL(fldTimeCardMarkUpDollars, 0) <> 0 OR ISNULL(fldTimeCardMarkUpHrs, 0) <> 0)")
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Marks time cards that have expense or billable mileage items.")>
    Private Sub PushTimeCardExpenseMileageValues()
        ' ExpenseLineItemManager flags a card with expenses; TimeCard.Mileage counts billable
        ' mileage above zero.
        RunSQL("UPDATE tblTimeCard SET fldTimeCardExpense = 1 WHERE ISNULL(fldTimeCardExpense, 0) = 0 AND " &
               "EXISTS (SELECT fldTCExpenseID FROM tblTimeCardExpense WHERE fldTCExpenseTimeCardID = tblTimeCard.fldTimeCardID)")
        RunSQL("UPDATE tblTimeCard SET fldTimeCardMileage = 1 WHERE ISNULL(fldTimeCardMileage, 0) = 0 AND " &
               "EXISTS (SELECT fldTCMileageID FROM tblTimeCardMileage WHERE fldTCMileageTimeCardID = tblTimeCard.fldTimeCardID " &
               "AND ISNULL(fldTCMileageBillable, 0) <> 0 AND fldTCMileageTotal > 0)")
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Lets contacts without late fee sources take the company's late fee settings.")>
    Private Sub SetLateFeeSettings()
        RunSQL("UPDATE tblContacts SET fldLateChargeEnableSource = ISNULL(fldLateChargeEnableSource, @p0), " &
               "fldLateChargeDescriptionSource = ISNULL(fldLateChargeDescriptionSource, @p0), fldLateChargeTypeSource = ISNULL(fldLateChargeTypeSource, @p0) " &
               "WHERE fldLateChargeEnableSource IS NULL OR fldLateChargeDescriptionSource IS NULL OR fldLateChargeTypeSource IS NULL",
               New SqlParameter("@p0", CInt(InvoiceSourceType.FromGlobal)))
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Puts open calls without an activity list setting on the activity list, as new calls are.")>
    Private Sub UpdateActivityListForCalls()
        ' CallsManager.AddNew puts every new call on the activity list.
        RunSQL("UPDATE tblCalls SET fldTaskList = 1 WHERE fldTaskList IS NULL AND fldCompleted = 0")
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Gives entity types without a description their name.")>
    Private Sub UpdateEntityType()
        ' Entity type lists show and sort by the description, which rows added by name alone
        ' (CreateEstateGiftEntities) lack.
        RunSQL("UPDATE valTblEntityTypes SET fldEntityTypeDesc = fldEntityType WHERE ISNULL(fldEntityTypeDesc, '') = '' AND ISNULL(fldEntityType, '') <> ''")
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Gives activity list popups without a reminder date their event's date.")>
    Private Sub UpdateEventReminders()
        ' A popup without a date never comes up (Activity.ReminderDate reads it as 2100);
        ' Activity.EventDate sets the reminder to the event's date.
        RunSQL("UPDATE tblCurrentEvents SET fldReminderDate = fldDate WHERE fldDisplayBalloonInEventManager = 1 AND fldReminderDate IS NULL AND fldDate IS NOT NULL")
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Stores the status invoices without one read as, In Process.")>
    Private Sub UpdateInvoiceStatusForEmptyStatuses()
        RunSQL("UPDATE tblInvoice SET fldInvoiceStatusID = @p0 WHERE ISNULL(fldInvoiceStatusID, 0) = 0", New SqlParameter("@p0", CInt(InvoiceManager.InvoiceStatus.In_Process)))
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Adds the description rows of projects that have none.")>
    Private Sub UpdateMissingProjectDescriptions()
        Using db As New PelriNorDataContext(GetSQLConnectionString(120))
            Dim missing = (From p In db.tblProjects
                           Where Not db.tblProjectDescriptions.Any(Function(d) d.fldProjectID = p.fldProjectID) AndAlso
                                 db.valTblProjectDescriptions.Any(Function(v) v.fldProjectDescID = p.fldProjectDescriptionID)).ToList
            For Each row In missing
                Using p As New Project(row)
                    p.InsertProjectDescription()
                End Using
            Next
        End Using
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Stores the WIP prompt setting as off where it is empty and makes it required.")>
    Private Sub UpdateProjectPromptIfWIPExists()
        ' The entity reads the setting as a plain Boolean, so it may not be NULL.
        RunSQL("UPDATE tblMyCompanyInfo2 SET ProjectPromptIfWIPExists = 0 WHERE ProjectPromptIfWIPExists IS NULL")
        RunSQL("ALTER TABLE tblMyCompanyInfo2 ALTER COLUMN ProjectPromptIfWIPExists bit NOT NULL")
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Sets the empty rollover settings of project descriptions to off.")>
    Private Sub UpdateProjectRollover()
        ' ProjectDescription.New stores both flags as False rather than leaving them empty.
        RunSQL("UPDATE valTblProjectDescriptions SET RolloverProject = ISNULL(RolloverProject, 0), RolloverAutomatically = ISNULL(RolloverAutomatically, 0) " &
               "WHERE RolloverProject IS NULL OR RolloverAutomatically IS NULL")
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Turns line item group headers stored as RTF into plain text.")>
    Private Sub UpdateRTFGroupHeaderNames()
        Using db As New PelriNorDataContext(GetSQLConnectionString(120))
            For Each li In (From x In db.InvoiceLineItems Where x.GroupHeaderName.StartsWith("{")).ToList
                If IsTextRTF(li.GroupHeaderName) Then li.GroupHeaderName = ConvertFromRTF(li.GroupHeaderName).Trim
            Next
            SubmitChanges(db)
        End Using
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Works out the missing reminder times of appointments with a reminder.")>
    Private Sub UpdateReminderDates()
        ' The reminder the activity list gives an appointment: its begin less the reminder.
        Using db As New PelriNorDataContext(GetSQLConnectionString(120))
            For Each s In (From x In db.tblSchedules Where x.fldScheduleReminderOn = True AndAlso x.fldScheduleReminderTime Is Nothing AndAlso x.fldScheduleBegin IsNot Nothing).ToList
                s.fldScheduleReminderTime = GetReminderDate(s.fldScheduleBegin.Value, nz(s.fldScheduleReminderUnit, 0), nz(s.fldScheduleReminderValue, 0))
            Next
            SubmitChanges(db)
        End Using
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Fills in the sales tax description of invoices that have none.")>
    Private Sub UpdateSalesTaxDescription()
        ' The description a new invoice takes from the company.
        RunSQL("UPDATE tblInvoice SET SalesTaxDescription = @p0 WHERE SalesTaxDescription IS NULL", New SqlParameter("@p0", MyCompany.Cache.MyCompany2.SalesTaxDescription))
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Removes the time of day from assignment begin and due dates.")>
    Private Sub UpdateStatusDates()
        ' ProjectAssignment stores only the date part; the times have their own columns.
        RunSQL("UPDATE tblProjectStatus SET fldStatusBeginDate = CAST(fldStatusBeginDate AS date) WHERE fldStatusBeginDate <> CAST(fldStatusBeginDate AS date)")
        RunSQL("UPDATE tblProjectStatus SET fldStatusEndDate = CAST(fldStatusEndDate AS date) WHERE fldStatusEndDate <> CAST(fldStatusEndDate AS date)")
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Removes the time of day from to-do dates.")>
    Private Sub UpdateToDoDates()
        ' ToDo.ToDoDate stores only the date part; the time has its own column.
        RunSQL("UPDATE tblToDos SET fldToDoDate = CAST(fldToDoDate AS date) WHERE fldToDoDate <> CAST(fldToDoDate AS date)")
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Sets each invoice's status again from its total and payments.")>
    Private Sub VerifyInvoiceStatusAccuracy()
        Using im As New InvoiceManager(InvoiceManager.Optimization_Type.None)
            For Each inv In im.ToList
                Dim before = inv.InvoiceStatus
                inv.ValidateStatus()
                If inv.InvoiceStatus <> before Then im.Save(inv)
            Next
        End Using
    End Sub

End Class
