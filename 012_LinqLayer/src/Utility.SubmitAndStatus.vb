' Wraps LINQ to SQL submits in auditing and conflict handling, and drives one shared status
' window. SubmitChanges hands the pending change set and a per-type key map to an Auditor,
' submits, then saves the audit items. Conflicts go through AttemptResolve and
' HandleResolutionFail. When DebugNotes is set, a duplicate-note count taken before the submit is
' compared with one taken after. The status routines create, reuse or close the single window held
' in _StatusText.
Imports System.Data.SqlClient
Imports System.Data.Linq
Imports OTAudit

Partial Public Module Utility
    ''' <summary>
    ''' The one status window for the module, reused while it lives and replaced once disposed or
    ''' cleared.
    ''' </summary>
    Private _StatusText As StatusText
    ''' <summary>
    ''' When True, each SubmitChanges runs the duplicate-note query twice, before and after the
    ''' submit.
    ''' </summary>
    Friend DebugNotes As Boolean
    ''' <summary>
    ''' When True, DisplayStatusText does nothing, so no window is shown and no events are pumped.
    ''' </summary>
    Public DisableUI As Boolean

#Region "Submit"
    Public Sub SubmitChanges(ByRef db As PelriNorDataContext)
        Dim NoteCount As Integer = 0

        ' The baseline is taken before the submit so that notes duplicated by this submit make the
        ' later count larger.
        If DebugNotes Then
            NoteCount = GetDuplicateNoteCount()
        End If

        Try
            ' The change set is read before SubmitChanges runs. The Using block disposes the
            ' auditor even when an exception leaves the block.
            Using auditor As New Auditor("WorkSpace", db.GetChangeSet(), OTMy.EmployeeID, ComputerNameID, ComputerLoginNameID, AddressOf RunSQL)
                ' Maps each audited entity type to a function that casts the object and returns
                ' its integer key. The same map is handed to the auditor both before and after the
                ' submit.
                Dim keyExtractor As New Dictionary(Of Type, Func(Of Object, Integer)) From {
                    {GetType(tblMyCompanyInfo), Function(x) DirectCast(x, tblMyCompanyInfo).fldCompanyID},
                    {GetType(tblMyCompanyInfo2), Function(x) DirectCast(x, tblMyCompanyInfo2).fldCompanyID},
                    {GetType(tblEmployee), Function(x) DirectCast(x, tblEmployee).fldEmployeeID},
                    {GetType(EmployeeInformation), Function(x) DirectCast(x, EmployeeInformation).EmployeeID},
                    {GetType(tblContact), Function(x) DirectCast(x, tblContact).fldContactID},
                    {GetType(ContactInformation), Function(x) DirectCast(x, ContactInformation).ContactID},
                    {GetType(tblAltContact), Function(x) DirectCast(x, tblAltContact).fldAltContactID},
                    {GetType(tblFamilyInfo), Function(x) DirectCast(x, tblFamilyInfo).fldFamilyInfoID},
                    {GetType(tblInvoice), Function(x) DirectCast(x, tblInvoice).fldInvoiceID},
                    {GetType(tblInvoiceLateCharge), Function(x) DirectCast(x, tblInvoiceLateCharge).ID},
                    {GetType(InvoiceLineItem), Function(x) DirectCast(x, InvoiceLineItem).LineItemID},
                    {GetType(ProgressBilling), Function(x) DirectCast(x, ProgressBilling).ProgressBillID},
                    {GetType(tblPayment), Function(x) DirectCast(x, tblPayment).fldPaymentID},
                    {GetType(tblPaymentInvoice), Function(x) DirectCast(x, tblPaymentInvoice).fldPaymentInvoiceID},
                    {GetType(tblTimeCard), Function(x) DirectCast(x, tblTimeCard).fldTimeCardID},
                    {GetType(tblTimeCardExpense), Function(x) DirectCast(x, tblTimeCardExpense).fldTCExpenseID},
                    {GetType(tblTimeCardMileage), Function(x) DirectCast(x, tblTimeCardMileage).fldTCMileageID},
                    {GetType(tblSchedule), Function(x) DirectCast(x, tblSchedule).fldScheduleID},
                    {GetType(tblToDo), Function(x) DirectCast(x, tblToDo).fldToDoID},
                    {GetType(tblCall), Function(x) DirectCast(x, tblCall).fldCallID},
                    {GetType(tblNote), Function(x) DirectCast(x, tblNote).fldNoteID},
                    {GetType(tblDocument), Function(x) DirectCast(x, tblDocument).fldDocumentID},
                    {GetType(tblDocumentReview), Function(x) DirectCast(x, tblDocumentReview).fldDocumentReviewID},
                    {GetType(tblProject), Function(x) DirectCast(x, tblProject).fldProjectID},
                    {GetType(valTblProjectStatuse), Function(x) DirectCast(x, valTblProjectStatuse).fldProjectStatusDescID},
                    {GetType(tblProjectStatus), Function(x) DirectCast(x, tblProjectStatus).fldStatusID},
                    {GetType(tblFormLetter), Function(x) DirectCast(x, tblFormLetter).fldFormLetterID},
                    {GetType(tblAutoReminderIntervals), Function(x) DirectCast(x, tblAutoReminderIntervals).fldAutoReminderID},
                    {GetType(PortConfig), Function(x) DirectCast(x, PortConfig).NetworkConfigID},
                    {GetType(valTblWorkCode), Function(x) DirectCast(x, valTblWorkCode).fldWorkCodeID},
                    {GetType(valtblTaxRegions), Function(x) DirectCast(x, valtblTaxRegions).fldRegionID},
                    {GetType(tblAPXPayment), Function(x) DirectCast(x, tblAPXPayment).ID}
                }
                auditor.beforeSubmit(db, keyExtractor)
                ' ContinueOnConflict makes LINQ to SQL try every change and raise one
                ' ChangeConflictException afterward, with all conflicts listed in
                ' db.ChangeConflicts.
                db.SubmitChanges(ConflictMode.ContinueOnConflict)
                auditor.afterSubmit(db, keyExtractor)
                auditor.SaveAuditItems()
            End Using
        Catch exc As SqlException
            ' The error is reported and then rethrown, so callers still see the failure and no
            ' audit items are saved.
            HandleExceptionXML(exc)
            Throw
        Catch exp As ChangeConflictException
            ' The conflicts are resolved and the exception is then passed on; the throw skips
            ' afterSubmit and SaveAuditItems, so no audit items are saved for a submit that hit
            ' conflicts.
            For Each occ In db.ChangeConflicts
                ' AttemptResolve reports its own failures instead of throwing them, so one failed
                ' conflict does not stop the loop.
                AttemptResolve(occ)
            Next
            Throw
        End Try

        ' This check runs only when the submit succeeded, because both catch blocks rethrow. For
        ' example, if the count goes from 4 to 6, the current stack is logged.
        If DebugNotes AndAlso NoteCount < GetDuplicateNoteCount() Then
            WriteCurrentStackToLogFile()
        End If
    End Sub

    Private Sub AttemptResolve(ByVal occ As ObjectChangeConflict)
        Try
            occ.Resolve()
        Catch exc1 As SqlException

            ' After a SqlException, the code waits 100 ms and retries once. The retry is skipped
            ' if the first attempt still left the conflict marked resolved.
            Threading.Thread.Sleep(100)
            Try
                If Not occ.IsResolved Then
                    occ.Resolve()
                End If
            Catch exc2 As Exception
                HandleResolutionFail(occ, exc2)
            End Try
        Catch exp As Exception
            HandleResolutionFail(occ, exp)
        End Try
    End Sub

    Private Sub HandleResolutionFail(ByVal occ As ObjectChangeConflict, ByVal ex As Exception)
        ' The failure is wrapped together with its conflict and reported, not thrown, so the
        ' caller carries on.
        HandleExceptionXML(New ObjectResolutionFailedException(ex, occ))
    End Sub

    Private Function GetDuplicateNoteCount()
        Dim Count As Integer = 0
        ' Returns one row for each memo text that occurs more than once, holding that text's
        ' count.
        Dim sql = "SELECT COUNT(fldNoteMemo) FROM tblNotes WHERE fldNoteMemo > '' GROUP BY fldNoteMemo HAVING COUNT(fldNoteMemo) > 1"
        Try
            Dim dt = ScalarConnection.DTable(sql)

            For Each dr As DataRow In dt.Rows
                ' The counts are summed. For example, one memo stored 3 times and another stored 2
                ' times give 5.
                Count += DirectCast(dr(0), Integer)
            Next
        Catch ex As Exception
            ' On error, the count gathered so far is returned after the error is reported.
            HandleExceptionXML(ex)
        End Try
        Return Count
    End Function

#End Region


    Public Sub DisplayStatusText(ByVal status As String, Optional ByVal Title As String = "PelriNor")
        If Not DisableUI Then
            If _StatusText Is Nothing Then
                _StatusText = New StatusText(status, Title)
            Else
                If _StatusText.IsDisposed Then
                    _StatusText = New StatusText(status, Title)
                Else
                    ' The existing window is updated through Invoke, so ShowStatus runs on the
                    ' thread that owns the window.
                    _StatusText.Invoke(New ShowStatusDelegate(AddressOf _StatusText.ShowStatus), New String() {status, Title})
                End If
            End If
            ' Pumps pending messages so the window can paint while the caller keeps the UI thread
            ' busy.
            Application.DoEvents()
        End If
    End Sub

    Public Sub CloseStatusText()
        If _StatusText IsNot Nothing Then
            If Not _StatusText.IsDisposed Then
                _StatusText.Close()
                _StatusText.Dispose()
            End If
            ' Clearing the field makes the next DisplayStatusText build a new window.
            _StatusText = Nothing
        End If
    End Sub

    Private Sub DoDisplayStatusText(ByVal title As String, ByVal note As String)
        ' Swaps the order back, because DisplayStatusText takes the status first and the title
        ' second.
        DisplayStatusText(note, title)
    End Sub

    Public Sub DisplayStatusText2(ByVal Title As String, ByVal Note As String)
        Dim stb = New StatusTextDelegate(AddressOf DoDisplayStatusText)

        ' DynamicInvoke runs the delegate synchronously on the calling thread, with the Title and
        ' Note arguments given in order.
        stb.DynamicInvoke(New Object() {Title, Note})
    End Sub

End Module
