' Routes activity-list items to their backing records by event type, and reads or writes their
' completion, priority, hours and dates. Each public method switches on the Activity's
' EventTypeID, then either opens the matching manager or runs a parameterised DLookup against that
' type's table. Types it does not recognise fall through to a no-op or a default value. Several
' date readers first resolve a project ID through GetEventProjectID and then query tblProject, so
' that method decides which activity types count as having a project. The async region runs the
' CreateActivityListEvent overloads on a task instead of the calling thread.
Imports System.Windows.Forms
Imports LinqLayer.ExtensionMethods
Imports NLog
Partial Public Module Utility


#Region "Activity"

    Public Sub CompleteActivityListEvent(ByVal a As Activity, Optional refresh As Boolean = True)
        ' Defaults to True, so the gate passes whenever the company setting does not require
        ' checklists first.
        Dim AllChekListsCompleted = True

        Using ClManager As New CheckListManager(a.ID, a.EventTypeID)
            ' IIf evaluates both branches, so the open checklist items are counted even when
            ' CompleteCheckListBeforeTask is off. The count only matters when the setting is on,
            ' e.g. 2 items with Completed False gives Count = 2 and blocks completion.
            AllChekListsCompleted = IIf(MyCompany.Cache.MyCompany2.CompleteCheckListBeforeTask, ClManager.Where(Function(c) Not c.Completed).Count = 0, True)
        End Using

        ' The three checklist-gated cases each stamp Completed, a completion date and the current
        ' employee's ID. When the gate fails they only show a message box, and only when DisableUI
        ' is off.
        Select Case a.EventTypeID
            Case CType(EventListTypeEnum.Call, Integer)
                If AllChekListsCompleted Then
                    ' The manager is loaded by the activity's contact, and the record is then
                    ' picked out by the activity ID.
                    Using CManager As New CallsManager(a.ContactID, False)
                        Dim call1 = CManager.FirstOrDefault(a.ID)
                        If call1 IsNot Nothing Then
                            call1.Completed = True
                            call1.DateCompleted = Date.Now
                            call1.CompletedStaffID = GetEmployeeID()
                            CManager.Save(call1)
                        End If
                    End Using
                Else
                    ' With DisableUI on, a blocked completion is silent, and the caller has no
                    ' return value to detect it.
                    If Not DisableUI Then
                        MsgBox("You must complete all Checklist items for this Call before you can complete the Call.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, PELRINOR_TITLE)
                    End If
                End If
            Case CType(EventListTypeEnum.ToDo, Integer)
                If AllChekListsCompleted Then
                    Using TDsManager As New ToDoManager(a.ContactID, False)
                        Dim todo As ToDo = TDsManager.FirstOrDefault(a.ID)
                        If todo IsNot Nothing Then
                            todo.Completed = True
                            todo.CompletedDate = Date.Now
                            todo.CompletedStaffID = GetEmployeeID()
                            TDsManager.Save(todo)
                        End If
                    End Using
                Else
                    If Not DisableUI Then
                        MsgBox("You must complete all Checklist items for this To-Do before you can complete the To-Do.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, PELRINOR_TITLE)
                    End If
                End If
            Case CType(EventListTypeEnum.Schedule, Integer)
                If AllChekListsCompleted Then

                    Using SManager As New ScheduleManager(a.ContactID, False)
                        Dim schedule As Schedule = SManager.FirstOrDefault(a.ID)
                        If schedule IsNot Nothing Then
                            schedule.Completed = True
                            schedule.CompletedDate = Date.Now
                            schedule.CompletedStaffID = GetEmployeeID()
                            SManager.Save(schedule)
                        End If
                    End Using
                Else
                    If Not DisableUI Then
                        MsgBox("You must complete all Checklist items for this Appointment before you can complete the Appointment.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, PELRINOR_TITLE)
                    End If
                End If

            ' Project notes and notes are flagged Done or Completed without any completion date or
            ' staff stamp. This differs from the gated types above.
            Case CType(EventListTypeEnum.ProjectNote, Integer)
                Using PNotesManager As New ProjectNotesManager(a.ID, True)
                    Dim n = PNotesManager.FirstOrDefault(Function(c) c.ProjectNoteID = a.ID)
                    If n IsNot Nothing Then
                        n.Done = True
                        PNotesManager.Save(n)
                    End If
                End Using
            Case CType(EventListTypeEnum.Note, Integer)
                Using NManager As New NoteManager(a.ID, NoteManager.ID_Type.NoteID, True)
                    Dim n As Note = NManager.FirstOrDefault(a.ID)
                    If n IsNot Nothing Then
                        n.Completed = True
                        NManager.Save(n)
                    End If
                End Using
            Case CType(EventListTypeEnum.DocumentReview, Integer)
                Using DRsManager As New DocumentReviewManager(a.ID, -1)
                    ' Queries the loaded reviews for the one whose DocumentReviewID equals the
                    ' activity ID.
                    Dim DocReview = (From d In DRsManager Where d.DocumentReviewID = a.ID).FirstOrDefault()
                    If DocReview IsNot Nothing Then
                        If DocReview.DocumentReviewID = a.ID Then
                            DocReview.Completed = True
                            DRsManager.Save(DocReview)
                        End If
                    End If
                End Using
        End Select

        ' Runs after any case, including when completion was blocked by the checklist gate.
        If refresh Then
            RefreshActivityList()
        End If

    End Sub

    ''' <summary>
    ''' Writes a new priority to the record behind an activity and stamps ModifiedDate and
    ''' ModifiedBy where the record has them. Unlike completion, this does not refresh the activity
    ''' list. Event types not listed fall to Case Else and are ignored.
    ''' </summary>
    Public Sub UpdateActivityListEventPriority(ByVal a As Activity, ByVal priority As Integer)
        Select Case a.EventTypeID
            Case CType(EventListTypeEnum.Call, Integer)
                Using CManager As New CallsManager(a.ContactID)
                    Dim call1 = CManager.FirstOrDefault(a.ID)
                    If call1 IsNot Nothing Then
                        call1.Priority = priority
                        call1.ModifiedDate = Date.Now
                        call1.ModifiedBy = GetEmployeeID()
                        CManager.Save(call1)
                    End If
                End Using
            Case CType(EventListTypeEnum.ToDo, Integer)
                Using TDsManager As New ToDoManager(a.ContactID)
                    Dim todo As ToDo = TDsManager.FirstOrDefault(a.ID)
                    If todo IsNot Nothing Then
                        todo.Priority = priority
                        todo.ModifiedDate = Date.Now
                        todo.ModifiedBy = GetEmployeeID()
                        TDsManager.Save(todo)
                    End If
                End Using
            Case CType(EventListTypeEnum.Schedule, Integer)

                ' Schedules are loaded by employee and contact here, whereas completion loads them
                ' by contact only.
                Using SManager As New ScheduleManager(a.EmployeeID, a.ContactID)
                    Dim schedule As Schedule = SManager.FirstOrDefault(a.ID)
                    If schedule IsNot Nothing Then
                        schedule.Priority = priority
                        schedule.ModifiedDate = Date.Now
                        schedule.ModifiedBy = GetEmployeeID()
                        SManager.Save(schedule)
                    End If
                End Using
            ' NewProject and Prebill activities both carry a project ID, so both update the
            ' tblProject row through ProjectManager.
            Case CType(EventListTypeEnum.NewProject, Integer), CType(EventListTypeEnum.Prebill, Integer)
                Using PManager As New ProjectManager(a.ID, Project.IDType.ProjectID)
                    Dim item = PManager.FirstOrDefault(a.ID)
                    If item IsNot Nothing Then
                        item.Priority = priority
                        item.ModifiedDate = Date.Now
                        item.ModifiedBy = GetEmployeeID()
                        PManager.Save(item)
                    End If
                End Using
            Case CType(EventListTypeEnum.ProjectStatus, Integer)
                ' The assignment set is loaded for the project that owns the status, then narrowed
                ' to the first assignment whose StatusID is the activity ID. Only Priority is
                ' changed; no modified stamp is written.
                Using PAManager As New ProjectAssignmentManager(GetStatusProjectID(a.ID))
                    Dim PAItem = (From pa In PAManager Where pa.StatusID = a.ID).FirstOrDefault()
                    If PAItem IsNot Nothing Then
                        PAItem.Priority = priority
                        PAManager.Save(PAItem)
                    End If
                End Using
            Case Else

        End Select
    End Sub

    Public Sub UpdateActivityListEventHours(ByVal a As Activity, ByVal hrs As Double)
        Select Case a.EventTypeID
            Case CType(EventListTypeEnum.Call, Integer)
                Using CManager As New CallsManager(a.ContactID)
                    For Each item In CManager
                        ' Calls are matched on AppointmentID, not on a call ID.
                        If item.AppointmentID = a.ID Then
                            item.BudgetHours = hrs
                            item.ModifiedDate = Date.Now
                            item.ModifiedBy = GetEmployeeID()
                            CManager.Save(item)
                            Exit For
                        End If
                    Next

                End Using
            Case CType(EventListTypeEnum.ToDo, Integer)
                Using TDsManager As New ToDoManager(a.ContactID)
                    For Each item In TDsManager
                        If item.AppointmentID = a.ID Then
                            item.BudgetHours = hrs
                            item.ModifiedDate = Date.Now
                            item.ModifiedBy = GetEmployeeID()
                            TDsManager.Save(item)
                            Exit For
                        End If
                    Next

                End Using

            Case CType(EventListTypeEnum.Schedule, Integer)

                ' No Exit For here, so every schedule item with this AppointmentID is updated and
                ' saved.
                Using SManager As New ScheduleManager(a.EmployeeID, a.ContactID)
                    For Each item In SManager
                        If item.AppointmentID = a.ID Then
                            item.BudgetHours = hrs
                            item.ModifiedDate = Date.Now
                            item.ModifiedBy = GetEmployeeID()
                            SManager.Save(item)
                        End If
                    Next

                End Using
            ' Note this case uses EventListTypeEnum.Project, while the priority update handles
            ' NewProject and Prebill instead.
            Case CType(EventListTypeEnum.Project, Integer)
                Using PManager As New ProjectManager(a.ID, Project.IDType.ProjectID)
                    For Each item In PManager
                        If item.ProjectID = a.ID Then
                            item.BudgetHours = hrs
                            item.ModifiedDate = Date.Now
                            item.ModifiedBy = GetEmployeeID()
                            PManager.Save(item)
                        End If
                    Next

                End Using
            Case CType(EventListTypeEnum.ProjectStatus, Integer)
                Using PAManager As New ProjectAssignmentManager(GetStatusProjectID(a.ID))
                    For Each pa In PAManager
                        If pa.StatusID = a.ID Then
                            ' The estimate stored is the new hours plus the timecard hours already
                            ' logged for this status, employee and project. For example, hrs = 4
                            ' with 6.5 hours already logged saves TimeEstimate = 10.5.
                            pa.TimeEstimate = hrs + GetAssignmentActualHours(pa.StatusID, pa.EmployeeID, pa.ProjectID)
                            PAManager.Save(pa)
                        End If
                    Next
                End Using
            Case Else

        End Select
    End Sub
#End Region

    ''' <summary>
    ''' Moves EventDate back by ReminderValue units to give the reminder time. Unit 1 means minutes,
    ''' 2 hours, 3 days, 4 weeks (as 7 days each) and 5 months. Any other unit returns EventDate
    ''' unchanged. For example, an event at 10:00 with unit 2 and value 3 gives 07:00, and unit 4
    ''' with value 2 gives 14 days earlier. A negative ReminderValue moves the date forward instead.
    ''' </summary>
    Public Function GetReminderDate(ByVal EventDate As Date, ByVal ReminderUnit As Integer, ByVal ReminderValue As Integer) As Date
        Dim returnDate As Date = EventDate

        Select Case ReminderUnit
            Case 1
                returnDate = returnDate.AddMinutes(ReminderValue * -1)
            Case 2
                returnDate = returnDate.AddHours(ReminderValue * -1)
            Case 3
                returnDate = returnDate.AddDays(ReminderValue * -1)
            Case 4
                returnDate = returnDate.AddDays(ReminderValue * -7)
            Case 5
                ' AddMonths clamps to the last valid day, so 31 March minus one month gives 28 or
                ' 29 February.
                returnDate = returnDate.AddMonths(ReminderValue * -1)
        End Select

        Return returnDate
    End Function

#Region "HIT Specifc"
    ''' <summary>
    ''' Finds the tblCurrentEvents row for a given event type and object ID and returns its
    ''' fldEventID.
    ''' </summary>
    Public Function GetEventID(ByVal ID As Integer, ByVal EventTypeID As Integer) As Integer
        Return nz(DLookup("fldEventID", "tblCurrentEvents", "fldEventTypeID = @p0 AND fldID = @p1", {New SqlClient.SqlParameter("@p0", EventTypeID), New SqlClient.SqlParameter("@p1", ID)}), 0)
    End Function
    ''' <summary>
    ''' Same lookup, additionally restricted to one employee's entry when several employees share
    ''' the same object.
    ''' </summary>
    Public Function GetEventID(ByVal ID As Integer, ByVal EventTypeID As Integer, ByVal EmployeeID As Integer) As Integer
        Return nz(DLookup("fldEventID", "tblCurrentEvents", "fldEventTypeID = @p0 AND fldID = @p1 AND fldEmployeeID = @p2", {New SqlClient.SqlParameter("@p0", EventTypeID), New SqlClient.SqlParameter("@p1", ID), New SqlClient.SqlParameter("@p2", EmployeeID)}), 0)
    End Function

    ''' <summary>
    ''' Reverse of GetEventID: returns the object ID stored against an event ID.
    ''' </summary>
    Public Function GetEventObjectID(ByVal eventID As Integer) As Integer
        Return nz(DLookup("fldID", "tblCurrentEvents", "fldEventID = @p0", {New SqlClient.SqlParameter("@p0", eventID)}), 0)
    End Function

    ''' <summary>
    ''' Resolves the project an activity belongs to. Record types with their own project column are
    ''' looked up in their table. The long list of project-level and organisation-level types is
    ''' taken to already carry the project ID in a.ID. Any other type returns 0.
    ''' </summary>
    Public Function GetEventProjectID(ByVal a As Activity) As Integer
        Dim eventProjectID As Integer = 0
        Select Case a.EventTypeID
            Case CType(EventListTypeEnum.Call, Integer)
                eventProjectID = nz(DLookup("fldCallProjectID", "tblCalls", "fldCallID = @p0", {New SqlClient.SqlParameter("@p0", a.ID)}), 0)
            Case CType(EventListTypeEnum.ToDo, Integer)
                eventProjectID = nz(DLookup("fldToDoProjectID", "tblToDos", "fldToDoID = @p0", {New SqlClient.SqlParameter("@p0", a.ID)}), 0)
            Case CType(EventListTypeEnum.Schedule, Integer)
                eventProjectID = nz(DLookup("fldScheduleProjectID", "tblSchedule", "fldScheduleID = @p0", {New SqlClient.SqlParameter("@p0", a.ID)}), 0)
            Case CType(EventListTypeEnum.ProjectNote, Integer)
                eventProjectID = nz(DLookup("fldProjectNoteProjectID", "tblProjectNotes", "fldProjectNoteID = @p0", {New SqlClient.SqlParameter("@p0", a.ID)}), 0)
            Case CType(EventListTypeEnum.ProjectStatus, Integer), CType(EventListTypeEnum.CaseStatus, Integer)
                eventProjectID = nz(DLookup("fldProjectID", "tblProjectStatusRelation", "fldProjectStatusID = @p0", {New SqlClient.SqlParameter("@p0", a.ID)}), 0)
            Case CType(EventListTypeEnum.DocumentReview, Integer)
                ' Document reviews reach the project in two steps: first the review's document,
                ' then that document's project. A missing review yields a document ID from nz that
                ' then drives the second lookup.
                Dim did As Integer = nz(DLookup("fldDocumentID", "tblDocumentReviews", "fldDocumentReviewID = @p0", {New SqlClient.SqlParameter("@p0", a.ID)}), 0)
                eventProjectID = nz(DLookup("fldDocumentProjectID", "tblDocuments", "fldDocumentID = @p0", {New SqlClient.SqlParameter("@p0", did)}), 0)
            Case CType(EventListTypeEnum.NewProject, Integer), CType(EventListTypeEnum.Prebill, Integer),
             CType(EventListTypeEnum.Email, Integer),
             CType(EventListTypeEnum.CurrentTimer, Integer), CType(EventListTypeEnum.Signature, Integer),
             CType(EventListTypeEnum.Letter, Integer), CType(EventListTypeEnum.PrebillPayment, Integer),
             CType(EventListTypeEnum.OrganizationOffice, Integer), CType(EventListTypeEnum.OrganizationContact, Integer),
             CType(EventListTypeEnum.Organization, Integer), CType(EventListTypeEnum.InternalCalendar, Integer),
             CType(EventListTypeEnum.DocumentRouting, Integer), CType(EventListTypeEnum.Signature, Integer),
             CType(EventListTypeEnum.ProjectDocument, Integer), CType(EventListTypeEnum.Deposition, Integer),
             CType(EventListTypeEnum.DepositionParticipant, Integer), CType(EventListTypeEnum.DepositionSegment, Integer),
             CType(EventListTypeEnum.CaseInvolvement, Integer),
             CType(EventListTypeEnum.MailLog, Integer), CType(EventListTypeEnum.ProjectChecklist, Integer)
                ' For these types the activity ID itself is returned as the project ID, with no
                ' database lookup.
                eventProjectID = a.ID
            Case Else

        End Select
        Return eventProjectID
    End Function

    ''' <summary>
    ''' Returns the promised date of the activity's project. The date lookup is skipped when
    ''' GetEventProjectID gives 0.
    ''' </summary>
    Public Function GetEventDeliveryDate(ByVal a As Activity) As Date
        Dim deliveryDate As Date = NullDate

        Dim pid = GetEventProjectID(a)
        deliveryDate = If(pid = 0, NullDate, GetProjectPromisedDate(pid))

        Return deliveryDate
    End Function

    ''' <summary>
    ''' Same idea for the project due date, but tested with pid &gt; 0, so a negative ID also yields
    ''' NullDate.
    ''' </summary>
    Public Function GetEventProjectDueDate(ByVal a As Activity) As Date
        Dim dueDate As Date = NullDate
        Dim pid = GetEventProjectID(a)
        If pid > 0 Then dueDate = GetProjectDueDate(pid)
        Return dueDate
    End Function

    ''' <summary>
    ''' Returns NullDate when the lookup returns Nothing or DBNull, otherwise converts the stored
    ''' value.
    ''' </summary>
    Public Function GetProjectPromisedDate(ByVal projectID As Integer) As Date
        Dim dataObject = DLookup("fldPromisedDate", "tblProject", "fldProjectID = @p0", {New SqlClient.SqlParameter("@p0", projectID)})
        If dataObject Is Nothing OrElse IsDBNull(dataObject) Then Return NullDate

        Return Convert.ToDateTime(dataObject)
    End Function

    ''' <summary>
    ''' Repeats the promised-date lookup so callers can tell a stored date apart from the NullDate
    ''' returned by GetProjectPromisedDate.
    ''' </summary>
    Public Function ProjectPromisedDateHasValue(ByVal projectID As Integer) As Boolean
        Dim dataObject = DLookup("fldPromisedDate", "tblProject", "fldProjectID = @p0", {New SqlClient.SqlParameter("@p0", projectID)})

        Return If(dataObject Is Nothing OrElse IsDBNull(dataObject), False, True)
    End Function

    Public Function GetProjectCompletedDate(ByVal projectID As Integer) As Date
        Dim dataObject = DLookup("fldProjectCompleteDate", "tblProject", "fldProjectID = @p0", {New SqlClient.SqlParameter("@p0", projectID)})

        ' Same Nothing/DBNull handling as the promised date: returns NullDate for a project not
        ' yet completed.
        Return If(dataObject Is Nothing OrElse IsDBNull(dataObject), NullDate, Convert.ToDateTime(dataObject))
    End Function

    Public Function ProjectIsCompleted(ByVal projectID As Integer) As Boolean
        Return nz(DLookup("fldProjectCompleted", "tblProject", "fldProjectID = @p0", {New SqlClient.SqlParameter("@p0", projectID)}), False)
    End Function
    ''' <summary>
    ''' Returns when the activity's project was received. Status activities go through their
    ''' assignment to find the project. All other types resolve it through GetEventProjectID, and a
    ''' non-positive project ID leaves NullDate.
    ''' </summary>
    Public Function GetEventProjectReceivedDate(ByVal a As Activity) As Date
        Dim recDate = NullDate

        Dim prid = NullDate
        Dim pid As Integer = 0

        ' CASE_STAT_EVENT is compared directly here, while elsewhere the enum member CaseStatus is
        ' used.
        If a.EventTypeID = CType(EventListTypeEnum.ProjectStatus, Integer) Or a.EventTypeID = CASE_STAT_EVENT Then
            Using pam As New ProjectAssignmentManager(a.ID, ProjectAssignmentManager.IDType.StatusID, True)
                ' When an assignment exists for the status ID, its ProjectID is used. Otherwise
                ' a.ID itself is treated as the project ID.
                If pam.Count > 0 Then
                    prid = GetProjectReceivedDate(pam.First.ProjectID)
                Else
                    ' The SQL falls back from the received date to fldCreatedDate and then
                    ' fldCreatedDateTime. a.EventDate is passed to nz as the last option.
                    prid = nz(DLookup("IsNull(fldProjectReceivedDate, IsNull(fldCreatedDate, fldCreatedDateTime))", "tblProject", "fldProjectID = @p0", {New SqlClient.SqlParameter("@p0", a.ID)}), a.EventDate)
                End If
            End Using
            recDate = prid
        Else
            pid = GetEventProjectID(a)
            If pid > 0 Then prid = GetProjectReceivedDate(pid)
            recDate = prid
        End If

        Return recDate
    End Function

    ''' <summary>
    ''' Picks the date that an activity is due or dated, reading the column that fits its event
    ''' type. a.EventDate is passed to nz after each lookup. Some types use EventDate directly, and
    ''' unlisted types return NullDate.
    ''' </summary>
    Public Function GetEventDueDate(ByVal a As Activity) As Date
        Dim dueDate As Date = NullDate
        ' If any lookup or conversion throws, the exception is swallowed and dueDate keeps
        ' whatever it held, NullDate if no assignment had run yet.
        Try
            Select Case a.EventTypeID
                Case CType(EventListTypeEnum.Call, Integer)
                    dueDate = nz(DLookup("fldCallDate", "tblCalls", "fldCallID = @p0", {New SqlClient.SqlParameter("@p0", a.ID)}), a.EventDate)
                Case CType(EventListTypeEnum.ToDo, Integer)
                    dueDate = nz(DLookup("fldToDoDate", "tblToDos", "fldToDoID = @p0", {New SqlClient.SqlParameter("@p0", a.ID)}), a.EventDate)
                Case CType(EventListTypeEnum.Schedule, Integer)
                    dueDate = nz(DLookup("fldScheduleBegin", "tblSchedule", "fldScheduleID = @p0", {New SqlClient.SqlParameter("@p0", a.ID)}), a.EventDate)
                Case CType(EventListTypeEnum.NewProject, Integer), CType(EventListTypeEnum.Prebill, Integer),
                     CType(EventListTypeEnum.ProjectStatus, Integer), CType(EventListTypeEnum.TransactionTicket, Integer),
                     CType(EventListTypeEnum.DocumentRouting, Integer), CType(EventListTypeEnum.CaseStatus, Integer),
                     CType(EventListTypeEnum.ProjectDocument, Integer), CType(EventListTypeEnum.ProjectChecklist, Integer)
                    ' For these project-level types a.ID is the project ID. The SQL uses the
                    ' created date when no due date is stored.
                    dueDate = nz(DLookup("IsNull(fldProjectDueDate, fldCreatedDate)", "tblProject", "fldProjectID = @p0", {New SqlClient.SqlParameter("@p0", a.ID)}), a.EventDate)
                Case CType(EventListTypeEnum.ProjectNote, Integer)
                    ' Project notes first map to their project through GetEventProjectID, then
                    ' read that project's due date.
                    dueDate = nz(DLookup("IsNull(fldProjectDueDate, fldCreatedDate)", "tblProject", "fldProjectID = @p0", {New SqlClient.SqlParameter("@p0", GetEventProjectID(a))}), a.EventDate)
                Case CType(EventListTypeEnum.Note, Integer), CType(EventListTypeEnum.DropboxFile, Integer)
                    dueDate = nz(DLookup("IsNull(fldNoteDate, fldCreatedDate)", "tblNotes", "fldNoteID = @p0", {New SqlClient.SqlParameter("@p0", a.ID)}), a.EventDate)
                ' These contact and organisation types have no separate due column and use the
                ' activity's own date.
                Case CType(EventListTypeEnum.OtherContactActivity, Integer)
                    dueDate = a.EventDate
                Case CType(EventListTypeEnum.NewOtherContact, Integer)
                    dueDate = a.EventDate
                Case CType(EventListTypeEnum.Organization, Integer)
                    dueDate = a.EventDate
                Case CType(EventListTypeEnum.OrganizationContact, Integer)
                    dueDate = a.EventDate
                Case CType(EventListTypeEnum.ProjectEstimate, Integer)
                    ' EstimateQuarter 1 to 3 read their own columns. Any other value, including 0,
                    ' reads the fourth-quarter column.
                    Select Case a.EstimateQuarter
                        Case 1
                            dueDate = nz(DLookup("fldProjectEstimate1stQuarterDueDate", "tblProject", "fldProjectID = @p0", {New SqlClient.SqlParameter("@p0", a.ID)}), a.EventDate)
                        Case 2
                            dueDate = nz(DLookup("fldProjectEstimate2ndQuarterDueDate", "tblProject", "fldProjectID = @p0", {New SqlClient.SqlParameter("@p0", a.ID)}), a.EventDate)
                        Case 3
                            dueDate = nz(DLookup("fldProjectEstimate3rdQuarterDueDate", "tblProject", "fldProjectID = @p0", {New SqlClient.SqlParameter("@p0", a.ID)}), a.EventDate)
                        Case Else
                            dueDate = nz(DLookup("fldProjectEstimate4thQuarterDueDate", "tblProject", "fldProjectID = @p0", {New SqlClient.SqlParameter("@p0", a.ID)}), a.EventDate)
                    End Select
                Case CType(EventListTypeEnum.DocumentReview, Integer)
                    dueDate = nz(DLookup("fldDate", "tblDocumentReviews", "fldDocumentReviewID = @p0", {New SqlClient.SqlParameter("@p0", a.ID)}), a.EventDate)
                Case Else

            End Select
        Catch ex As Exception

        End Try

        Return dueDate
    End Function

    ''' <summary>
    ''' Delegates to DataStoreRepository. GetProjectDueDateFromDB below reads the same data straight
    ''' from tblProject.
    ''' </summary>
    Public Function GetProjectDueDate(ByVal ProjectID As Integer) As Date
        Return DataStoreRepository.GetProjectDueDate(ProjectID)
    End Function

    ''' <summary>
    ''' Computes a project's effective due date, taking extensions into account. Start from
    ''' fldProjectDueDate, with today's date passed to nz as the alternative. If the first extension
    ''' flag is set, use the second extension date when the second flag is also set, otherwise the
    ''' first extension date. Example: due 1 May, 1st extension set to 15 May, 2nd flag off, gives
    ''' 15 May.
    ''' </summary>
    Public Function GetProjectDueDateFromDB(ByVal ProjectID As Integer) As Date

        Dim dueDate As Date = nz(DLookup("fldProjectDueDate", "tblProject", "fldProjectID = @p0", {New SqlClient.SqlParameter("@p0", ProjectID)}), Date.Now.Date)
        If nz(DLookup("fldProject1stExtention", "tblProject", "fldProjectID = @p0", {New SqlClient.SqlParameter("@p0", ProjectID)}), False) Then
            ' The second extension flag is only consulted when the first is set, so a second
            ' extension without a first is ignored.
            If nz(DLookup("fldProject2ndExtention", "tblProject", "fldProjectID = @p0", {New SqlClient.SqlParameter("@p0", ProjectID)}), False) Then
                ' Passing dueDate to nz keeps the earlier value if the extension date column is
                ' empty.
                dueDate = nz(DLookup("fldProject2ndExtentionDueDate", "tblProject", "fldProjectID = @p0", {New SqlClient.SqlParameter("@p0", ProjectID)}), dueDate)
            Else
                dueDate = nz(DLookup("fldProject1stExtentionDueDate", "tblProject", "fldProjectID = @p0", {New SqlClient.SqlParameter("@p0", ProjectID)}), dueDate)
            End If
        End If
        Return dueDate
    End Function
    ''' <summary>
    ''' Private helper shared by the received-date logic. NullDate is the alternative given to nz
    ''' for an empty column.
    ''' </summary>
    Private Function GetProjectReceivedDate(ByVal ProjectID As Integer) As Date
        Return nz(DLookup("fldProjectReceivedDate", "tblProject", "fldProjectID = @p0", {New SqlClient.SqlParameter("@p0", ProjectID)}), NullDate)
    End Function

    ''' <summary>
    ''' Sums the timecard hours logged by one employee on one project for one project status,
    ''' rounding the total to two decimal places. Timecards with a null status are compared as
    ''' status 0, and null times count as 0. No return type is declared, so the function returns
    ''' Object.
    ''' </summary>
    Public Function GetAssignmentActualHours(ByVal AssignmentID As Integer, ByVal EmployeeID As Integer, ByVal ProjectID As Integer)
        Dim sql = "SELECT SUM(ISNULL(fldTimeCardTotalTime, 0)) FROM tblTimeCard WHERE ISNULL(fldProjectStatusID, 0) = @p0 AND fldTimeCardEmployeeID = @p1 AND fldTimeCardProjectID = @p2"

        ' Math.Round with two digits, e.g. 1.234 + 2.5 = 3.734 becomes 3.73.
        Return Math.Round(nz(ScalarConnection.RunScalar(sql, {New SqlClient.SqlParameter("@p0", AssignmentID), New SqlClient.SqlParameter("@p1", EmployeeID), New SqlClient.SqlParameter("@p2", ProjectID)}), 0), 2)
    End Function
#End Region
#Region "AsyncOperations"
    ''' <summary>
    ''' Each async overload starts the matching CreateActivityListEvent call through
    ''' Task.Factory.Start and returns immediately without waiting. The event may not exist yet when
    ''' the caller continues.
    ''' </summary>
    Public Sub CreateActivityListEventAsync(ByVal c As Calls, Optional PostponeRefresh As Boolean = False)
        Task.Factory.Start(Sub()
                               CreateActivityListEvent(c, PostponeRefresh)
                           End Sub)
    End Sub
    Public Sub CreateActivityListEventAsync(ByVal n As ProjectNotes, Optional PostponeRefresh As Boolean = False)
        Task.Factory.Start(Sub()
                               ' Project notes pass the note's activity-list employee as well.
                               CreateActivityListEvent(n, n.ActivityListEmployeeID, PostponeRefresh)
                           End Sub)
    End Sub
    ''' <summary>
    ''' Like project notes, notes pass their ActivityListEmployeeID to the synchronous overload.
    ''' </summary>
    Public Sub CreateActivityListEventAsync(ByVal n As Note, Optional PostponeRefresh As Boolean = False)
        Task.Factory.Start(Sub()
                               CreateActivityListEvent(n, n.ActivityListEmployeeID, PostponeRefresh)
                           End Sub)
    End Sub
    Public Sub CreateActivityListEventAsync(ByVal td As ToDo, Optional PostponeRefresh As Boolean = False)
        Task.Factory.Start(Sub()
                               CreateActivityListEvent(td, PostponeRefresh)
                           End Sub)
    End Sub

    Public Sub CreateActivityListEventAsync(ByVal d As Document, Optional PostponeRefresh As Boolean = False)
        Task.Factory.Start(Sub()
                               CreateActivityListEvent(d, PostponeRefresh)
                           End Sub)
    End Sub

    Public Sub CreateActivityListEventAsync(ByVal p As Project, Optional PostponeRefresh As Boolean = False)
        Task.Factory.Start(Sub() CreateActivityListEvent(p, PostponeRefresh))
    End Sub
    ''' <summary>
    ''' Lets the caller choose the project event type instead of relying on the default used by the
    ''' single-argument project overload.
    ''' </summary>
    Public Sub CreateActivityListEventAsync(ByVal p As Project, ByVal eventType As Integer, Optional PostponeRefresh As Boolean = False)
        Task.Factory.Start(Sub() CreateActivityListEvent(p, eventType, PostponeRefresh))
    End Sub


#End Region

End Module
