''' <summary>
''' Update steps RunCustomQueries names whose code is not in this source tree. Each one reports
''' that it cannot run; RunUpdateQueries logs the message in the update log and goes on with the
''' next step. They fix data of databases older than the schema this build installs.
''' </summary>
Partial Public Class DatabaseUpdate
    Implements IDisposable

    Private Sub StepNotAvailable(stepName As String)
        Throw New NotSupportedException(String.Format("The update step {{{0}}} is not part of this build.", stepName))
    End Sub

    ''' <summary>
    ''' Sets each payment-invoice link's date again from its payment and invoice.
    ''' </summary>
    Private Sub FixPIDates()
        UpdatePIDate()
    End Sub

    Private Sub AddUnprocessedProjectEvents()
        StepNotAvailable("AddUnprocessedProjectEvents")
    End Sub

    Private Sub CheckApportioning()
        StepNotAvailable("CheckApportioning")
    End Sub

    Private Sub CleanTimeCardProjectID()
        StepNotAvailable("CleanTimeCardProjectID")
    End Sub

    Private Sub FindPreviousProjectID()
        StepNotAvailable("FindPreviousProjectID")
    End Sub

    Private Sub FixAllowProjNoteToTC()
        StepNotAvailable("FixAllowProjNoteToTC")
    End Sub

    Private Sub FixCallActivityList()
        StepNotAvailable("FixCallActivityList")
    End Sub

    Private Sub FixCrossLinkedTimeCardProjects()
        StepNotAvailable("FixCrossLinkedTimeCardProjects")
    End Sub

    Private Sub FixInvoiceStatuses()
        StepNotAvailable("FixInvoiceStatuses")
    End Sub

    Private Sub FixNullCurrentStatus()
        StepNotAvailable("FixNullCurrentStatus")
    End Sub

    Private Sub FixNullTotalTime()
        StepNotAvailable("FixNullTotalTime")
    End Sub

    Private Sub FixProjectCurrentStatus()
        StepNotAvailable("FixProjectCurrentStatus")
    End Sub

    Private Sub FixProjectDescriptionNullDates()
        StepNotAvailable("FixProjectDescriptionNullDates")
    End Sub

    Private Sub FixProjectExtensions()
        StepNotAvailable("FixProjectExtensions")
    End Sub

    Private Sub FixProjectNoteActName()
        StepNotAvailable("FixProjectNoteActName")
    End Sub

    Private Sub FixProjectNoteRollover()
        StepNotAvailable("FixProjectNoteRollover")
    End Sub

    Private Sub FixProjectPriorityField()
        StepNotAvailable("FixProjectPriorityField")
    End Sub

    Private Sub FixQuickBooksCreditMemos()
        StepNotAvailable("FixQuickBooksCreditMemos")
    End Sub

    Private Sub FixStaffRights()
        StepNotAvailable("FixStaffRights")
    End Sub

    Private Sub FixToDoAndCallPopupDates()
        StepNotAvailable("FixToDoAndCallPopupDates")
    End Sub

    Private Sub FixToDoReminderDateTimes()
        StepNotAvailable("FixToDoReminderDateTimes")
    End Sub

    Private Sub FixZeroDollarBudgetItems()
        StepNotAvailable("FixZeroDollarBudgetItems")
    End Sub

    Private Sub FixZerodTimeCardStaff()
        StepNotAvailable("FixZerodTimeCardStaff")
    End Sub

    Private Sub PopulateNewInvoiceSettings()
        StepNotAvailable("PopulateNewInvoiceSettings")
    End Sub

    Private Sub PopulateTCOverrideDate()
        StepNotAvailable("PopulateTCOverrideDate")
    End Sub

    Private Sub PushTimeCardExpenseMileageValues()
        StepNotAvailable("PushTimeCardExpenseMileageValues")
    End Sub

    Private Sub SetLateFeeSettings()
        StepNotAvailable("SetLateFeeSettings")
    End Sub

    Private Sub UpdateActivityListForCalls()
        StepNotAvailable("UpdateActivityListForCalls")
    End Sub

    Private Sub UpdateEntityType()
        StepNotAvailable("UpdateEntityType")
    End Sub

    Private Sub UpdateEventReminders()
        StepNotAvailable("UpdateEventReminders")
    End Sub

    Private Sub UpdateInvoiceStatusForEmptyStatuses()
        StepNotAvailable("UpdateInvoiceStatusForEmptyStatuses")
    End Sub

    Private Sub UpdateMissingProjectDescriptions()
        StepNotAvailable("UpdateMissingProjectDescriptions")
    End Sub

    Private Sub UpdateProjectPromptIfWIPExists()
        StepNotAvailable("UpdateProjectPromptIfWIPExists")
    End Sub

    Private Sub UpdateProjectRollover()
        StepNotAvailable("UpdateProjectRollover")
    End Sub

    Private Sub UpdateRTFGroupHeaderNames()
        StepNotAvailable("UpdateRTFGroupHeaderNames")
    End Sub

    Private Sub UpdateReminderDates()
        StepNotAvailable("UpdateReminderDates")
    End Sub

    Private Sub UpdateSalesTaxDescription()
        StepNotAvailable("UpdateSalesTaxDescription")
    End Sub

    Private Sub UpdateStatusDates()
        StepNotAvailable("UpdateStatusDates")
    End Sub

    Private Sub UpdateToDoDates()
        StepNotAvailable("UpdateToDoDates")
    End Sub

    Private Sub VerifyInvoiceStatusAccuracy()
        StepNotAvailable("VerifyInvoiceStatusAccuracy")
    End Sub

End Class
