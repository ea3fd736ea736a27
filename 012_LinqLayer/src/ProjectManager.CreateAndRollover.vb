' Creates projects and rolls existing ones into a new period. A new project takes its defaults
' from its description and is saved first so it has an ID. FillWorkList then builds its status
' assignments through CreateInitialAssignment and PopulateAssignment, which sets dates via
' SetAssignmentDates, and checklist items are made from the description's groups.
' CreateProjectFromExisting quick-saves a new project, lets RolloverProject copy settings,
' next-period dates, last-year figures, missing info, notes and checklist, then has
' RolloverWorkList rebuild the source's assignments with their checklists. Company settings and
' the type options read through ProjectInfo decide which parts are copied.
Imports System.ComponentModel
Imports System.Data.Linq
Imports LinqLayer.OTMy
Imports Newtonsoft.Json.Linq
Imports otp.schd

Partial Public Class ProjectManager
    Inherits IRefreshableList(Of Project)

    ''' <summary>
    ''' Returns the status that follows CurrentStatusDescID in sort order, or 0 when there is none.
    ''' UseGroups picks the order: the description's own status relationships, or the global status
    ''' table.
    ''' </summary>
    Public Function GetNextProjectStatusID(ProjDescID As Integer, CurrentStatusDescID As Integer, UseGroups As Boolean) As Integer
        If UseGroups Then

            'Update: 5/10/2013 Gets list of sorted tblProjectDescriptionStatusRelationship then finds the index
            'that matches the current status id and adds one to get the index of the next status if possible else it
            'will return 0 if the current status id is the last status id.

            Dim psk = db.tblProjectDescriptionStatusRelationships.Where(Function(x) If(x.fldProjectDescriptionID = ProjDescID, False)).OrderBy(Function(x) x.fldSortOrder).ToList
            ' If no row matches, index stays 0 and the second entry's ID is returned when the list
            ' has two or more rows.
            Dim index As Integer = 0

            For i As Integer = 0 To psk.Count - 1
                If psk(i).fldProjectStatusID = CurrentStatusDescID Then
                    index = i
                    Exit For
                End If
            Next

            ' An empty list or a single row makes the count at most index + 1, so the result is 0.
            If psk.Count <= index + 1 Then
                Return 0
            Else
                Return psk(index + 1).fldProjectStatusID
            End If
        Else

            'Update: 5/23/2011 added sortorder

            Dim psk = db.valTblProjectStatuses.OrderBy(Function(x) x.fldSortOrder).ToList()
            Dim index As Integer = 0

            For i As Integer = 0 To psk.Count - 1
                If psk(i).fldProjectStatusDescID = CurrentStatusDescID Then
                    index = i
                    Exit For
                End If
            Next

            If psk.Count <= index + 1 Then
                Return 0
            Else
                Return psk(index + 1).fldProjectStatusDescID
            End If
        End If
    End Function

    Public Sub OnProjectCompletedChanged(ByRef p As LinqLayer.Project)
        RaiseEvent ProjectCompletedChanged(p)
    End Sub

    Public Sub CreateUnprocessedProjectEvents(p As Project)
        ' VB And evaluates both operands. The event is only created for an incomplete project
        ' whose unprocessed task list option is on.
        If p.Completed = False And p.UnprocessedTaskListOn Then CreateActivityListEvent(p, ReminderTypes.ProjectUnprocessedTasks, False, Nothing)
    End Sub

    ''' <summary>
    ''' Builds, saves and fills a project for a contact from the description's defaults. The
    ''' ProjectInfo built from p supplies priority, work code, budgets and reminder settings.
    ''' </summary>
    Public Sub CreateProjectUsingSystemDefaults(Contact As LinqLayer.ContactName, pDescriptionID As Integer, pYear As Integer,
                                                CreatedDate As DateTime, ProjectManagerID As Integer, Optional ProjectLeadID As Integer = 0)
        Dim p As Project = AddNew()
        p.DescriptionID = pDescriptionID
        Dim info As New ProjectInfo(p)
        p.Year = pYear
        p.ContactID = Contact.ContactID
        p.Priority = info.pd.DefaultProjectPriority 'Change from default priority; can be found in either Me.Preferences.Item("DefaultProjectPriority") or pd.DefaultProjectPriority
        ' A ProjectManagerID of 0 means none was chosen: the contact's assigned employee is used
        ' when above 0, otherwise the current user's EmployeeID.
        If ProjectManagerID = 0 Then
            p.EmployeeID = If(Contact.AssignedEmpID > 0, Contact.AssignedEmpID, LinqLayer.OTMy.MyNamespace.EmployeeID)
        Else
            p.EmployeeID = ProjectManagerID
        End If

        p.StaffInChargeID = ProjectLeadID
        p.CurrentStatusID = 1
        p.WorkCodeID = info.pd.DefaultWorkCodeID 'Change from returning first workcode
        ' The joined "First Last" name is cut to 50 characters, then trimmed. Trim also drops the
        ' joining space when a part is empty, so an empty first name gives "Smith", not " Smith".
        If (Contact.FirstName & " " & Contact.LastName).Length > 50 Then
            p.ContactName = (Contact.FirstName & " " & Contact.LastName).Substring(0, 50).Trim() 'Change from non trim code
        Else
            p.ContactName = (Contact.FirstName & " " & Contact.LastName).Trim()
        End If
        p.CreatedDate = CreatedDate

        ' ProjectDates works out the due date and both extension dates for this description, year
        ' and contact.
        Dim d As New ProjectDates(pDescriptionID, pYear, Contact.ContactID, Nothing, True)
        p.DueDate = d.DueDate
        p.FirstExtentionDueDate = d.Extension1
        p.SecondExtentionDueDate = d.Extension2
        ' nz turns missing description budgets into 0.
        p.BudgetHours = nz(info.pd.DefaultBudgetHours, 0.0)
        p.BudgetDollars = nz(info.pd.DefaultBudgetDollars, 0.0)
        p.BudgetRetail = nz(info.pd.DefaultBudgetFee, 0.0)
        ' because these use the contact options for create, this is probably best spot to set reminders sys default
        p.NotUnprocessedActivityListDays = info.pd.ActivityListInterval
        p.NotUnprocessedTaskListOn = info.pd.AddToActivityList

        ' The save comes before FillWorkList and the checklist loop because both use p.ProjectID.
        Save(p, False, True)
        FillWorkList(info, False)
        ' Each checklist group defined for the description becomes one project-level checklist
        ' item, and all of them are stored by the single cm.Save.
        Dim cam As New CheckListAssignmentGroupManager(-1, p.DescriptionID)
        Dim cm As New CheckListManager
        For Each cag As CheckListAssignmentGroup In cam
            Dim cl As CheckList = cm.AddNew()
            cl.Description = cag.CheckListItemDescription
            cl.AssignmentID = p.ProjectID
            cl.TaskTypeID = TaskType.Project
        Next
        cm.Save()
        cm.Dispose() : info.Dispose()

    End Sub

    ''' <summary>
    ''' Same steps as the ContactName overload. This one leaves the not-unprocessed activity list
    ''' fields at their AddNew values, saves with a different last Save argument, and refreshes the
    ''' activity list after the checklist is saved.
    ''' </summary>
    Public Sub CreateProjectUsingSystemDefaults(Contact As LinqLayer.Contact, pDescriptionID As Integer, pYear As Integer,
                                                CreatedDate As DateTime, ProjectManagerID As Integer, Optional ProjectLeadID As Integer = 0)
        Dim p As Project = AddNew()
        p.DescriptionID = pDescriptionID
        Dim info As New ProjectInfo(p)
        p.Year = pYear
        p.ContactID = Contact.ContactID
        p.Priority = info.pd.DefaultProjectPriority 'Change from default priority; can be found in either Me.Preferences.Item("DefaultProjectPriority") or pd.DefaultProjectPriority
        If ProjectManagerID = 0 Then
            p.EmployeeID = If(Contact.AssignedEmpID > 0, Contact.AssignedEmpID, LinqLayer.OTMy.MyNamespace.EmployeeID)
        Else
            p.EmployeeID = ProjectManagerID
        End If

        p.StaffInChargeID = ProjectLeadID
        p.CurrentStatusID = 1
        p.WorkCodeID = info.pd.DefaultWorkCodeID 'Change from returning first workcode
        If (Contact.FirstName & " " & Contact.LastName).Length > 50 Then

            p.ContactName = (Contact.FirstName & " " & Contact.LastName).Substring(0, 50).Trim() 'Change from non trim code
        Else

            p.ContactName = (Contact.FirstName & " " & Contact.LastName).Trim()
        End If
        Dim d As New ProjectDates(pDescriptionID, pYear, Contact.ContactID, Nothing, True)
        p.DueDate = d.DueDate
        p.FirstExtentionDueDate = d.Extension1
        p.SecondExtentionDueDate = d.Extension2
        p.BudgetHours = nz(info.pd.DefaultBudgetHours, 0)
        p.BudgetDollars = nz(info.pd.DefaultBudgetDollars, 0.0)
        p.BudgetRetail = nz(info.pd.DefaultBudgetFee, 0.0)

        Save(p, False, False)
        FillWorkList(info, False)
        Dim cam As New CheckListAssignmentGroupManager(-1, p.DescriptionID)
        Dim cm As New CheckListManager
        For Each cag As CheckListAssignmentGroup In cam
            Dim cl As CheckList = cm.AddNew()
            cl.Description = cag.CheckListItemDescription
            cl.AssignmentID = p.ProjectID
            cl.TaskTypeID = TaskType.Project
        Next
        cm.Save()
        RefreshActivityList()
        cm.Dispose() : info.Dispose()
    End Sub

    ''' <summary>
    ''' SaveQuick runs first so np has a ProjectID before RolloverProject stores missing info, notes
    ''' and checklist items under it. UpdateProjectCurrentStatus runs last, once the rolled-over
    ''' assignments exist.
    ''' </summary>
    Public Sub CreateProjectFromExisting(proj As Project)
        Dim np As Project = AddNew()
        SaveQuick(np, False)
        RolloverProject(np, proj)
        np.DescriptionID = proj.DescriptionID
        Save(np)
        RolloverWorkList(proj.ProjectID, np.ProjectID)
        np.InsertProjectDescription()
        UpdateProjectCurrentStatus(np.ProjectID)
    End Sub

    ''' <summary>
    ''' Does nothing unless the type creates status groups. It adds the initial assignment, then one
    ''' assignment for each status in the description that the project lacks.
    ''' </summary>
    Public Sub FillWorkList(info As ProjectInfo, Optional refresh As Boolean = True)
        'FYI: removed from CreateProjectUsingDefault above and creates all work in the work table
        'that is defined in the assignment description table
        If info.typeOptions.CreateStatusGroups Then
            Using paMgr As New ProjectAssignmentManager(info.p.ProjectID)
                CreateInitialAssignment(paMgr, info) 'this creates the initial work item and jump map
                Using adm As New AssignmentDescManager(info.p.DescriptionID)
                    For Each ad As AssignmentDesc In adm
                        ' Skipping status IDs already present keeps the initial assignment, or any
                        ' from an earlier run, from being duplicated.
                        If paMgr.Where(Function(x) x.DescriptionID = ad.ProjectStatusDescID).Count = 0 Then
                            Dim pa As ProjectAssignment = paMgr.AddNew()
                            PopulateAssignment(pa, info)
                            pa.DescriptionID = ad.ProjectStatusDescID
                        End If
                    Next
                    ' One save stores every assignment added in the loop. The initial assignment
                    ' was already saved inside CreateInitialAssignment.
                    paMgr.Save(refresh)
                End Using
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Adds and immediately saves an assignment for the type's default status. It returns Nothing
    ''' when no default is set or when the manager already holds one, so callers cannot tell those
    ''' two cases apart.
    ''' </summary>
    Public Function CreateInitialAssignment(am As ProjectAssignmentManager, info As ProjectInfo) As ProjectAssignment
        If Not info.typeOptions.DefaultStatusID = Nothing Then
            If am.Where(Function(x) x.DescriptionID = info.typeOptions.DefaultStatusID).Count = 0 Then
                Dim pa As ProjectAssignment = am.AddNew
                PopulateAssignment(pa, info)
                pa.DescriptionID = info.typeOptions.DefaultStatusID
                am.Save(pa)
                Return pa
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Fills an assignment from the project in info. The project lead is used when set (above 0),
    ''' otherwise the project manager.
    ''' </summary>
    Public Sub PopulateAssignment(a As ProjectAssignment, info As ProjectInfo)
        a.ProjectID = info.p.ProjectID
        If info.p.StaffInChargeID > 0 Then
            a.EmployeeID = info.p.StaffInChargeID
        Else
            a.EmployeeID = info.p.EmployeeID
        End If
        a.LocationID = 0
        a.Popup = info.p.NotUnprocessedOn
        a.PopupReminderValue = info.p.NotUnprocessedPopupDays
        a.ReminderOn = info.p.NotUnprocessedTaskListOn
        a.ReminderUnit = 3
        ' next line is UnprocessedTaskListDays (subassignment activity list value)
        a.ReminderValue = info.p.NotUnprocessedActivityListDays
        a.Priority = info.p.Priority
        SetAssignmentDates(a, info)
    End Sub

    Public Sub SetAssignmentDates(a As ProjectAssignment, info As ProjectInfo)
        ' Dates are left untouched unless the type auto-fills status end dates. DueDate.Value
        ' throws if the project has no due date.
        If info.typeOptions.AutoFillStatusEnd Then
            If info.typeOptions.UseDeadlineReminder Then
                a.EndDate = GetReminderDate(info.p.DueDate, 3, info.p.ReminderValue)
            Else
                a.EndDate = info.p.DueDate.Value
            End If
            ' The begin date is the end date minus ReminderValue days. Example: an end on day 20
            ' with ReminderValue 10 begins on day 10. A negative value would push the begin date
            ' past the end date.
            If info.typeOptions.AutoFillStatusBegin Then a.BeginDate = a.EndDate.Value.AddDays(a.ReminderValue * -1)
        End If
    End Sub

    'added december 13, 2010
    Public Sub RolloverProject(newP As Project, oldP As Project)
        ' Copies settings from oldP into newP. newP must already have a ProjectID, because missing
        ' info, notes and checklist items below are stored under it.
        newP.WorkCodeID = oldP.WorkCodeID
        newP.ContactID = oldP.ContactID
        newP.Type = oldP.Type
        newP.DescriptionID = oldP.DescriptionID
        newP.ProjectAlias = oldP.ProjectAlias
        newP.Priority = oldP.Priority

        'set completed
        newP.Completed = False

        newP.EmployeeID = oldP.EmployeeID
        newP.StaffInChargeID = oldP.StaffInChargeID
        ' Recur gives the next period's year, due date and extension dates from the old project's
        ' dates.
        Dim d As ProjectDates = New ProjectDates(oldP).Recur
        newP.Year = d.Year
        newP.DueDate = d.DueDate
        newP.FirstExtentionDueDate = d.Extension1
        newP.SecondExtentionDueDate = d.Extension2

        ' Alerts
        newP.Popup = oldP.Popup
        newP.PopupValue = oldP.PopupValue
        newP.ReminderOn = oldP.ReminderOn
        newP.ReminderValue = oldP.ReminderValue

        newP.UnprocessedOn = oldP.UnprocessedOn
        newP.UnprocessedValue = oldP.UnprocessedValue
        newP.UnprocessedTaskListOn = oldP.UnprocessedTaskListOn
        newP.UnprocessedTaskListValue = oldP.UnprocessedTaskListValue

        newP.NotUnprocessedOn = oldP.NotUnprocessedOn 'added feb 2012
        newP.NotUnprocessedPopupDays = oldP.NotUnprocessedPopupDays 'added feb 2012
        newP.NotUnprocessedTaskListOn = oldP.NotUnprocessedTaskListOn 'added feb 2012
        newP.NotUnprocessedActivityListDays = oldP.NotUnprocessedActivityListDays 'added feb 2012

        newP.ActivityListRed = oldP.ActivityListRed 'added feb 2012
        newP.ActivityListRedHour = oldP.ActivityListRedHour 'added feb 2012
        newP.ActivityListRedCost = oldP.ActivityListRedCost 'added feb 2012
        newP.ActivityListRedPrice = oldP.ActivityListRedPrice 'added feb 2012
        newP.ActivityListYellow = oldP.ActivityListYellow 'added feb 2012
        newP.ActivityListYellowHour = oldP.ActivityListYellowHour 'added feb 2012
        newP.ActivityListYellowCost = oldP.ActivityListYellowCost 'added feb 2012
        newP.ActivityListYellowPrice = oldP.ActivityListYellowPrice 'added feb 2012

        newP.PopupReminderRed = oldP.PopupReminderRed 'added feb 2012
        newP.PopupReminderRedHour = oldP.PopupReminderRedHour 'added feb 2012
        newP.PopupReminderRedCost = oldP.PopupReminderRedCost 'added feb 2012
        newP.PopupReminderRedPrice = oldP.PopupReminderRedPrice 'added feb 2012
        newP.PopupReminderYellow = oldP.PopupReminderYellow 'added feb 2012
        newP.PopupReminderYellowHour = oldP.PopupReminderYellowHour 'added feb 2012
        newP.PopupReminderYellowCost = oldP.PopupReminderYellowCost 'added feb 2012
        newP.PopupReminderYellowPrice = oldP.PopupReminderYellowPrice 'added feb 2012

        newP.ActivityListRedCostStaff = oldP.ActivityListRedCostStaff  'added feb 2012
        newP.ActivityListYellowCostStaff = oldP.ActivityListYellowCostStaff
        newP.NoAssignmentTimeCardPrompts = oldP.NoAssignmentTimeCardPrompts  'added feb 2012

        ' The old project's actual figures become newP's last-year figures.
        newP.LastYearCost = oldP.ActualCost
        newP.LastYearFee = oldP.ActualRetail
        newP.LastYearHour = oldP.ActualHours
        ' CInt rounds TotalDays to the nearest whole day, with halves going to the even number:
        ' 3.6 gives 4 and 2.5 gives 2.
        newP.LastYearDeliveryDifference = CInt(oldP.DeliveryDifferential.TotalDays)
        newP.LastYearProjectID = oldP.ProjectID

        ' Looks up the contact's billing manager straight from tblContacts. A missing or null
        ' value becomes 0, so the price staff fall back to the current user.
        Dim billMID = CInt(nz(DLookup("fldBillingManagerID", "tblContacts", "fldContactID = " & newP.ContactID), 0))

        If billMID > 0 Then
            newP.ActivityListRedPriceStaff = billMID
            newP.ActivityListYellowPriceStaff = billMID
        Else
            newP.ActivityListRedPriceStaff = OTMy.MyNamespace.EmployeeID
            newP.ActivityListYellowPriceStaff = OTMy.MyNamespace.EmployeeID
        End If

        ' The company settings come from the current user's company, not from anything stored on
        ' the project.
        Dim company As New MyCompany(GetEmployeeCompanyID(MyNamespace.EmployeeID))
        If company.MyCompany2.RolloverProjectMissingInfo Then ' rollover missing items
            Dim mim As New MissingInfoManager(oldP.ProjectID)
            If mim.Count > 0 Then
                ' A VB For loop fixes its upper bound once, so items added with AddNew do not
                ' lengthen the loop. Each copy starts not received.
                For f As Integer = 0 To mim.Count - 1
                    Dim newMI As MissingInfo = mim.AddNew()
                    newMI.ProjectID = newP.ProjectID
                    newMI.ItemID = mim(f).ItemID
                    newMI.Issuer = mim(f).Issuer
                    newMI.Received = False
                    newMI.Description = mim(f).Description
                    mim.Save(newMI)
                Next
            End If
        End If

        If company.MyCompany2.CopyBudgetInfo Then
            ' The budget is the old project's actuals under RollOverLastYearActual, otherwise its
            ' budget.
            If company.MyCompany2.BudgetRollOverOption = BudgetRollOverOptions.RollOverLastYearActual Then
                newP.BudgetHours = oldP.ActualHours
                newP.BudgetDollars = oldP.ActualCost
                newP.BudgetRetail = oldP.ActualRetail 'added oct 2018
            Else
                newP.BudgetHours = oldP.BudgetHours
                newP.BudgetDollars = oldP.BudgetDollars
                newP.BudgetRetail = oldP.BudgetRetail 'added oct 2018
            End If
        End If

        If company.MyCompany1.CopyProjectNotes Then CopyProjectNotes(oldP.ProjectID, newP.ProjectID)
        ' The checklist is copied on every rollover. Notes are copied only when the company option
        ' is on.
        CopyCheckList(oldP.ProjectID, newP.ProjectID)

        newP.UseProjectFeeInBudget = oldP.UseProjectFeeInBudget ' added 2022.08.03

    End Sub

    ''' <summary>
    ''' Rebuilds the source project's assignments on the destination project. UserCreated, when
    ''' given, stands in for the source assignment with the same status description.
    ''' </summary>
    Public Sub RolloverWorkList(ProjectSourceID As Integer, ProjectDestinationID As Integer, Optional UserCreated As ProjectAssignment = Nothing)
        Dim ip As New ProjectManager(ProjectDestinationID, CByte(1))


        Dim newP As Project = ip.Item(0)
        Dim info As New ProjectInfo(newP)

        ' jumpMap copies the assignment-level checklist items from a source assignment's StatusID
        ' to the new assignment's StatusID.
        Dim CopyFields = New CopySub(Of ProjectAssignment, ProjectAssignment)(AddressOf CopyAssignmentFields)
        Dim jumpMap As New MappedIDSub(Of Integer, Integer)(Sub(sID As Integer, dID As Integer)
                                                        Using dm As New CheckListManager(dID, TaskType.Assignment),
                                                              sm As New CheckListManager(sID, TaskType.Assignment)
                                                            For Each msg As CheckList In sm
                                                                Dim cl As CheckList = dm.AddNew()
                                                                cl.AssignmentID = dID
                                                                cl.Description = msg.Description
                                                                cl.TaskTypeID = TaskType.Assignment 'Checklist items pointing to projectassignment table
                                                                dm.Save(cl)
                                                            Next
                                                        End Using
                                                    End Sub)

        Dim am As New ProjectAssignmentManager(ProjectSourceID)
        Dim nm As New ProjectAssignmentManager(ProjectDestinationID)

        ' A UserCreated with the default status is only added here. It stays set so the loop
        ' reuses it, and CreateInitialAssignment then finds it instead of creating a second one.
        If UserCreated IsNot Nothing Then
            If UserCreated.DescriptionID = info.typeOptions.DefaultStatusID Then
                nm.Add(UserCreated) 'add default type upon rollover
            ElseIf Not info.typeOptions.CreateStatusGroups OrElse am.Where(Function(x) x.DescriptionID = info.typeOptions.DefaultStatusID).Count = 0 Then
                nm.Add(UserCreated)
                nm.Save(UserCreated)
                If info.typeOptions.CreateStatusGroups OrElse Not info.copyBudgetInfo OrElse am.Where(Function(x) x.TimeEstimateValue IsNot Nothing).Count = 0 Then
                    UserCreated = Nothing
                End If
            End If
        End If

        Dim initial = CreateInitialAssignment(nm, info)
        If initial IsNot Nothing Then initial.ProjectID = ProjectDestinationID

        For f As Integer = 0 To am.Count - 1
            Dim t As ProjectAssignment = Nothing

            ' Without status groups, an assignable row carries over only when budgets are copied
            ' and it has a time estimate. A non-assignable row carries over only when budgets are
            ' copied.
            If am(f).CanAssign Then
                If Not info.typeOptions.CreateStatusGroups Then
                    If Not info.copyBudgetInfo OrElse am(f).TimeEstimateValue Is Nothing Then
                        Continue For
                    End If
                End If
                ' The default status reuses the destination assignment made by
                ' CreateInitialAssignment or supplied as UserCreated. If none exists, t stays
                ' Nothing and a new one is built.
                If am(f).DescriptionID = info.typeOptions.DefaultStatusID Then
                    t = nm.Where(Function(x) x.DescriptionID = info.typeOptions.DefaultStatusID).FirstOrDefault()
                End If
            ElseIf Not info.copyBudgetInfo Then
                Continue For
            End If

            If UserCreated IsNot Nothing Then
                ' The first source row matching UserCreated's status uses it in place of a new
                ' assignment and then clears it. The default status was already added above, so it
                ' is not added again.
                If am(f).DescriptionID = UserCreated.DescriptionID Then
                    If UserCreated.DescriptionID <> info.typeOptions.DefaultStatusID Then nm.Add(UserCreated)
                    t = UserCreated
                    UserCreated = Nothing
                    GoTo SKIP
                End If
            End If

            If t IsNot Nothing Then GoTo SKIP
            t = nm.AddNew()
            t.LocationID = am(f).LocationID
            t.DescriptionID = am(f).DescriptionID
            ' The source's employee is kept unless the description turns off assigning previous
            ' staff and the project has a lead. VB And evaluates both sides here.
            If Not info.pd.AssignToPreviousStaff And info.p.StaffInChargeID > 0 Then
                t.EmployeeID = info.p.StaffInChargeID
            Else
                t.EmployeeID = am(f).EmployeeID
            End If

            t.Priority = am(f).Priority
            t.ReminderUnit = ReminderIntervals.DaysBeforeEndDate

            t.ProjectID = ProjectDestinationID
            t.ReminderOn = am(f).ReminderOn
            t.ReminderValue = am(f).ReminderValue
            SetAssignmentDates(t, info)
SKIP:
            ' Every carried-over row, new or reused, gets the source budget when budgets are
            ' copied, is flagged RollingOver and is saved.
            If info.copyBudgetInfo Then
                CopyFields(am(f), t)
            End If
            t.RollingOver = True
            nm.Save(t, False)
            ' Called after the save, so t holds its stored StatusID when its checklist is copied.
            jumpMap(am(f).StatusID, t.StatusID)
        Next
        ip.Dispose() : am.Dispose() : nm.Dispose() : info.Dispose()
    End Sub

    ''' <summary>
    ''' The budget a rolled-over assignment takes from its source assignment (RolloverWorkList calls
    ''' it when the project type copies budget information): estimate, rate, then the budget dollars.
    ''' </summary>
    Private Shared Sub CopyAssignmentFields(ByVal source As ProjectAssignment, ByVal destination As ProjectAssignment)
        destination.TimeEstimate = source.TimeEstimate
        destination.BudgetRate = source.BudgetRate
        destination.BudgetDollars = source.BudgetDollars
    End Sub

    ''' <summary>
    ''' Copies only notes flagged Rollover, keeping the flag so the note carries on at the next
    ''' rollover. Each copy is saved on its own.
    ''' </summary>
    Public Sub CopyProjectNotes(OldProjectID As Integer, NewProjectID As Integer)
        Dim ono As ProjectNotesManager = New ProjectNotesManager(OldProjectID)
        Dim nno As ProjectNotesManager = New ProjectNotesManager(NewProjectID)
        For x As Integer = 0 To ono.Count - 1
            If ono(x).Rollover Then
                Dim newNote As ProjectNotes = nno.AddNew
                newNote.ProjectID = NewProjectID
                newNote.Subject = ono(x).Subject
                newNote.Text = ono(x).Text
                newNote.Results = ono(x).Results
                newNote.Print = ono(x).Print
                newNote.NoteDate = ono(x).NoteDate
                newNote.NoteTime = ono(x).NoteTime
                newNote.EmployeeID = ono(x).EmployeeID
                newNote.Estimate = ono(x).Estimate 'added oct 3 2017
                newNote.Rollover = ono(x).Rollover
                nno.Save(newNote)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Copies every project-level checklist item to the new project, with each copy reset to not
    ''' completed.
    ''' </summary>
    Public Sub CopyCheckList(oldProjectID As Integer, newProjectID As Integer)
        Dim om As New CheckListManager(oldProjectID, TaskType.Project)
        Dim nm As New CheckListManager(newProjectID, TaskType.Project)
        For Each msg As CheckList In om
            Dim cl As CheckList = nm.AddNew()
            cl.AssignmentID = newProjectID
            cl.TaskTypeID = TaskType.Project
            cl.Description = msg.Description
            cl.Completed = False
            nm.Save(cl)
        Next
        om.Dispose() : nm.Dispose()
    End Sub


End Class
