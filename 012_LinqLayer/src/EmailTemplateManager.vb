' Loads an office's email templates from tblEmailTemplates into a list and creates any standard
' templates the office does not have yet. It also supplies built-in subject, body and closing text
' that contains <<Name>> placeholder keys. Each constructor opens its own data context and filters
' by office and template kind. The first loads every template of that kind and, for standard
' templates, fills the gaps through CheckMissingDefaultTemplates. The second loads or creates one
' standard template. New items come from CreateStandardTemplateItem, which prefers text stored in
' the company info tables and falls back to GetDefaultTemplateSection; Save inserts items whose
' TemplateID is 0, and Dispose releases the items and the context.
Imports System.IO
''' <summary>
''' Because the manager is itself a List(Of EmailTemplate), callers can add or remove items
''' directly. Save inserts any item whose TemplateID is 0, however it got into the list.
''' </summary>
Public Class EmailTemplateManager
    Inherits List(Of LinqLayer.EmailTemplate)
    Implements IDisposable

    ''' <summary>
    ''' Only ever set to True, by CreateStandardTemplateItem. The first constructor reads it once,
    ''' after filling gaps, to decide whether anything must be written.
    ''' </summary>
    Private needsSaving = False
    ''' <summary>
    ''' Created by each constructor and used by Save to queue inserts and submit them. It lives as
    ''' long as the manager and is disposed, then cleared, in Dispose, so Save must not run after
    ''' Dispose.
    ''' </summary>
    Private db As PelriNorDataContext

#Region " ( Keys )"
    ''' <summary>
    ''' Placeholder tokens embedded by the defaults in GetDefaultTemplateSection. They are Public
    ''' Shared fields rather than constants, so their current values are read each time a default is
    ''' built. Reassigning one changes every default produced afterwards.
    ''' </summary>
    Public Shared MYCOMPANYNAMEKEY As String = "<<MyCompanyName>>"
    Public Shared MYCOMPANYINFOKEY As String = "<<MyCompanyInfo>>"
    Public Shared ACCOUNTMANAGERKEY As String = "<<AccountManager>>"
    Public Shared MYCOMPANYADDRESSKEY As String = "<<MyCompanyAddress>>"
    Public Shared MYCOMPANYPHONEKEY As String = "<<MyCompanyPhone>>"
    Public Shared MYCOMPANYLOGOKEY As String = "<<MyCompanyLogo>>"
    Public Shared PORTALWEBLINKKEY As String = "<<PortalWebLink>>"
    Public Shared PORTALWEBITEMLINKKEY As String = "<<PortalWebItemLink>>"
    Public Shared PORTALPASSWORDKEY As String = "<<PortalPassword>>"
    Public Shared PORTALPASSWORDLINK As String = "<<PortalPasswordLink>>"
    Public Shared PORTALMESSAGETEXT As String = "<<PortalMessageText>>"
    Public Shared PORTALDOCUMENTWEBLINKKEY As String = "<<DocumentWebLink>>"
    Public Shared PORTALINVOICEDETAILSKEY As String = "<<InvoiceWebLink>>"
    Public Shared PORTALPAYMENTDETAILSKEY As String = "<<PaymentWebLink>>"
    Public Shared PORTALPROJECTDETAILSKEY As String = "<<ProjectWebLink>>"
    Public Shared PROJECTDETAILSKEY As String = "<<ProjectDescription>>"
    Public Shared PROJECTCURRENTSTATUSKEY As String = "<<CurrentStatus>>"
    Public Shared PROJECTMISSINGITEMSKEY As String = "<<MissingItems>>"
    Public Shared APPOINTMENTDETAILSKEY As String = "<<AppointmentDetails>>"
    Public Shared APPOINTMENTSHORTDATE As String = "<<AppointmentShortDate>>"
    Public Shared APPOINTMENTLONGDATE As String = "<<AppointmentLongDate>>"
    Public Shared APPOINTMENTBEGINTIME As String = "<<AppointmentStartTime>>"
    Public Shared APPOINTMENTENDTIME As String = "<<AppointmentEndTime>>"
    Public Shared APPOINTMENTDURATION As String = "<<AppointmentDuration>>"
    Public Shared APPOINTMENTWITH As String = "<<AppointmentWith>>"
    Public Shared APPOINTMENTSUBJECT As String = "<<AppointmentSubject>>"
    Public Shared APPOINTMENTNOTES As String = "<<AppointmentNotes>>"
    Public Shared APPOINTMENTRESULTS As String = "<<AppointmentResults>>"
    Public Shared DOCUMENTDETAILSKEY As String = "<<DocumentDetails>>"
    Public Shared INVOICEDETAILSKEY As String = "<<InvoiceDetails>>"
    Public Shared PAYMENTDETAILSKEY As String = "<<PaymentDetails>>"
    Public Shared PAYNOWLINKKEY As String = "<<PayNowLink>>"
    Public Shared PAYNOWEXPIRYKEY As String = "<<APXExpiryDays>>"
    Public Shared RETAINERAMOUNTKEY As String = "<<Amount>>"
    Public Shared RETAINERDESCRIPTIONKEY As String = "<<RetainerDescription>>"
    Public Shared PREVIOUSMONTHKEY As String = "<<PreviousMonth>>"
    Public Shared CURRENTMONTHKEY As String = "<<CurrentMonth>>"
    Public Shared NEXTMONTHKEY As String = "<<NextMonth>>"
    Public Shared PREVIOUSMONTHYEARKEY As String = "<<PreviousMonthYear>>"
    Public Shared CURRENTMONTHYEARKEY As String = "<<CurrentMonthYear>>"
    Public Shared NEXTMONTHYEARKEY As String = "<<NextMonthYear>>"
    ''' <summary>
    ''' These two markers use HTML comment syntax with single angle brackets. The HTML conversion in
    ''' GetDefaultTemplateSection rewrites only doubled brackets, so it leaves them untouched. No
    ''' built-in default embeds them.
    ''' </summary>
    Public Shared INVOICELISTSTARTKEY As String = "<!--INVOICELISTSTART-->"
    Public Shared INVOICELISTENDKEY As String = "<!--INVOICELISTEND-->"
    Public Shared REMOTEQUESTIONNAIREURLKEY As String = "<<RemoteQuestionnaireURL>>"
#End Region

    ''' <summary>
    ''' Selects which part of a template GetDefaultTemplateSection, TemplateSectionString and
    ''' TemplateSectionHTML return. There is no zero member, so an uninitialised value matches none
    ''' of their cases. GetDefaultTemplateSection then returns its empty starting string, and the
    ''' two lookup functions return Nothing.
    ''' </summary>
    Enum TemplateSection
        [Subject] = 1
        Body = 2
        Closing = 3
    End Enum

    ''' <summary>
    ''' Compared directly with the fldTemplateType column in both constructor queries, and written
    ''' into TemplateType of every item CreateStandardTemplateItem builds. The values 0 and 1 are
    ''' therefore the stored values.
    ''' </summary>
    Enum TemplateType
        [Standard] = 0
        [Custom] = 1
    End Enum

    ''' <summary>
    ''' Loads all templates of the given kind for one office. For the Standard kind it then adds one
    ''' template for each TemplateTypes value that has no row yet. If any were added, it saves them
    ''' at once, so a caller receives a complete, stored standard set.
    ''' </summary>
    Public Sub New(ByVal fldOfficeID As Integer, ByVal type As TemplateType)
        db = New PelriNorDataContext(GetSQLConnectionString(120))
        ' The query is deferred. It runs against the database when the For Each below enumerates
        ' it, and each row is wrapped in an EmailTemplate.
        Dim q = From x In db.tblEmailTemplates
                Where x.fldOfficeID = fldOfficeID AndAlso x.fldTemplateType = type

        For Each itm In q
            Me.Add(New EmailTemplate(itm))
        Next

        ' This must follow the loading loop. Run before it, the list would be empty, every
        ' TemplateTypes value would look missing, and duplicates of stored templates would be
        ' created. Custom sets are never padded.
        If type = TemplateType.Standard Then CheckMissingDefaultTemplates(fldOfficeID)

        ' Only newly created templates trigger a save here. Loaded rows are not resubmitted by the
        ' constructor.
        If needsSaving Then
            Save()
        End If
    End Sub

    ''' <summary>
    ''' Loads, or creates and stores, the single template of one TemplateTypes value for an office.
    ''' Inside this body the name TemplateType refers to this parameter, not to the nested enum. The
    ''' type argument filters the fldTemplateType column.
    ''' </summary>
    Public Sub New(ByVal fldOfficeID As Integer, ByVal type As TemplateType, ByVal TemplateType As TemplateTypes)
        db = New PelriNorDataContext(GetSQLConnectionString(120))
        ' The query also matches fldStandardTemplateID, so at most the first matching row is used
        ' below.
        Dim x = From template In db.tblEmailTemplates
                Where template.fldOfficeID = fldOfficeID AndAlso template.fldTemplateType = type AndAlso template.fldStandardTemplateID = TemplateType

        ' Count and FirstOrDefault each execute the deferred query separately. When no row exists,
        ' the new item is saved straight away without consulting needsSaving.
        ' CreateStandardTemplateItem stamps the new item as TemplateType.Standard whatever type
        ' was passed.
        If x.Count = 0 Then
            Me.Add(CreateStandardTemplateItem(fldOfficeID, TemplateType))
            Save()
        Else
            ' If several rows match, only the first one returned is kept, and any others are
            ' ignored.
            Me.Add(New EmailTemplate(x.FirstOrDefault))
        End If
    End Sub

    ''' <summary>
    ''' Queues every item not yet stored, then submits through the manager's own context. For
    ''' example, if 5 rows were loaded and 2 defaults were created, only the 2 items with TemplateID
    ''' 0 are passed to InsertOnSubmit.
    ''' </summary>
    Sub Save()
        For Each row In Me
            ' A TemplateID of 0 marks an item that came from CreateStandardTemplateItem or another
            ' New EmailTemplate rather than from a loaded row. Its underlying _tblEmailTemplates
            ' entity is what gets queued.
            If row.TemplateID = 0 Then db.tblEmailTemplates.InsertOnSubmit(row._tblEmailTemplates)
        Next

        SubmitChanges(db)
    End Sub


    ''' <summary>
    ''' Walks every defined TemplateTypes value and creates a standard item for each one that has no
    ''' list entry for this office. The created items are added to the list but not saved; saving is
    ''' left to the caller.
    ''' </summary>
    Private Sub CheckMissingDefaultTemplates(ByVal fldOfficeID As Integer)
        ' Each value returned here may reach GetDefaultTemplateSection. A TemplateTypes value with
        ' no case there throws NotSupportedException whenever its text has to come from the
        ' built-in defaults, so a new enum member needs a matching default.
        Dim x = System.Enum.GetValues(GetType(TemplateTypes))

        For Each o In x
            Dim t = CType(o, TemplateTypes)
            ' Matching is by both StandardTemplateID and OfficeID. Items created earlier in this
            ' loop carry the same office, so a value is never added twice in one pass.
            If Me.Where(Function(y) y.StandardTemplateID = t AndAlso y.OfficeID = fldOfficeID).Count = 0 Then Me.Add(CreateStandardTemplateItem(fldOfficeID, t))
        Next
    End Sub

    ''' <summary>
    ''' Builds one unsaved standard template for an office and returns it without adding it to the
    ''' list. The caller adds it. Setting needsSaving records that the set now holds unstored work.
    ''' </summary>
    Private Function CreateStandardTemplateItem(ByVal fldOfficeID As Integer, ByVal template As TemplateTypes) As EmailTemplate
        Dim t As New EmailTemplate
        t.OfficeID = fldOfficeID
        t.StandardTemplateID = template
        t.TemplateName = "StandardTemplate"
        t.TemplateType = TemplateType.Standard

        ' Nine template kinds start from text stored per company in the company info tables. Every
        ' other kind starts from the built-in defaults through Case Else.
        Select Case template
            Case TemplateTypes.PortalNewClient
                ' The criteria string is built by concatenating the office number, for example
                ' office 42 gives "fldCompanyID = 42". Each value is passed through nz with an
                ' empty-string fallback.
                t.EmailSubject = nz(DLookup("fldDropFolderNewPasswordSubject", "tblMyCompanyInfo2", "fldCompanyID = " & fldOfficeID), "")
                t.EmailBody = nz(DLookup("fldDropFolderNewPasswordOpening", "tblMyCompanyInfo2", "fldCompanyID = " & fldOfficeID), "")
                t.EmailClosing = nz(DLookup("fldDropFolderNewPasswordClosing", "tblMyCompanyInfo2", "fldCompanyID = " & fldOfficeID), "")
            Case TemplateTypes.PortalNewDocument
                t.EmailSubject = nz(DLookup("DropFolderNewFileSubject", "tblMyCompanyInfo2", "fldCompanyID = " & fldOfficeID), "")
                t.EmailBody = nz(DLookup("DropFolderNewFileEmail", "tblMyCompanyInfo2", "fldCompanyID = " & fldOfficeID), "")
                t.EmailClosing = nz(DLookup("fldDropFolderNewFileClosing", "tblMyCompanyInfo2", "fldCompanyID = " & fldOfficeID), "")
            ' Subject and body are read from tblMyCompanyInfo, while the closing is read from
            ' tblMyCompanyInfo2. The BillingEmailInvoice case below uses the same three lookups.
            Case TemplateTypes.PortalNewInvoice
                t.EmailSubject = nz(DLookup("fldInvoiceEmailSubject", "tblMyCompanyInfo", "fldCompanyID = " & fldOfficeID), "")
                t.EmailBody = nz(DLookup("fldInvoiceEmailMessage", "tblMyCompanyInfo", "fldCompanyID = " & fldOfficeID), "")
                t.EmailClosing = nz(DLookup("fldInvoiceClosing", "tblMyCompanyInfo2", "fldCompanyID = " & fldOfficeID), "")
            Case TemplateTypes.DocumentsEmailDoc
                t.EmailSubject = nz(DLookup("fldDocumentSubject", "tblMyCompanyInfo2", "fldCompanyID = " & fldOfficeID), "")
                t.EmailBody = nz(DLookup("fldDocumentOpening", "tblMyCompanyInfo2", "fldCompanyID = " & fldOfficeID), "")
                t.EmailClosing = nz(DLookup("fldDocumentClosing", "tblMyCompanyInfo2", "fldCompanyID = " & fldOfficeID), "")
            ' Reads the same three columns as the ProjectEmailMissingInfo case below. Both kinds
            ' therefore start with identical stored text whenever those columns hold a value.
            Case TemplateTypes.ProjectEmailCurrentStatus
                t.EmailSubject = nz(DLookup("fldMissingInfoEmailSubject", "tblMyCompanyInfo2", "fldCompanyID = " & fldOfficeID), "")
                t.EmailBody = nz(DLookup("fldMissingInfoEmailOpening", "tblMyCompanyInfo2", "fldCompanyID = " & fldOfficeID), "")
                t.EmailClosing = nz(DLookup("fldMissingInfoEmailClosing", "tblMyCompanyInfo2", "fldCompanyID = " & fldOfficeID), "")
            Case TemplateTypes.ProjectEmailMissingInfo
                t.EmailSubject = nz(DLookup("fldMissingInfoEmailSubject", "tblMyCompanyInfo2", "fldCompanyID = " & fldOfficeID), "")
                t.EmailBody = nz(DLookup("fldMissingInfoEmailOpening", "tblMyCompanyInfo2", "fldCompanyID = " & fldOfficeID), "")
                t.EmailClosing = nz(DLookup("fldMissingInfoEmailClosing", "tblMyCompanyInfo2", "fldCompanyID = " & fldOfficeID), "")
            Case TemplateTypes.BillingEmailInvoice
                t.EmailSubject = nz(DLookup("fldInvoiceEmailSubject", "tblMyCompanyInfo", "fldCompanyID = " & fldOfficeID), "")
                t.EmailBody = nz(DLookup("fldInvoiceEmailMessage", "tblMyCompanyInfo", "fldCompanyID = " & fldOfficeID), "")
                t.EmailClosing = nz(DLookup("fldInvoiceClosing", "tblMyCompanyInfo2", "fldCompanyID = " & fldOfficeID), "")
            Case TemplateTypes.ScheduleManualEmailReminder
                t.EmailSubject = nz(DLookup("fldEmailReminderSubject", "tblMyCompanyInfo2", "fldCompanyID = " & fldOfficeID), "")
                t.EmailBody = nz(DLookup("fldEmailOpening", "tblMyCompanyInfo2", "fldCompanyID = " & fldOfficeID), "")
                t.EmailClosing = nz(DLookup("fldEmailClosing", "tblMyCompanyInfo2", "fldCompanyID = " & fldOfficeID), "")
            Case TemplateTypes.RemoteQuestionnaire
                t.EmailSubject = nz(DLookup("fldRemoteQuestionnaireSubject", "tblMyCompanyInfo2", "fldCompanyID = " & fldOfficeID), "")
                t.EmailBody = nz(DLookup("fldRemoteQuestionnaireBody", "tblMyCompanyInfo2", "fldCompanyID = " & fldOfficeID), "")
                t.EmailClosing = nz(DLookup("fldRemoteQuestionnaireClosing", "tblMyCompanyInfo2", "fldCompanyID = " & fldOfficeID), "")
            Case Else
                t.EmailSubject = GetDefaultTemplateSection(template, TemplateSection.Subject)
                t.EmailBody = GetDefaultTemplateSection(template, TemplateSection.Body)
                t.EmailClosing = GetDefaultTemplateSection(template, TemplateSection.Closing)
        End Select

        ' Any plain section still empty after the lookups is replaced by the built-in default. For
        ' example, if the stored invoice subject is null for the office, nz yields "" and the
        ' subject becomes "A New Invoice has been posted to your Client Portal Account".
        If t.EmailSubject = "" Then t.EmailSubject = GetDefaultTemplateSection(template, TemplateSection.Subject)
        If t.EmailBody = "" Then t.EmailBody = GetDefaultTemplateSection(template, TemplateSection.Body)
        If t.EmailClosing = "" Then t.EmailClosing = GetDefaultTemplateSection(template, TemplateSection.Closing)

        ' HTML sections are never read from the company tables. When empty they are filled from
        ' the built-in default with htmlVersion True, which escapes the key brackets and turns
        ' CRLF into <br />. The APX kinds return their embedded HTML unchanged.
        If t.EmailBodyHTML = "" Then t.EmailBodyHTML = GetDefaultTemplateSection(template, TemplateSection.Body, True)
        If t.EmailClosingHTML = "" Then t.EmailClosingHTML = GetDefaultTemplateSection(template, TemplateSection.Closing, True)

        ' Read only by the first constructor. The second constructor saves unconditionally after
        ' creating an item.
        needsSaving = True

        Return t
    End Function


    ''' <summary>
    ''' Returns the built-in text for one section of one template kind. It is Shared, so it needs no
    ''' manager instance or database. Plain-text defaults are assembled from the key fields above,
    ''' and the two APX kinds load their body from an embedded HTML resource.
    ''' </summary>
    Shared Function GetDefaultTemplateSection(ByVal Template As TemplateTypes, ByVal section As TemplateSection,
                                              Optional ByVal htmlVersion As Boolean = False) As String
        Dim result As String = ""

        ' Needed only by the two APX cases, which read their body from resources compiled into the
        ' executing assembly.
        Dim assembly As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        ' Marks kinds whose default text is already HTML. For these kinds the conversion at the
        ' end must not escape or rewrite it.
        Dim IsHTMLVersion = False
        Select Case Template
            Case TemplateTypes.BillingEmailInvoice
                Select Case section
                    Case TemplateSection.Subject
                        result = "Attached Invoice from " & MYCOMPANYNAMEKEY
                    Case TemplateSection.Body
                        result = "Please See attached Invoice " & INVOICEDETAILSKEY & vbCrLf & vbCrLf
                    Case TemplateSection.Closing
                        result = "If you have any questions or concerns please contact " & vbCrLf & vbCrLf & MYCOMPANYINFOKEY
                End Select
            Case TemplateTypes.BillingEmailPayment
                Select Case section
                    Case TemplateSection.Subject
                        result = "Attached Receipt from " & MYCOMPANYNAMEKEY
                    Case TemplateSection.Body
                        result = "Please See attached Receipt: " & PAYMENTDETAILSKEY & vbCrLf & vbCrLf
                    Case TemplateSection.Closing
                        result = "If you have any questions or concerns please contact " & vbCrLf & vbCrLf & MYCOMPANYINFOKEY
                End Select
            ' The subject is plain text, and the body comes from an embedded HTML file. The
            ' closing is empty, so for this kind everything after the subject lives inside the
            ' resource.
            Case TemplateTypes.BillingAPXEmailInvoice
                IsHTMLVersion = True
                Select Case section
                    Case TemplateSection.Subject
                        result = "New Invoice from " & MYCOMPANYNAMEKEY
                    Case TemplateSection.Body
                        ' The name must match the resource's manifest name exactly.
                        ' GetManifestResourceStream returns Nothing for an unknown name, and the
                        ' StreamReader constructor then throws ArgumentNullException. Using
                        ' disposes the reader and its stream.
                        Using reader As New StreamReader(assembly.GetManifestResourceStream("LinqLayer.BillingAPXEmailInvoice.html"))
                            result = reader?.ReadToEnd()
                        End Using
                    Case TemplateSection.Closing
                        result = ""
                End Select
            Case TemplateTypes.DocumentsEmailDoc
                Select Case section
                    Case TemplateSection.Subject
                        result = "Attached Document from " & MYCOMPANYNAMEKEY
                    Case TemplateSection.Body
                        result = "Please see the attached Document for Review" & vbCrLf & vbCrLf &
                                DOCUMENTDETAILSKEY
                    Case TemplateSection.Closing
                        result = ""
                End Select
            Case TemplateTypes.PortalNewClient
                Select Case section
                    Case TemplateSection.Subject
                        result = "Your Client Portal Account Information"
                    Case TemplateSection.Body
                        ' Several lines with CRLF breaks. In the HTML variant each break becomes
                        ' <br />, so the eight CRLFs here produce eight line breaks.
                        result = "Welcome to Client Portal!" & vbCrLf & vbCrLf & MYCOMPANYNAMEKEY & " has created a Client Portal account on your behalf." & vbCrLf &
                            "Client Portal makes it easy to send and receive files securely between two parties." & vbCrLf & vbCrLf &
                            "Your user name is your email address (the one this email was sent to)" & vbCrLf &
                            "Your new temporary Password is : " & PORTALPASSWORDKEY & vbCrLf &
                            "Please note that your password is case sensitive." & vbCrLf &
                            "You will be required to change your password on your first login." & vbCrLf &
                            vbCrLf
                    Case TemplateSection.Closing
                        result = "To login please visit : " & PORTALWEBLINKKEY
                End Select
            Case TemplateTypes.PortalNewDocument
                Select Case section
                    Case TemplateSection.Subject
                        result = "A new Document has been posted to your Client Portal account by " & MYCOMPANYNAMEKEY
                    Case TemplateSection.Body
                        result = "You have a new file on the Client Portal." & vbCrLf &
                            vbCrLf &
                            "Summary of Files:" & vbCrLf &
                            DOCUMENTDETAILSKEY & vbCrLf &
                            vbCrLf
                    Case TemplateSection.Closing
                        result = "Please visit " & PORTALDOCUMENTWEBLINKKEY &
                             " and log in to view your files."
                End Select
            Case TemplateTypes.PortalNewInvoice
                Select Case section
                    Case TemplateSection.Subject
                        result = "A New Invoice has been posted to your Client Portal Account"
                    Case TemplateSection.Body
                        result = "A new invoice has been posted to your Client Portal account by " & MYCOMPANYNAMEKEY & vbCrLf &
                            vbCrLf &
                            "Please log into the following link to view your invoice:" & vbCrLf &
                            PORTALINVOICEDETAILSKEY
                    Case TemplateSection.Closing
                        result = "Please visit " & PORTALWEBLINKKEY & " and log in to view your Invoice."
                End Select
            Case TemplateTypes.PortalNewPayment
                Select Case section
                    Case TemplateSection.Subject
                        result = "A New Payment has been posted to your Client Portal Account"
                    Case TemplateSection.Body
                        result = "A new payment has been posted to your Client Portal account by " & MYCOMPANYNAMEKEY & vbCrLf &
                            vbCrLf &
                            "Please log into the following link to view your payment:" & vbCrLf &
                            PORTALPAYMENTDETAILSKEY
                    Case TemplateSection.Closing
                        result = "Please visit " & PORTALWEBLINKKEY & " and log in to view your Payment."
                End Select
            Case TemplateTypes.PortalNewProject
                Select Case section
                    Case TemplateSection.Subject
                        result = "A New Project has been posted to your Client Portal Account"
                    Case TemplateSection.Body
                        result = "A New Project has been posted to your Client Portal account by " & MYCOMPANYNAMEKEY & vbCrLf &
                            vbCrLf &
                            "Please log into the following link to view the Project:" & vbCrLf &
                            PORTALPROJECTDETAILSKEY
                    Case TemplateSection.Closing
                        result = "Please visit " & PORTALWEBLINKKEY & " and log in to view your Project."
                End Select
            Case TemplateTypes.PortalResetPassword
                Select Case section
                    Case TemplateSection.Subject
                        result = "Your Client Portal Password Reset"
                    Case TemplateSection.Body
                        result = "You are receiving this email because someone has requested to have your password reset." & vbCrLf &
                            vbCrLf &
                            "If you believe this is an error, please contact: " & MYCOMPANYNAMEKEY & " and notify them that you did not request to have your password changed." & vbCrLf &
                            vbCrLf &
                            "To reset your portal password please use this link: " & PORTALWEBITEMLINKKEY & vbCrLf
                    Case TemplateSection.Closing
                        result = "Please note that this link can only be used from the computer that it was requested from for the next 10 minutes."
                End Select
            Case TemplateTypes.ProjectEmailCurrentStatus
                Select Case section
                    Case TemplateSection.Subject
                        ' Both keys sit in the subject, so the subject line carries project
                        ' details as well as the company name once they are substituted.
                        result = "The current status on your " & PROJECTDETAILSKEY & " from " & MYCOMPANYNAMEKEY
                    Case TemplateSection.Body
                        result = "This is a notice that your current " & PROJECTDETAILSKEY & " has been moved to " & PROJECTCURRENTSTATUSKEY
                    Case TemplateSection.Closing
                        result = "If you have any questions or concerns please contact " & vbCrLf &
                            vbCrLf & MYCOMPANYINFOKEY
                End Select
            Case TemplateTypes.ProjectEmailMissingInfo
                Select Case section
                    Case TemplateSection.Subject
                        result = MYCOMPANYNAMEKEY & " request missing information"
                    Case TemplateSection.Body
                        result = "The following items are missing from our information, and are required to proceed with your " & PROJECTDETAILSKEY & "." & vbCrLf &
                            "Please contact " & MYCOMPANYNAMEKEY & "to provide the following missing information." & vbCrLf &
                            PROJECTMISSINGITEMSKEY
                    Case TemplateSection.Closing
                        result = "Thank You."
                End Select
            Case TemplateTypes.ReportAutomation
                Select Case section
                    Case TemplateSection.Subject
                        result = "Your Requested Report From " & MYCOMPANYNAMEKEY
                    Case TemplateSection.Body
                        result = "Please see the attachment for the report you have requested."
                    Case TemplateSection.Closing
                        result = "Have a great day!"
                End Select
            Case TemplateTypes.ScheduleManualEmailReminder
                Select Case section
                    Case TemplateSection.Subject
                        result = MYCOMPANYNAMEKEY & " - Scheduled Appointment"
                    Case TemplateSection.Body
                        result = "Thank you for contacting " & MYCOMPANYNAMEKEY & ". The details of your scheduled appointment are listed below. If there are any problems, conflicts, or you need to reschedule, please reply back and we will be happy to meet your needs." & vbCrLf &
                            APPOINTMENTDETAILSKEY
                    Case TemplateSection.Closing
                        result = MYCOMPANYINFOKEY
                End Select
            Case TemplateTypes.BillingEmailStatement
                Select Case section
                    Case TemplateSection.Subject
                        result = "Attached statement from " & MYCOMPANYNAMEKEY
                    Case TemplateSection.Body
                        result = "Please see attached statement." & vbCrLf & vbCrLf
                    Case TemplateSection.Closing
                        result = "If you have any questions or concerns, please contact:" & vbCrLf & vbCrLf &
                             MYCOMPANYINFOKEY
                End Select
            Case TemplateTypes.PortalNewMessage
                Select Case section
                    Case TemplateSection.Subject
                        result = "A new message has been posted to the Portal"
                    Case TemplateSection.Body
                        result = "The following message has been posted: " & vbCrLf &
                            vbCrLf &
                            PORTALMESSAGETEXT
                    Case TemplateSection.Closing
                        result = "Please log in to reply: " & PORTALWEBLINKKEY
                End Select
            Case TemplateTypes.PortalVerifyEmail
                Select Case section
                    Case TemplateSection.Subject
                        result = "Verification Email"
                    Case TemplateSection.Body
                        result = "Thank you for using the Portal, Please use the bellow link to verify your email address:" & vbCrLf &
                                vbCrLf &
                                PORTALWEBITEMLINKKEY
                    Case TemplateSection.Closing
                        result = ""
                End Select
            Case TemplateTypes.PortalEmailChanged
                Select Case section
                    Case TemplateSection.Subject
                        result = "Your portal email has been changed"
                    Case TemplateSection.Body
                        result = "You are receiving this email because your email address to access your portal account has been changed." & vbCrLf &
                                "Please use the bellow link to login with your new email address:" & vbCrLf &
                                vbCrLf &
                                PORTALWEBLINKKEY
                    Case TemplateSection.Closing
                        result = ""
                End Select
            Case TemplateTypes.PortalPasswordChanged
                Select Case section
                    Case TemplateSection.Subject
                        result = "Your portal password has been changed"
                    Case TemplateSection.Body
                        result = "You are receiving this email because the password to access your portal account has been changed." & vbCrLf &
                                "If you did not request to have your password changed please contact: " & MYCOMPANYNAMEKEY & vbCrLf & vbCrLf &
                                PORTALWEBITEMLINKKEY
                    Case TemplateSection.Closing
                        result = ""
                End Select
            Case TemplateTypes.PortalScheduleAppointmentCreated
                Select Case section
                    Case TemplateSection.Subject
                        result = "New Appointment Request with " & MYCOMPANYNAMEKEY & ""
                    Case TemplateSection.Body
                        ' Interpolation inserts the current key values as they are evaluated,
                        ' exactly as concatenation does in the other cases.
                        result = $"A new appointment has been setup with {MYCOMPANYNAMEKEY} on {APPOINTMENTLONGDATE} at {APPOINTMENTBEGINTIME} "
                    Case TemplateSection.Closing
                        result = "If you have any questions or concerns, please contact:" & vbCrLf & vbCrLf &
                             MYCOMPANYINFOKEY
                End Select
            Case TemplateTypes.PortalScheduleAppointmentChanged
                Select Case section
                    Case TemplateSection.Subject
                        result = "An appointment with " & MYCOMPANYNAMEKEY & " has been changed"
                    Case TemplateSection.Body
                        ' The appointment details key ends the sentence and is followed by two
                        ' CRLFs, which the HTML variant renders as two <br /> tags.
                        result = $"We are sending you this email to inform you that this appointment's details have been changed: {APPOINTMENTDETAILSKEY}" & vbCrLf &
                                 vbCrLf
                    Case TemplateSection.Closing
                        result = "If you have any questions or concerns, please contact:" & vbCrLf & vbCrLf &
                             MYCOMPANYINFOKEY
                End Select
            Case TemplateTypes.PortalScheduleAppointmentConfirmed
                Select Case section
                    Case TemplateSection.Subject
                        result = "Your appointment with " & MYCOMPANYNAMEKEY & " has been confirmed"
                    Case TemplateSection.Body
                        result = $"We are sending you this email to inform you that the appointment you requested has been confirmed: {APPOINTMENTDETAILSKEY}" & vbCrLf &
                                 vbCrLf
                    Case TemplateSection.Closing
                        result = "If you have any questions or concerns, please contact:" & vbCrLf & vbCrLf &
                             MYCOMPANYINFOKEY
                End Select
            Case TemplateTypes.PortalScheduleAppointmentCanceled
                Select Case section
                    Case TemplateSection.Subject
                        result = "You're appointment with " & MYCOMPANYNAMEKEY & " has been canceled"
                    Case TemplateSection.Body
                        result = $"We are sending you this email to inform you that the appointment you requested has been canceled: {APPOINTMENTDETAILSKEY}" & vbCrLf &
                                 vbCrLf
                    Case TemplateSection.Closing
                        result = "If you have any questions or concerns, please contact:" & vbCrLf & vbCrLf &
                             MYCOMPANYINFOKEY
                End Select
            Case TemplateTypes.ScheduleAutoEmailReminder1
                Select Case section
                    Case TemplateSection.Subject
                        result = "A friendly appointment reminder from " & MYCOMPANYNAMEKEY
                    Case TemplateSection.Body
                        result = "This is just a reminder that you have a scheduled appointment on " & APPOINTMENTLONGDATE &
                                " at " & APPOINTMENTBEGINTIME
                    Case TemplateSection.Closing
                        result = "If you have any questions or concerns, please contact:" & vbCrLf & vbCrLf &
                             MYCOMPANYINFOKEY
                End Select
            Case TemplateTypes.ScheduleAutoEmailReminder2
                Select Case section
                    Case TemplateSection.Subject
                        ' Unlike the other two reminders, this subject uses the short-date key and
                        ' ends with a trailing space.
                        result = $"A reminder for your appointment on {APPOINTMENTSHORTDATE} with {MYCOMPANYNAMEKEY} "
                    Case TemplateSection.Body
                        result = "This is just a reminder that you have a scheduled appointment on " & APPOINTMENTLONGDATE &
                                " at " & APPOINTMENTBEGINTIME
                    Case TemplateSection.Closing
                        result = "If you have any questions or concerns, please contact:" & vbCrLf & vbCrLf &
                             MYCOMPANYINFOKEY
                End Select
            Case TemplateTypes.ScheduleAutoEmailReminder3
                Select Case section
                    Case TemplateSection.Subject
                        result = "One last appointment reminder from " & MYCOMPANYNAMEKEY
                    Case TemplateSection.Body
                        result = "This is just a reminder that you have a scheduled appointment on " & APPOINTMENTLONGDATE &
                                " at " & APPOINTMENTBEGINTIME
                    Case TemplateSection.Closing
                        result = "If you have any questions or concerns, please contact:" & vbCrLf & vbCrLf &
                             MYCOMPANYINFOKEY
                End Select
            Case TemplateTypes.RemoteQuestionnaire
                Select Case section
                    Case TemplateSection.Subject
                        result = "Questionnaire request from " & MYCOMPANYNAMEKEY
                    Case TemplateSection.Body
                        result = MYCOMPANYNAMEKEY & " has sent you a questionnaire, please click the link below." & vbCrLf &
                                 REMOTEQUESTIONNAIREURLKEY & vbCrLf
                    Case TemplateSection.Closing
                        result = "If you have any questions or concerns, please contact:" & vbCrLf & vbCrLf &
                             MYCOMPANYINFOKEY
                End Select
            Case TemplateTypes.BillingAPXEmailRetainer
                IsHTMLVersion = True
                Select Case section
                    Case TemplateSection.Subject
                        result = "New Retainer from " & MYCOMPANYNAMEKEY
                    Case TemplateSection.Body
                        ' Same resource-loading rule as the invoice case: the name must match the
                        ' embedded file, or the StreamReader constructor throws.
                        Using reader As New StreamReader(assembly.GetManifestResourceStream("LinqLayer.BillingAPXEmailRetainer.html"))
                            result = reader?.ReadToEnd()
                        End Using
                    Case TemplateSection.Closing
                        result = ""
                End Select
            Case Else
                ' Reached for any TemplateTypes value without a case above. Through
                ' CheckMissingDefaultTemplates this exception can surface from the first
                ' constructor.
                Throw New NotSupportedException("The template type: " & Template & " does not have a default template setup yet")
        End Select

        ' Plain-text defaults are turned into HTML here, while defaults flagged by IsHTMLVersion
        ' come back unchanged. Only the double angle brackets of the keys, CRLF and tab are
        ' converted; every other character passes through as it is. For example "contact " &
        ' vbCrLf & vbCrLf & "<<MyCompanyInfo>>" becomes "contact <br /><br
        ' />&lt;&lt;MyCompanyInfo&gt;&gt;". The HTML text therefore holds each key in this escaped
        ' form, not as the key constant.
        If htmlVersion AndAlso IsHTMLVersion = False Then
            result = result.Replace("<<", "&lt;&lt;")
            result = result.Replace(">>", "&gt;&gt;")
            result = result.Replace(vbCrLf, "<br />")
            result = result.Replace(vbTab, "&nbsp;&nbsp;&nbsp;&nbsp;")

            Return result
        Else
            Return result
        End If
    End Function

    ''' <summary>
    ''' Returns one plain-text section of the first list item whose StandardTemplateID matches.
    ''' Office and kind are not checked here because the constructors have already restricted the
    ''' list. A matching item must be present, because the property is read from whatever
    ''' ElementAtOrDefault returns.
    ''' </summary>
    Function TemplateSectionString(ByVal Template As TemplateTypes, ByVal Section As TemplateSection) As String
        Select Case Section
            Case TemplateSection.Subject
                ' Example: a manager built by the second constructor for PortalNewInvoice holds
                ' one item, so asking for its Subject returns that item's EmailSubject.
                Return Me.Where(Function(x) x.StandardTemplateID = Template).ElementAtOrDefault(0).EmailSubject
            Case TemplateSection.Body
                Return Me.Where(Function(x) x.StandardTemplateID = Template).ElementAtOrDefault(0).EmailBody
            Case TemplateSection.Closing
                Return Me.Where(Function(x) x.StandardTemplateID = Template).ElementAtOrDefault(0).EmailClosing
        End Select
    End Function

    ''' <summary>
    ''' Returns the stored HTML body or closing of the first matching item. Subject has no case, so
    ''' the function ends without a Return and yields Nothing for it. Subjects exist only as plain
    ''' text through TemplateSectionString.
    ''' </summary>
    Function TemplateSectionHTML(ByVal Template As TemplateTypes, ByVal Section As TemplateSection) As String
        Select Case Section
            Case TemplateSection.Body
                Return Me.Where(Function(x) x.StandardTemplateID = Template).ElementAtOrDefault(0).EmailBodyHTML
            Case TemplateSection.Closing
                Return Me.Where(Function(x) x.StandardTemplateID = Template).ElementAtOrDefault(0).EmailClosingHTML
        End Select
    End Function

#Region " IDisposable Support "
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                For Each entry In Me
                    entry.Dispose()
                Next

                db.Dispose()
                db = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        ' Tells the runtime no finalization is needed, because cleanup has already run through
        ' Dispose(True).
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
