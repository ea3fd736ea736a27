' Keeps email log rows from tblEmailLogs in a refreshable list and builds the email templates that
' feed those logs. EmailLogManager loads rows through a stored query (client) against the data
' context db, and saves or deletes them through that same context. Each generator class hands its
' replacer functions to BaseTemplateGenerator in its constructor. Its GenerateTemplate then calls
' ProcessTemplate with one fixed template type. SharedScheduleFunctions supplies the appointment
' placeholder replacer and FindAppointmentEmail, which both read "schedule_id" from TemplateData.
' Most generators therefore call ResolveIDType before using them.
Imports System.Data.SqlClient
Imports LinqLayer.OTMy
Imports PortalService.ServiceModel

''' <summary>
''' Every constructor loads at once. An Integer argument selects the schedule filter, and any other
''' argument type selects the email log ID overload, so an email log ID passed as a plain Integer is
''' treated as a ScheduleID.
''' </summary>
Public Class EmailLogManager
    Inherits IRefreshableList(Of EmailLog)

#Region "Constructor Functions"
    Public Sub New()
        Me.Load()
    End Sub

    Public Sub New(ScheduleID As Integer)
        Load(ScheduleID)
    End Sub

    Public Sub New(emailLogId As Object)
        Me.Load(emailLogId)
    End Sub
#End Region

#Region "Record Retrieval Functions"
    ''' <summary>
    ''' Loads every row with no filter.
    ''' </summary>
    Public Overloads Sub Load()
        ' client is kept so the same query can run again. The first run uses the context
        ' as-is, and later runs refresh it first.
        client = Function()
                           If Not InitialLoad Then RefreshDataContext()
                           InitialLoad = False
                           ' Each row is wrapped in an EmailLog, and ToList runs the query now
                           ' rather than when the list is later enumerated.
                           Return (From x In db.tblEmailLogs Select New EmailLog(x)).ToList()
                       End Function
        ' Clear runs before AddRange, so a reload replaces the list contents instead of appending
        ' to them.
        Clear()
        AddRange(client.Invoke())
    End Sub
    Public Overloads Sub Load(ScheduleID As Integer)
        client = Function()
                           If Not InitialLoad Then RefreshDataContext()
                           InitialLoad = False
                           ' ScheduleID is captured by the lambda, so each later call of client
                           ' repeats the same schedule filter.
                           Return (From x In db.tblEmailLogs Where x.fldScheduleID = ScheduleID Select New EmailLog(x)).ToList()
                       End Function
        Clear()
        AddRange(client.Invoke())
    End Sub
    Public Overloads Sub Load(emailLogID As Object)
        client = Function()
                           If Not InitialLoad Then RefreshDataContext()
                           InitialLoad = False
                           ' The argument goes through CStr and then Integer.Parse, so it must be
                           ' an Integer or text holding a whole number; anything else fails when
                           ' the query runs.
                           Return (From x In db.tblEmailLogs Where x.fldEmailLogID = Integer.Parse(CStr(emailLogID)) Select New EmailLog(x)).ToList()
                       End Function
        Clear()
        AddRange(client.Invoke())
    End Sub

    ''' <summary>
    ''' Builds one recipient string from template.EmailTo, e.g. {"a@x", "b@x"} becomes "a@x, b@x, "
    ''' and is then trimmed to "a@x, b@x".
    ''' </summary>
    Public Sub AddRecord(apptID As Integer, template As ITemplate)
        Dim sEmailTo As String = ""
        For Each personToSendTo In template.EmailTo
            sEmailTo &= personToSendTo & ", "
        Next
        ' Drops the trailing ", ". With an empty EmailTo the string is "", Length - 2 is -2 and
        ' Substring throws, so at least one recipient is required.
        sEmailTo = sEmailTo.Substring(0, sEmailTo.Length - 2)
        ' The sender is read from OTMy.EmployeeID, and the stored body is the template's HTML.
        Dim newLog As New LinqLayer.EmailLog With
            {
                 .fldDateSent = Date.Now,
                 .fldAutoReminderNum = 0,
                 .fldScheduleID = apptID,
                 .fldSentByEmployeeID = OTMy.EmployeeID,
                 .fldEmailTo = sEmailTo,
                 .fldEmailFrom = template.EmailFrom,
                 .fldEmailData = template.HTMLBody
            }
        ' Goes through Save(itm), which writes only when the item reports HasChanged and inserts
        ' when Identity is 0. The new record is not added to this list.
        Save(newLog)
    End Sub

#End Region

    'Ad a new list record
    Public Overrides Function AddNew() As EmailLog
        ' The item exists only in memory until a later Save, where its zero Identity turns it into
        ' an insert.
        Dim obj As New EmailLog
        Me.Add(obj)
        Return obj
    End Function

    'Mark a list record for deletion but raise the delete event before the actual delete occur so we have a chance to act upon the record data at RaiseDeleted
    Public Overrides Sub Delete(itm As EmailLog)
        ' Only an item with a database identity whose ManagerGuid matches this manager is deleted
        ' from the database; any other item is only removed from the list.
        If itm.Identity <> 0 AndAlso itm.ManagerGuid = Me.Guid Then
            RaiseDeleted(itm)
            Try
                ' If marking the wrapped entity fails, the row is fetched again by ID through db
                ' and that copy is marked instead. If no row is found, SubmitChanges still runs
                ' with nothing pending for this item.
                db.tblEmailLogs.DeleteOnSubmit(itm._EmailLog)
            Catch ex As Exception
                Dim dataRecord As LinqLayer.tblEmailLog = (From x In db.tblEmailLogs Where x.fldEmailLogID = itm.Identity).FirstOrDefault()
                If dataRecord IsNot Nothing Then
                    db.tblEmailLogs.DeleteOnSubmit(dataRecord)
                End If
            End Try
            Utility.SubmitChanges(db)
        End If
        ' Runs in every case, so the item leaves the list even when nothing was deleted in the
        ' database.
        Remove(itm)
    End Sub

    'Save all modified list records.
    Public Overrides Sub Save()
        ' Visits each item; unchanged ones return at once inside Save(itm).
        For Each itm In Me
            Save(itm)
        Next
    End Sub
    'Save/Add a single list record
    Public Overrides Sub Save(itm As EmailLog)
        ' An unchanged item causes no database work and raises no event.
        If Not itm.HasChanged Then Exit Sub
        ' An Identity of 0 marks an item that has never been stored.
        Dim IsNew As Boolean = (itm.Identity = 0)
        If IsNew Then
            ' Only new items are queued explicitly. Edits to existing items reach the database
            ' through the following SubmitChanges.
            db.tblEmailLogs.InsertOnSubmit(itm._EmailLog)
        End If
        Try
            Utility.SubmitChanges(db)
        Catch ex As Exception
            ' A failed insert is not retried and the exception is passed on.
            If IsNew Then Throw ex
            ' For a failed update, the row is reloaded by identity, set as the item's DataSource
            ' and submitted again. If the row no longer exists, the original exception is
            ' rethrown, and a second failure also propagates.
            Dim dataRecord As tblEmailLog = (From x In db.tblEmailLogs Where x.fldEmailLogID = itm.Identity).FirstOrDefault()
            If dataRecord Is Nothing Then Throw ex
            itm.DataSource = dataRecord
            Utility.SubmitChanges(db)
        End Try
        ' HasChanged is cleared only after a successful submit, so an item whose save threw stays
        ' marked as changed.
        itm.HasChanged = False
        ' New rows raise Added, and updated rows raise Modified.
        If IsNew Then
            RaiseAdded(itm)
        Else
            RaiseModified(itm)
        End If
    End Sub
End Class

''' <summary>
''' Uses only the retainer pay-now replacer.
''' </summary>
Public Class BillingApxEmailRetainerGenerator
    Inherits BaseTemplateGenerator
    Public Sub New()
        MyBase.New(
            ReplaceRetainerPayNowInfo()
            )
    End Sub
    Public Overrides Function GenerateTemplate(ID As Integer, ID_Type As String, TemplateData As TemplateData) As ITemplate
        TemplateData.ResolveIDType(ID, ID_Type)
        Return ProcessTemplate(TemplateTypes.BillingAPXEmailRetainer, TemplateData)
    End Function

End Class

''' <summary>
''' Uses only the invoice pay-now replacer.
''' </summary>
Public Class BillingApxInvoiceTemplateGenerator
    Inherits BaseTemplateGenerator
    Public Sub New()
        MyBase.New(
            ReplaceInvoicePayNowInfo()
            )
    End Sub
    Public Overrides Function GenerateTemplate(ID As Integer, ID_Type As String, TemplateData As TemplateData) As ITemplate
        TemplateData.ResolveIDType(ID, ID_Type)
        Return ProcessTemplate(TemplateTypes.BillingAPXEmailInvoice, TemplateData)
    End Function

End Class

''' <summary>
''' Uses only the payment replacer.
''' </summary>
Public Class BillingPaymentTemplateGenerator
    Inherits BaseTemplateGenerator
    Public Sub New()
        MyBase.New(
            ReplacePaymentInfo()
            )
    End Sub
    Public Overrides Function GenerateTemplate(ID As Integer, ID_Type As String, TemplateData As TemplateData) As ITemplate
        TemplateData.ResolveIDType(ID, ID_Type)
        Return ProcessTemplate(TemplateTypes.BillingEmailPayment, TemplateData)
    End Function
End Class

''' <summary>
''' Passes no replacers, and GenerateTemplate skips ResolveIDType, so ID and ID_Type are ignored and
''' TemplateData is processed as given.
''' </summary>
Public Class ReportAutomationTemplateGenerator
    Inherits BaseTemplateGenerator
    Public Sub New()
        MyBase.New() 'requires no replacer functions
    End Sub

    Public Overrides Function GenerateTemplate(ID As Integer, ID_Type As String, TemplateData As TemplateData) As ITemplate
        Return ProcessTemplate(TemplateTypes.ReportAutomation, TemplateData)
    End Function

End Class

''' <summary>
''' Combines the base portal replacer with the schedule replacer, which receives both the HTML and
''' plain tab/newline pairs.
''' </summary>
Public Class ScheduleAutoReminder3TemplateGenerator
    Inherits BaseTemplateGenerator
    Public Sub New()
        MyBase.New(
            ReplaceBasePortalInfo(),
            SharedScheduleFunctions.ReplaceScheduleDetails(HtmlTab, PlainTab, HtmlNewLine, PlainNewLine)
            )
    End Sub

    Public Overrides Function GenerateTemplate(ID As Integer, ID_Type As String, TemplateData As TemplateData) As ITemplate
        TemplateData.ResolveIDType(ID, ID_Type)
        ' FindAppointmentEmail reads "schedule_id", so it runs after ResolveIDType. It may
        ' overwrite "email_to" before ProcessTemplate runs.
        FindAppointmentEmail(TemplateData)
        Return ProcessTemplate(TemplateTypes.ScheduleAutoEmailReminder3, TemplateData)
    End Function
End Class

''' <summary>
''' Same steps as the Reminder3 generator, except for the template type.
''' </summary>
Public Class ScheduleAutoReminder2TemplateGenerator
    Inherits BaseTemplateGenerator
    Public Sub New()
        MyBase.New(
            ReplaceBasePortalInfo(),
            SharedScheduleFunctions.ReplaceScheduleDetails(HtmlTab, PlainTab, HtmlNewLine, PlainNewLine)
            )
    End Sub

    Public Overrides Function GenerateTemplate(ID As Integer, ID_Type As String, TemplateData As TemplateData) As ITemplate
        TemplateData.ResolveIDType(ID, ID_Type)
        FindAppointmentEmail(TemplateData)
        Return ProcessTemplate(TemplateTypes.ScheduleAutoEmailReminder2, TemplateData)
    End Function
End Class

''' <summary>
''' Same steps as the Reminder3 generator, except for the template type.
''' </summary>
Public Class ScheduleAutoReminder1TemplateGenerator
    Inherits BaseTemplateGenerator
    Public Sub New()
        MyBase.New(
            ReplaceBasePortalInfo(),
            SharedScheduleFunctions.ReplaceScheduleDetails(HtmlTab, PlainTab, HtmlNewLine, PlainNewLine)
            )
    End Sub

    Public Overrides Function GenerateTemplate(ID As Integer, ID_Type As String, TemplateData As TemplateData) As ITemplate
        TemplateData.ResolveIDType(ID, ID_Type)
        FindAppointmentEmail(TemplateData)
        Return ProcessTemplate(TemplateTypes.ScheduleAutoEmailReminder1, TemplateData)
    End Function
End Class

Friend Module SharedScheduleFunctions

    ''' <summary>
    ''' Returns a closure that captures both tab/newline pairs, so each call picks HTML or plain
    ''' spacing through forHTML.
    ''' </summary>
    Public Function ReplaceScheduleDetails(htmlTab As String, plainTab As String, htmlNewLine As String, plainNewLine As String) As System.Func(Of String, TemplateData, Boolean, String)
        Return Function(s As String, templateData As TemplateData, forHTML As Boolean) As String
                   ' A missing key is reported when the replacer runs, not when the generator is
                   ' constructed.
                   If Not templateData.ContainsKey("schedule_id") Then
                       Throw New System.MissingFieldException(
                           "The schedule_id key needs to be set to use ReplaceScheduleDetails()"
                           )
                   End If

                   Dim ScheduleID As Integer = CInt(templateData("schedule_id"))

                   ' Every Replace argument is evaluated whether or not its placeholder appears in
                   ' s. One call therefore makes at least 16 ScheduleLookup queries: ten here,
                   ' including two for duration, and six inside GetAppointmentDetails.
                   s = s.Replace(EmailTemplateManager.APPOINTMENTSHORTDATE, GetAppointmentShortDate(ScheduleID))
                   s = s.Replace(EmailTemplateManager.APPOINTMENTLONGDATE, GetAppointmentLongDate(ScheduleID))
                   s = s.Replace(EmailTemplateManager.APPOINTMENTBEGINTIME, GetAppointmentBeginTime(ScheduleID))
                   s = s.Replace(EmailTemplateManager.APPOINTMENTENDTIME, GetAppointmentEndTime(ScheduleID))
                   s = s.Replace(EmailTemplateManager.APPOINTMENTDURATION, GetAppointmentDuration(ScheduleID))
                   s = s.Replace(EmailTemplateManager.APPOINTMENTWITH, GetAppointmentWith(ScheduleID))
                   s = s.Replace(EmailTemplateManager.APPOINTMENTSUBJECT, GetAppointmentSubject(ScheduleID))
                   s = s.Replace(EmailTemplateManager.APPOINTMENTNOTES, GetAppointmentNotes(ScheduleID))
                   s = s.Replace(EmailTemplateManager.APPOINTMENTRESULTS, GetAppointmentResults(ScheduleID))
                   ' forHTML picks htmlTab/htmlNewLine or plainTab/plainNewLine for the details
                   ' block.
                   s = s.Replace(EmailTemplateManager.APPOINTMENTDETAILSKEY, GetAppointmentDetails(ScheduleID, If(forHTML, htmlTab, plainTab), If(forHTML, htmlNewLine, plainNewLine)))

                   Return s
               End Function
    End Function

    ''' <summary>
    ''' Modifies only the dictionary's "email_to" entry, and assumes a "schedule_id" key is present.
    ''' </summary>
    Public Sub FindAppointmentEmail(ByRef TemplateData As TemplateData)
        'Need to find an email for ANY ALT CONTACT.
        Dim scheduleID As Integer = CInt(TemplateData("schedule_id"))
        ' The lambda is invoked immediately, so Return can leave the nested loops early while the
        ' Using blocks still dispose both managers.
        Dim ContactEmail As String = New Func(Of String)(
            Function() As String
                Using SchMngr As New ScheduleManager(scheduleID, ScheduleManager.ID_Type.ScheduleID)
                    ' Uses the schedule loaded as item 0 for scheduleID.
                    Dim Sched As Schedule = SchMngr(0)
                    Using ContactMngr As New ContactManager(Sched.ContactID, ContactManager.ID_Type.ContactID, -1)

                        'Lookup name on schedule in alt contacts and in dependants, and return the 
                        'first email address matching that name
                        For Each Alt In ContactMngr(0).AltContacts
                            ' Alt contacts are checked before dependants. A matching name with an
                            ' empty address is skipped, and the search continues.
                            If Alt.FullName = Sched.ContactName Then
                                If Alt.EmailAddress <> "" Then
                                    Return Utility.GetEmail(Alt.EmailAddress) 'Clean up
                                End If
                            End If
                        Next
                        'Also look in dependants
                        For Each Dep In ContactMngr(0).Dependants
                            If Dep.FullName = Sched.ContactName Then
                                If Dep.Email <> "" Then
                                    Return Utility.GetEmail(Dep.Email) 'Clean up
                                End If
                            End If
                        Next
                        ' If no name matched, the main contact's address is returned without going
                        ' through GetEmail.
                        Return ContactMngr(0).EmailAddress
                    End Using
                End Using
            End Function).Invoke()
        ' A blank result leaves "email_to" untouched, whether it already held a value or was
        ' absent.
        If Not String.IsNullOrWhiteSpace(ContactEmail) Then
            If TemplateData.ContainsKey("email_to") Then
                TemplateData("email_to") = ContactEmail
            Else
                TemplateData.Add("email_to", ContactEmail)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Produces five labelled lines, e.g. "Name:" &amp; tab &amp; name &amp; newLine. A ScheduleID
    ''' of 0 or below returns "".
    ''' </summary>
    Private Function GetAppointmentDetails(ScheduleID As Integer, tab As String, newLine As String) As String
        Dim str As String = ""
        If ScheduleID > 0 Then
            str = "Name:" & tab & GetAppointmentContactName(ScheduleID) & newLine
            str &= "Date:" & tab & GetAppointmentLongDate(ScheduleID) & newLine
            str &= "Time:" & tab & GetAppointmentBeginTime(ScheduleID) & " - " & GetAppointmentEndTime(ScheduleID) & newLine
            str &= "With:" & tab & GetAppointmentWith(ScheduleID) & newLine
            str &= "Subject:" & tab & GetAppointmentSubject(ScheduleID) & newLine
        End If
        Return str
    End Function

    Private Function GetAppointmentContactName(scheduleID As Integer) As String
        ' The schedule's contact ID is resolved to a display name through Utility.GetCompanyName.
        Return Utility.GetCompanyName(ScheduleLookup(Of Integer)(scheduleID, "fldScheduleContactID"))
    End Function
    Private Function GetAppointmentShortDate(scheduleID As Integer) As String
        Return ScheduleLookup(Of DateTime)(scheduleID, "fldScheduleDate").ToShortDateString()
    End Function
    Private Function GetAppointmentLongDate(scheduleID As Integer) As String
        ' Date formats follow the current culture.
        Return ScheduleLookup(Of DateTime)(scheduleID, "fldScheduleDate").ToLongDateString()
    End Function
    Private Function GetAppointmentBeginTime(scheduleID As Integer) As String
        Return ScheduleLookup(Of DateTime)(scheduleID, "fldScheduleBeginTime").ToString("t") '("t") short time, ("T") long time
    End Function
    Private Function GetAppointmentEndTime(scheduleID As Integer) As String
        Return ScheduleLookup(Of DateTime)(scheduleID, "fldScheduleEndTime").ToString("t")
    End Function
    ''' <summary>
    ''' Builds text such as 2 h 0 m → "2 Hrs" and 1 h 30 m → "1 Hr30 Mins", and returns "" when both
    ''' parts are 0.
    ''' </summary>
    Private Function GetAppointmentDuration(scheduleID As Integer) As String
        Dim hours As Integer = ScheduleLookup(Of Integer)(scheduleID, "fldScheduleDurationHr")
        Dim mins As Integer = ScheduleLookup(Of Integer)(scheduleID, "fldScheduleDurationMin")
        Dim str As String = ""
        If hours > 0 Then
            str &= If(hours > 1, hours & " Hrs", hours & " Hr")
        End If
        If mins > 0 Then
            str &= If(mins > 1, mins & " Mins", mins & " Min")
        End If
        Return str
    End Function
    Private Function GetAppointmentWith(scheduleID As Integer) As String
        ' The schedule's employee ID is resolved through Utility.GetStaffFullName.
        Return Utility.GetStaffFullName(ScheduleLookup(Of Integer)(scheduleID, "fldScheduleEmployeeID"))
    End Function
    Private Function GetAppointmentSubject(scheduleID As Integer) As String
        Return ScheduleLookup(Of String)(scheduleID, "fldDisplayAs")
    End Function
    Private Function GetAppointmentNotes(scheduleID As Integer) As String
        Return ScheduleLookup(Of String)(scheduleID, "fldScheduleNotes")
    End Function
    Private Function GetAppointmentResults(scheduleID As Integer) As String
        Return ScheduleLookup(Of String)(scheduleID, "fldScheduleResults")
    End Function
    Private Function ScheduleLookup(Of T)(scheduleID As Integer, field As String) As T
        ' result starts as the default of T (0, Nothing or DateTime.MinValue) and is returned when
        ' value is Nothing.
        Dim result As T
        Try
            ' The schedule ID is sent as parameter @p0, and nz swaps a null value for the default.
            ' DirectCast needs the stored value to be exactly type T, otherwise it throws
            ' InvalidCastException.
            Dim value As Object = Utility.nz(Utility.DLookup(field, "tblSchedule", "fldScheduleID = @p0", New SqlParameter("@p0", scheduleID)), result)
            If value IsNot Nothing Then result = DirectCast(value, T)
        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function

End Module

''' <summary>
''' Follows the same steps as the reminder generators; ReplaceScheduleDetails resolves through the
''' module without qualification.
''' </summary>
Public Class PortalScheduleAppointmentCanceledTemplateGenerator
    Inherits BaseTemplateGenerator

    Public Sub New()
        MyBase.New(
            ReplaceBasePortalInfo(),
            ReplaceScheduleDetails(HtmlTab, PlainTab, HtmlNewLine, PlainNewLine)
            )
    End Sub

    Public Overrides Function GenerateTemplate(ID As Integer, ID_Type As String, TemplateData As TemplateData) As ITemplate
        TemplateData.ResolveIDType(ID, ID_Type)
        FindAppointmentEmail(TemplateData)
        Return ProcessTemplate(TemplateTypes.PortalScheduleAppointmentCanceled, TemplateData)
    End Function
End Class

''' <summary>
''' Same steps as the canceled generator, except for the template type.
''' </summary>
Public Class PortalScheduleAppointmentChangedTemplateGenerator
    Inherits BaseTemplateGenerator

    Public Sub New()
        MyBase.New(
            ReplaceBasePortalInfo(),
            ReplaceScheduleDetails(HtmlTab, PlainTab, HtmlNewLine, PlainNewLine)
            )
    End Sub

    Public Overrides Function GenerateTemplate(ID As Integer, ID_Type As String, TemplateData As TemplateData) As ITemplate
        TemplateData.ResolveIDType(ID, ID_Type)
        FindAppointmentEmail(TemplateData)
        Return ProcessTemplate(TemplateTypes.PortalScheduleAppointmentChanged, TemplateData)
    End Function
End Class

''' <summary>
''' Same steps as the canceled generator, except for the template type.
''' </summary>
Public Class PortalScheduleAppointmentConfirmedTemplateGenerator
    Inherits BaseTemplateGenerator

    Public Sub New()
        MyBase.New(
            ReplaceBasePortalInfo(),
            ReplaceScheduleDetails(HtmlTab, PlainTab, HtmlNewLine, PlainNewLine)
            )
    End Sub

    Public Overrides Function GenerateTemplate(ID As Integer, ID_Type As String, TemplateData As TemplateData) As ITemplate
        TemplateData.ResolveIDType(ID, ID_Type)
        FindAppointmentEmail(TemplateData)
        Return ProcessTemplate(TemplateTypes.PortalScheduleAppointmentConfirmed, TemplateData)
    End Function
End Class

''' <summary>
''' Same steps as the canceled generator, except for the template type.
''' </summary>
Public Class PortalScheduleAppointmentCreatedTemplateGenerator
    Inherits BaseTemplateGenerator

    Public Sub New()
        MyBase.New(
            ReplaceBasePortalInfo(),
            ReplaceScheduleDetails(HtmlTab, PlainTab, HtmlNewLine, PlainNewLine)
            )
    End Sub

    Public Overrides Function GenerateTemplate(ID As Integer, ID_Type As String, TemplateData As TemplateData) As ITemplate
        TemplateData.ResolveIDType(ID, ID_Type)
        FindAppointmentEmail(TemplateData)
        Return ProcessTemplate(TemplateTypes.PortalScheduleAppointmentCreated, TemplateData)
    End Function
End Class
