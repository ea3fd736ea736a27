Partial Public Class Activity
    ''' <summary>
    ''' Kinds of activity-list entry (tblCurrentEvents.fldEventTypeID). The numbers are the ones the
    ''' entry writers use: 1 call, 2 to-do, 3 appointment, 4 project, 5 assignment, 7 note,
    ''' 15 unprocessed project (EXEMPT_ORG), 17 document review, 18 project note.
    ''' </summary>
    Public Enum EventTypes
        [Call] = 1
        ToDo = 2
        Appointment = 3
        ScheduledEvent = 3
        Project = 4
        Assignment = 5
        Document = 6
        Note = 7
        Review = 8
        Email = 9
        Deadline = 10
        ProjectCreated = 13
        Budget = 14
        ExpenseWatch = 15
        BudgetExpense = 16
        ProjectMGMT = 19
        ActivityDocumentReview = 17
        ActivityProjectNote = 18
        ActivityDocumentReviewImportant = 20
        ActivityProjectAssigned = 21
        ActivityProjectComplete = 22
        ActivityProjectImportant = 23
        ActivityProjectNotComplete = 24
        ActivityProjectRead = 25
        ActivityProjectSetDelivery = 26
        ActivityProjectUnread = 27
        ActivityAssignmentEdited = 28
        ActivityAssignmentProof = 29
        AlertAppointment = 30
        AlertBilling = 31
        AlertComplete = 32
        AlertContactChange = 33
        AlertContactInfo = 34
        AlertCredits = 35
        AlertDeadline = 36
        AlertJournal = 37
        AlertReview = 38
        AlertToDo = 39
        CalledToldMessage = 40
        RunningNote = 41
    End Enum
    ''' <summary>
    ''' When the entry was made (tblCurrentEvents.fldCreatedDate, stamped by New()); the dashboard lists
    ''' the appointments made on the selected day by it.
    ''' </summary>
    Public ReadOnly Property CreationDate As Date
        Get
            Return Utility.nz(ActivityTable.fldCreatedDate, Utility.NullDate)
        End Get
    End Property
End Class
