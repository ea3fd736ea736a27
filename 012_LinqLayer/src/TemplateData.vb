' Collects the values an email template needs in a string-keyed dictionary and fills in missing
' ones from the database. A caller seeds entries through a constructor, then calls ResolveIDType
' with one ID and the key that names its type. The matching branch looks up related records, adds
' the derived IDs and, in most branches, a contact ID. Afterwards the method requires a contact or
' employee key, sets the recipient address from the employees or the contact, and sets the company
' ID from the contact. Keys already present are mostly left as they are, so values supplied up
' front win over looked-up ones.
Imports System.Data.SqlClient
''' <summary>
''' Being a Dictionary, each key holds one value and Add throws ArgumentException on a key already
''' present, which is why most additions below check ContainsKey first.
''' </summary>
Public Class TemplateData
    Inherits Dictionary(Of String, Object)

    ''' <summary>
    ''' Keys are lowercase because ResolveIDType lowercases id_type before matching it against these
    ''' constants, so "Portal_User_ID" and "portal_user_id" both select the same branch.
    ''' </summary>
    Public Const PortalID_Key = "portal_user_id" 'int
    Public Const InvoicePortalIDs_Key = "invoice_portal_ids" 'int[]
    Public Const PaymentPortalIDs_Key = "payment_portal_ids" 'int[]
    Public Const ProjectPortalIDs_Key = "project_portal_ids" 'int[]
    Public Const FilePortalID_Key = "file_portal_id" 'int
    Public Const SchedulePortalID_Key = "schedule_portal_id"
    Public Const ContactID_Key = "contact_id" 'int
    Public Const EmployeeID_Key = "employee_id" 'int
    Public Const EmployeeIDs_Key = "employee_ids" 'int[]
    Public Const CompanyID_Key = "company_id" 'string       <-- Dont resolve company_id from ID_Type
    Public Const EmailTo_Key = "email_to" 'string[]
    Public Const EmailCC_Key = "email_cc" 'string[]
    Public Const EmailBCC_Key = "email_bcc" 'string[]

    Public Const Password_Key = "password" 'string

    'Billing
    Public Const InvoiceIDs_Key = "invoice_ids" 'int[]   <-- Dont resolve invoice_ids from ID_Type
    Public Const InvoiceNumber_Key = "invoice_number" 'string,int 
    Public Const PaymentIDs_Key = "payment_ids" 'int[]
    'Projects
    Public Const ProjectID_Key = "project_id" 'int
    'Files
    Public Const DocumentIDs_Key = "document_ids" 'int[]<-- Dont resolve document_ids from ID_Types
    Public Const DocumentFileNamesKey = "document_file_names" 'string[]  <-- THIS SHOULD NOT BE RESOLVED EVER

    'Schedule
    Public Const ScheduleID_Key = "schedule_id" 'int

    'Portal's link to item
    Public Const UrlItemLink_Key = "portalwebitemlink" 'string

    Public Const Attachments_Key = "attachments" '()MailAttachment
    Public Const PortalMessage_Key = "portal_message" 'string, usually null unless messaging client

    'Remote Questionaire
    Public Const UrlRemoteQuestionnaireLink_Key = "remote_questionnaire_link" 'string

    'Payment Page
    Public Const PaymentID_Key = "payment_id" ' int
    Public Const PayNowLink_Key = "paynow_link_key" ' string
    Public Const PayNowExpiry_Key = "paynow_expiry_key" ' string format - "dddd dd MMMM yyy @ HH:mmtt"

    'Retainer
    Public Const RetainerAmount_Key = "retainer_amount"
    Public Const RetainerDescription_Key = "retainer_description"

    Sub New()
        MyBase.New()
    End Sub


    ''' <summary>
    ''' Copies every entry as is; a Nothing dictionary makes the For Each throw
    ''' NullReferenceException.
    ''' </summary>
    Sub New(dictionary As Dictionary(Of String, Object))
        For Each i In dictionary
            Add(i.Key, i.Value)
        Next

    End Sub

    ''' <summary>
    ''' String values are stored as Object, so later readers get text such as "5" rather than 5; the
    ''' CInt calls in ResolveIDType convert such text when it is numeric.
    ''' </summary>
    Sub New(dictionary As Dictionary(Of String, String))
        For Each i In dictionary
            Add(i.Key, i.Value) 'Values under tempate generator dic is object so defualt to object. reminder if obj is string, and check on string content
        Next
    End Sub

    Public Sub ResolveIDType(id As Integer, id_type As String)
        ' An id_type that matches no case adds nothing here and falls through to the
        ' contact/employee check below, which throws unless one of those keys was seeded; a
        ' Nothing id_type throws NullReferenceException on ToLower.
        Select Case id_type.ToLower()
            Case PortalID_Key
                ' A lookup result of 0 is taken as no contact for this portal user, so the
                ' employees table is tried next with the same ID.
                Dim contactID = CInt(DLookup("ContactID", "ContactInformation", "PortalUserID = @p0", New SqlParameter("@p0", id)))

                If contactID = 0 Then
                    contactID = CInt(DLookup("fldEmployeeID", "tblEmployees", "fldPortalUserID = @p0", New SqlParameter("@p0", id)))
                    If contactID = 0 Then
                        Throw New Exception("Could not find Contact or Employee with PortalUserID: " & id)
                    Else
                        If Not ContainsKey(EmployeeID_Key) Then
                            Add(EmployeeID_Key, contactID)
                        End If
                    End If
                Else
                    If Not ContainsKey(ContactID_Key) Then
                        Add(ContactID_Key, contactID)
                    End If
                End If
            Case InvoicePortalIDs_Key
                ' Example: id 42 finding invoice 7 adds invoice_portal_ids {42}, invoice_ids {7}
                ' and the contact of invoice 7, from which company_id and email_to are derived
                ' after the Select.
                Dim invoiceID = DLookup("fldInvoiceID", "tblInvoice", "PortalID = @p0", New SqlParameter("@p0", id))
                If invoiceID = 0 Then
                    Throw New ArgumentException("Could not find InvoiceID for portal id: " & id)
                Else
                    If Not ContainsKey(InvoicePortalIDs_Key) Then
                        Add(InvoicePortalIDs_Key, New Integer() {id})
                    End If
                    If Not ContainsKey(InvoiceIDs_Key) Then
                        Add(InvoiceIDs_Key, New Object() {invoiceID})
                    End If
                    If Not ContainsKey(ContactID_Key) Then
                        ' CInt is needed because the lookup result is an Object.
                        Add(ContactID_Key, GetInvoiceContactID(CInt(invoiceID)))
                    End If

                End If
            Case PaymentPortalIDs_Key
                Dim paymentID = DLookup("fldPaymentID", "tblPayment", "PortalID = @p0", New SqlParameter("@p0", id))
                If paymentID = 0 Then
                    Throw New ArgumentException("Could not find PaymentID for portal id: " & id)
                Else
                    ' These two Adds are not guarded, so this branch expects payment_portal_ids
                    ' and payment_ids to be absent beforehand.
                    Add(PaymentPortalIDs_Key, New Integer() {id})
                    Add(PaymentIDs_Key, New Object() {paymentID})
                    ' A second query on the found payment ID fetches its contact.
                    Dim paymentContactID = DLookup("fldPaymentContactID", "tblPayment", "fldPaymentID = @p0", New SqlParameter("@p0", paymentID))
                    If Not ContainsKey(ContactID_Key) Then
                        Add(ContactID_Key, paymentContactID)
                    End If
                End If
            Case ProjectPortalIDs_Key
                Dim prodjectID = DLookup("fldProjectID", "tblProject", "PortalID = @p0", New SqlParameter("@p0", id))
                If prodjectID = 0 Then
                    Throw New ArgumentException("Could not find ProjectID for portal id: " & id)
                Else
                    ' As with payments, these Adds are unguarded and expect both project keys to
                    ' be absent.
                    Add(ProjectPortalIDs_Key, New Integer() {id})
                    Add(ProjectID_Key, prodjectID)
                    Dim projectContactID = DLookup("fldProjectContactID", "tblProject", "fldProjectID = @p0", New SqlParameter("@p0", prodjectID))
                    If Not ContainsKey(ContactID_Key) Then
                        Add(ContactID_Key, projectContactID)
                    End If
                End If
            Case FilePortalID_Key

                'This will be trigger if file came from externaly(portal) ot internally but section
                Dim documentID = DLookup("fldDocumentID", "tblDocuments", "PortalID = @p0", New SqlParameter("@p0", id))
                ' The portal ID is stored as a one-element array whether or not a document is
                ' found.
                If Not ContainsKey(FilePortalID_Key) Then
                    Add(FilePortalID_Key, New Integer() {id})
                End If


                'This section will be trigerr only when file client came from internaly(UI) 
                If documentID <> 0 Then
                    If Not ContainsKey(DocumentIDs_Key) Then
                        Add(DocumentIDs_Key, New Object() {documentID})
                    End If

                    ' The contact ID for the file comes from the document's fldDocumentCompanyID
                    ' column.
                    Dim docContactID = DLookup("fldDocumentCompanyID", "tblDocuments", "fldDocumentID = @p0", New SqlParameter("@p0", documentID))
                    Dim docFileName = DLookup("fldDocumentFileName", "tblDocuments", "fldDocumentID = @p0", New SqlParameter("@p0", documentID))
                    If Not ContainsKey(ContactID_Key) Then
                        Add(ContactID_Key, docContactID)
                    End If

                    If Not String.IsNullOrWhiteSpace(CStr(docFileName)) Then
                        If Not ContainsKey(DocumentFileNamesKey) Then
                            ' A Nothing placeholder is added first and only a Nothing value is
                            ' replaced, so a non-null file-name list supplied by the caller is
                            ' kept.
                            Add(DocumentFileNamesKey, Nothing)
                        End If
                        If Me(DocumentFileNamesKey) Is Nothing Then
                            Me(DocumentFileNamesKey) = New String() {CStr(docFileName)}
                        End If
                    End If
                Else
                    ' With no document for this portal ID, the recipient can only come from a
                    ' seeded portal_user_id, so its absence throws.
                    If Not ContainsKey(PortalID_Key) Then
                        'Will be triggered if file does not exist on portal and requires contactID to send message
                        Throw New ArgumentException("Could not fild Document with PortalID : " & id & vbNewLine & "If file does not exist on portal, contactID must be passed into parameters")
                    End If

                    ' Queries with the stored portal_user_id value, not id, using the same
                    ' contact-then-employee fallback as the portal_user_id branch.
                    Dim cid = CInt(DLookup("ContactID", "ContactInformation", "PortalUserID = @p0", New SqlParameter("@p0", Me(PortalID_Key))))

                    If cid = 0 Then
                        cid = CInt(DLookup("fldEmployeeID", "tblEmployees", "fldPortalUserID = @p0", New SqlParameter("@p0", Me(PortalID_Key))))
                        If cid = 0 Then
                            Throw New Exception("Could not find Contact or employee with PortalID: " & Me(PortalID_Key))
                        Else
                            If Not ContainsKey(EmployeeID_Key) Then
                                Add(EmployeeID_Key, cid)
                            End If
                        End If
                    Else
                        If Not ContainsKey(ContactID_Key) Then
                            Add(ContactID_Key, cid)
                        End If
                    End If


                End If
            Case SchedulePortalID_Key
                ' The schedule is matched on its PortalRequestID column rather than a PortalID
                ' column.
                Dim schedID = DLookup("fldScheduleID", "tblSchedule", "PortalRequestID = @p0", New SqlParameter("@p0", id))
                If schedID = 0 Then
                    Throw New ArgumentException("Could not find scheduleID for portal id: " & id)
                Else
                    If Not ContainsKey(ScheduleID_Key) Then
                        Add(ScheduleID_Key, schedID)
                    End If
                    Dim scheduleContactID = DLookup("fldScheduleContactID", "tblSchedule", "fldScheduleID = @p0", New SqlParameter("@p0", schedID))
                    If Not ContainsKey(ContactID_Key) Then
                        Add(ContactID_Key, scheduleContactID)
                    End If
                End If
            Case InvoiceIDs_Key
                'This one doesn't resolve, it policly adds in listed data while resolving
                Add(InvoiceIDs_Key, New Integer() {id})
                If Not ContainsKey(ContactID_Key) Then
                    Add(ContactID_Key, GetInvoiceContactID(id))
                End If
            Case InvoiceNumber_Key
                ' Here id is the invoice number: 1001 finds the row whose fldInvoiceNumber is 1001
                ' and uses its fldInvoiceID.
                Dim invoiceID = DLookup("fldInvoiceID", "tblInvoice", "fldInvoiceNumber = @p0", New SqlParameter("@p0", id))
                If invoiceID = 0 Then
                    Throw New ArgumentException("Could not find invoiceID for invoice_number: " & id)
                Else
                    If Not ContainsKey(InvoiceIDs_Key) Then
                        Add(InvoiceIDs_Key, New Object() {invoiceID})
                    End If
                    If Not ContainsKey(ContactID_Key) Then
                        Add(ContactID_Key, GetInvoiceContactID(CInt(invoiceID)))
                    End If
                End If
            Case ScheduleID_Key
                'doesnt resolve 
                Add(ScheduleID_Key, id)
                Dim scheduleContactID = DLookup("fldScheduleContactID", "tblSchedule", "fldScheduleID = @p0", New SqlParameter("@p0", id))
                If Not ContainsKey(ContactID_Key) Then
                    Add(ContactID_Key, scheduleContactID)
                End If
            Case DocumentIDs_Key
                ' Stored as a one-element Integer array; the contact again comes from
                ' fldDocumentCompanyID.
                Add(DocumentIDs_Key, New Integer() {id})
                Dim docContactID = DLookup("fldDocumentCompanyID", "tblDocuments", "fldDocumentID = @p0", New SqlParameter("@p0", id))
                If Not ContainsKey(ContactID_Key) Then
                    Add(ContactID_Key, docContactID)
                End If
            Case ProjectID_Key
                Add(ProjectID_Key, id)
                Dim projectContactID = DLookup("fldProjectContactID", "tblProject", "fldProjectID = @p0", New SqlParameter("@p0", id))
                If Not ContainsKey(ContactID_Key) Then
                    Add(ContactID_Key, projectContactID)
                End If
            Case ContactID_Key
                ' A contact already present is kept; the passed id is then ignored.
                If Not ContainsKey(ContactID_Key) Then
                    Add(ContactID_Key, id)
                End If
            Case EmployeeID_Key
                ' Only the ID is stored; the employee's address is fetched in the single-employee
                ' step below.
                Add(EmployeeID_Key, id)
            Case PaymentID_Key
                ' Adds no contact or employee, so the check after the Select throws unless one of
                ' those keys was seeded.
                Add(PaymentID_Key, id)

        End Select

        ' Every path, including unmatched types, must end with a contact, an employee or an
        ' employee list so that a recipient can be derived.
        If (Not ContainsKey(ContactID_Key)) AndAlso (Not ContainsKey(EmployeeID_Key)) AndAlso Not ContainsKey(EmployeeIDs_Key) Then
            'If it hasn't been fetched yet, throw exception
            Throw New KeyNotFoundException("Could not find a contactID or employeeID from ID: " & id & " of type: " & id_type)
        End If


        ' An employee list takes precedence over a single employee ID when both are present.
        If ContainsKey(EmployeeIDs_Key) Then
            'find employee email of multiple employees
            Dim employeeEmails = New List(Of String)

            ' The stored value must be enumerable with items convertible to Integer; each ID opens
            ' its own EmployeeManager, which is disposed before the next.
            For Each eid As Integer In Me(EmployeeIDs_Key)
                Using EM As New EmployeeManager(eid)
                    ' The first item's EmailAddress goes through GetEmail before being collected.
                    employeeEmails.Add(GetEmail(EM(0).EmailAddress))
                End Using
            Next

            ' Recipients supplied by the caller are kept; the collected addresses are then unused.
            If Not ContainsKey(EmailTo_Key) Then
                Add(EmailTo_Key, employeeEmails.ToArray())
            End If
        ElseIf ContainsKey(EmployeeID_Key) Then
            'find employee email of single employee
            Dim eid = CInt(Me(EmployeeID_Key))
            Using EM As New EmployeeManager(eid)
                If Not ContainsKey(EmailTo_Key) Then
                    ' Stores a single string here, whereas the employee-list branch stores a
                    ' string array.
                    Add(EmailTo_Key, GetEmail(EM(0).EmailAddress))
                End If
            End Using
        End If

        If ContainsKey(ContactID_Key) Then
            If Not ContainsKey(CompanyID_Key) Then
                ' The company ID is derived from the contact only when not already supplied.
                Add(CompanyID_Key, GetContactCompanyID(CInt(Me(ContactID_Key))))
            End If
            ' The contact's address is used only if no recipient was set earlier and it is not
            ' empty after GetEmail, so a contact without an address leaves email_to absent.
            If Not ContainsKey(EmailTo_Key) AndAlso Not String.IsNullOrEmpty(GetEmail(GetContactEmail(CInt(Me(ContactID_Key))))) Then
                Add(EmailTo_Key, GetEmail(GetContactEmail(CInt(Me(ContactID_Key)))))
            End If
        End If
    End Sub

End Class
