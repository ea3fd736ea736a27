' Wraps one ESignatureInfo record as a ManagedDTO and exposes each stored column as a property.
' Each getter re-reads the record and keeps the value in a private backing field. Each setter
' writes through only when the value differs and a record is wrapped, then sets HasChanged and,
' for every column except ESignTemplateID and Hidden, a Major ChangeSeverity. Several columns hold
' JSON text, which Signatures, Viewers, EmailRecipients, Consentors and Declinee parse with
' Newtonsoft.Json and parse again only when the text changes. HandleJobParameters applies one
' status notification: it moves its times to local time, merges the user-action lists, and
' advances the status by a precedence read from WorkSpaceESignStatusInformation attributes on
' ESignStatus members. Dispose releases the record, after which getters return their last cached
' values and setters do nothing.
Imports Newtonsoft.Json
Imports PortalService.ServiceModel

Partial Public Class ESignInformation
    Inherits ManagedDTO
#Region "Backing Fields"
    ''' <summary>
    ''' Cached record ID used by ObjectID; 0 means it has not been read yet, so while the record's
    ''' own ID is 0 it is read again on every access.
    ''' </summary>
    Private _identity As Integer = 0

    Private __ESignatureInfo As ESignatureInfo
    ''' <summary>
    ''' Typed handle on the wrapped record. Every column property reads and writes through it, and
    ''' while it is Nothing the getters return whatever their backing field last held.
    ''' </summary>
    Public Property _ESignatureInfo As ESignatureInfo
        Get
            Return __ESignatureInfo
        End Get
        Set(value As ESignatureInfo)
            __ESignatureInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Untyped view of the same record that ManagedDTO works with. The setter converts the Object
    ''' to ESignatureInfo implicitly, so any value other than an ESignatureInfo or Nothing fails
    ''' that conversion at run time. ESignTemplateID and Hidden reach the record through this
    ''' Object, so their member access is late bound.
    ''' </summary>
    Public Overrides Property DataSource As Object
        Get
            Return _ESignatureInfo
        End Get
        Set(value As Object)
            _ESignatureInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Identity, ReferenceID and ObjectID all report the same cached ID.
    ''' </summary>
    Public Overrides ReadOnly Property Identity As Integer
        Get
            Return ObjectID
        End Get
    End Property

    ''' <summary>
    ''' The setter discards its value; the ID comes only from the wrapped record.
    ''' </summary>
    Public Property ReferenceID As Integer
        Get
            Return ObjectID
        End Get
        Set(value As Integer)
            ' do nothing
        End Set
    End Property

    Private Property _contactID As Integer
        Get
            Return __contactID
        End Get
        Set(value As Integer)
            __contactID = value
        End Set
    End Property
    Private __contactID As Integer
    ''' <summary>
    ''' Pattern shared by the column properties below. The getter copies the record's column into
    ''' the backing field (here through nz with 0 as its second argument), so the last value
    ''' survives the record being released. The setter compares against the current getter value,
    ''' writes to the record only when they differ and a record is wrapped, then flags the object as
    ''' changed with Major severity. An assignment made while no record is wrapped is dropped and
    ''' leaves the backing field untouched.
    ''' </summary>
    Public Property ContactID As Integer
        Get
            If _ESignatureInfo IsNot Nothing Then
                _contactID = nz(_ESignatureInfo.ContactID, 0)
            End If
            Return _contactID
        End Get
        Set(value As Integer)
            If ContactID <> value AndAlso _ESignatureInfo IsNot Nothing Then
                _ESignatureInfo.ContactID = value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    Private Property _documentID As Integer
        Get
            Return __documentID
        End Get
        Set(value As Integer)
            __documentID = value
        End Set
    End Property
    Private __documentID As Integer
    Public Property DocumentID As Integer
        Get
            If _ESignatureInfo IsNot Nothing Then
                _documentID = nz(_ESignatureInfo.DocumentID, 0)
            End If
            Return _documentID
        End Get
        Set(value As Integer)
            If DocumentID <> value AndAlso _ESignatureInfo IsNot Nothing Then
                _ESignatureInfo.DocumentID = value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    ''' <summary>
    ''' True only for positive IDs, so both 0 and negative values count as no document;
    ''' HasDocumentYear, HasDocumentCategory, HasDocumentProject and HasESignatureID follow the same
    ''' rule.
    ''' </summary>
    Public ReadOnly Property HasDocument As Boolean
        Get
            Return DocumentID > 0
        End Get
    End Property

    Private Property _documentYear As Integer
        Get
            Return __documentYear
        End Get
        Set(value As Integer)
            __documentYear = value
        End Set
    End Property
    Private __documentYear As Integer
    Public Property DocumentYear As Integer
        Get
            If _ESignatureInfo IsNot Nothing Then
                _documentYear = nz(_ESignatureInfo.DocumentYear, 0)
            End If
            Return _documentYear
        End Get
        Set(value As Integer)
            If DocumentYear <> value AndAlso _ESignatureInfo IsNot Nothing Then
                _ESignatureInfo.DocumentYear = value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    Public ReadOnly Property HasDocumentYear As Boolean
        Get
            Return DocumentYear > 0
        End Get
    End Property

    Private Property _categoryID As Integer
        Get
            Return __categoryID
        End Get
        Set(value As Integer)
            __categoryID = value
        End Set
    End Property
    Private __categoryID As Integer
    Public Property DocumentCategoryID As Integer
        Get
            If _ESignatureInfo IsNot Nothing Then
                _categoryID = nz(_ESignatureInfo.DocumentCategoryID, 0)
            End If
            Return _categoryID
        End Get
        Set(value As Integer)
            If DocumentCategoryID <> value AndAlso _ESignatureInfo IsNot Nothing Then
                _ESignatureInfo.DocumentCategoryID = value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    Public ReadOnly Property HasDocumentCategory As Boolean
        Get
            Return DocumentCategoryID > 0
        End Get
    End Property

    Private Property _projectID As Integer
        Get
            Return __projectID
        End Get
        Set(value As Integer)
            __projectID = value
        End Set
    End Property
    Private __projectID As Integer
    Public Property DocumentProjectID As Integer
        Get
            If _ESignatureInfo IsNot Nothing Then
                _projectID = nz(_ESignatureInfo.DocumentProjectID, 0)
            End If
            Return _projectID
        End Get
        Set(value As Integer)
            If DocumentProjectID <> value AndAlso _ESignatureInfo IsNot Nothing Then
                _ESignatureInfo.DocumentProjectID = value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    Public ReadOnly Property HasDocumentProject As Boolean
        Get
            Return DocumentProjectID > 0
        End Get
    End Property

    Private Property _esignatureID As Integer
        Get
            Return __esignatureID
        End Get
        Set(value As Integer)
            __esignatureID = value
        End Set
    End Property
    Private __esignatureID As Integer
    Public Property ESignatureID As Integer
        Get
            If _ESignatureInfo IsNot Nothing Then
                _esignatureID = nz(_ESignatureInfo.ESignatureID, 0)
            End If
            Return _esignatureID
        End Get
        Set(value As Integer)
            If ESignatureID <> value AndAlso _ESignatureInfo IsNot Nothing Then
                _ESignatureInfo.ESignatureID = value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    Public ReadOnly Property HasESignatureID As Boolean
        Get
            Return ESignatureID > 0
        End Get
    End Property

    Private Property _esignatureStatus As ESignStatus
        Get
            Return __esignatureStatus
        End Get
        Set(value As ESignStatus)
            __esignatureStatus = value
        End Set
    End Property
    Private __esignatureStatus As ESignStatus
    ''' <summary>
    ''' Both Precedence and StatusDescription come from the WorkSpaceESignStatusInformation
    ''' attribute on the enum member that matches this value.
    ''' </summary>
    Public Property ESignatureStatus As ESignStatus
        Get
            If _ESignatureInfo IsNot Nothing Then
                ' The record's status passes through nz with 0 as its second argument before being
                ' cached.
                _esignatureStatus = nz(_ESignatureInfo.ESignatureStatus, 0)
            End If
            Return _esignatureStatus
        End Get
        Set(value As ESignStatus)
            If ESignatureStatus <> value AndAlso _ESignatureInfo IsNot Nothing Then
                _ESignatureInfo.ESignatureStatus = value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    Public ReadOnly Property StatusDescription As String
        Get
            ' Finds the enum member by its name through reflection and reads its
            ' WorkSpaceESignStatusInformation attribute, which carries the display Description.
            Dim sn As WorkSpaceESignStatusInformation() = ESignatureStatus.GetType().GetField(ESignatureStatus.ToString()).GetCustomAttributes(GetType(WorkSpaceESignStatusInformation), False)
            Dim extra = ""
            ' The suffix marks a Downloaded status that also has a stored signed copy. For a
            ' Description D with SignedDocumentID 12 the result is "D (Downloaded)"; with
            ' SignedDocumentID 0 it is just "D".
            If ESignatureStatus = ESignStatus.Downloaded AndAlso SignedDocumentID > 0 Then
                extra = " (Downloaded)"
            End If
            If sn.Length > 0 Then
                Return sn(0).Description & extra
            Else
                ' Without the attribute the enum member's name is returned and the suffix is
                ' dropped, even for Downloaded.
                Return ESignatureStatus.ToString
            End If
        End Get
    End Property

    ''' <summary>
    ''' Rank used by HandleJobParameters to decide whether an incoming status may replace this one.
    ''' </summary>
    Public ReadOnly Property Precedence As Integer
        Get
            Return GetESignatureStatusPrecedence(ESignatureStatus)
        End Get
    End Property

    Private Property _sentDate As DateTime
        Get
            Return __sentDate
        End Get
        Set(value As DateTime)
            __sentDate = value
        End Set
    End Property
    Private __sentDate As DateTime
    ''' <summary>
    ''' Passes DateTime.MinValue as nz's second argument, as LastNotificationDate and DeclinedTime
    ''' also do.
    ''' </summary>
    Public Property SentDate As DateTime
        Get
            If _ESignatureInfo IsNot Nothing Then
                _sentDate = nz(_ESignatureInfo.SentDate, DateTime.MinValue)
            End If
            Return _sentDate
        End Get
        Set(value As DateTime)
            If SentDate <> value AndAlso _ESignatureInfo IsNot Nothing Then
                _ESignatureInfo.SentDate = value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    Private Property _documentName As String
        Get
            Return __documentName
        End Get
        Set(value As String)
            __documentName = value
        End Set
    End Property
    Private __documentName As String
    Public Property DocumentName As String
        Get
            If _ESignatureInfo IsNot Nothing Then
                _documentName = nz(_ESignatureInfo.DocumentName, "")
            End If
            Return _documentName
        End Get
        Set(value As String)
            ' VB string comparison treats Nothing and "" as equal, so assigning "" to an empty
            ' name neither writes nor flags a change.
            If DocumentName <> value AndAlso _ESignatureInfo IsNot Nothing Then
                _ESignatureInfo.DocumentName = value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    Private Property _lastNotificationDate As DateTime
        Get
            Return __lastNotificationDate
        End Get
        Set(value As DateTime)
            __lastNotificationDate = value
        End Set
    End Property
    Private __lastNotificationDate As DateTime
    ''' <summary>
    ''' HandleJobParameters only ever moves this value forward in time.
    ''' </summary>
    Public Property LastNotificationDate As DateTime
        Get
            If _ESignatureInfo IsNot Nothing Then
                _lastNotificationDate = nz(_ESignatureInfo.LastNotificationDate, DateTime.MinValue)
            End If
            Return _lastNotificationDate
        End Get
        Set(value As DateTime)
            If LastNotificationDate <> value AndAlso _ESignatureInfo IsNot Nothing Then
                _ESignatureInfo.LastNotificationDate = value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    Private Property _contactName As String
        Get
            Return __contactName
        End Get
        Set(value As String)
            __contactName = value
        End Set
    End Property
    Private __contactName As String
    Public Property ContactName As String
        Get
            If _ESignatureInfo IsNot Nothing Then
                _contactName = nz(_ESignatureInfo.ContactName, "")
            End If
            Return _contactName
        End Get
        Set(value As String)
            If Me.ContactName <> value AndAlso _ESignatureInfo IsNot Nothing Then
                _ESignatureInfo.ContactName = value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    Private Property _declined As Boolean
        Get
            Return __declined
        End Get
        Set(value As Boolean)
            __declined = value
        End Set
    End Property
    Private __declined As Boolean
    ''' <summary>
    ''' Set by HandleJobParameters when a Declined notification arrives, together with
    ''' DeclinedReason and DeclinedTime.
    ''' </summary>
    Public Property Declined As Boolean
        Get
            If _ESignatureInfo IsNot Nothing Then
                _declined = nz(_ESignatureInfo.Declined, False)
            End If
            Return _declined
        End Get
        Set(value As Boolean)
            If Declined <> value AndAlso _ESignatureInfo IsNot Nothing Then
                _ESignatureInfo.Declined = value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    Private Property _emailSent As Boolean
        Get
            Return __emailSent
        End Get
        Set(value As Boolean)
            __emailSent = value
        End Set
    End Property
    Private __emailSent As Boolean
    Public Property EmailSent As Boolean
        Get
            If _ESignatureInfo IsNot Nothing Then
                _emailSent = nz(_ESignatureInfo.EmailSent, False)
            End If
            Return _emailSent
        End Get
        Set(value As Boolean)
            If EmailSent <> value AndAlso _ESignatureInfo IsNot Nothing Then
                _ESignatureInfo.EmailSent = value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    Private Property _declinedReason As String
        Get
            Return __declinedReason
        End Get
        Set(value As String)
            __declinedReason = value
        End Set
    End Property
    Private __declinedReason As String
    Public Property DeclinedReason As String
        Get
            If _ESignatureInfo IsNot Nothing Then
                _declinedReason = nz(_ESignatureInfo.DeclinedReason, "")
            End If
            Return _declinedReason
        End Get
        Set(value As String)
            If DeclinedReason <> value AndAlso _ESignatureInfo IsNot Nothing Then
                _ESignatureInfo.DeclinedReason = value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    Private Property _declinedTime As DateTime
        Get
            Return __declinedTime
        End Get
        Set(value As DateTime)
            __declinedTime = value
        End Set
    End Property
    Private __declinedTime As DateTime
    ''' <summary>
    ''' Filled from the notification time, converted to local time, when the status is Declined.
    ''' </summary>
    Public Property DeclinedTime() As DateTime
        Get
            If _ESignatureInfo IsNot Nothing Then
                _declinedTime = nz(_ESignatureInfo.DeclinedTime, DateTime.MinValue)
            End If
            Return _declinedTime
        End Get
        Set(value As DateTime)
            If value <> DeclinedTime AndAlso _ESignatureInfo IsNot Nothing Then
                _ESignatureInfo.DeclinedTime = value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    Private Property _signedBy As String
        Get
            Return __signedBy
        End Get
        Set(value As String)
            __signedBy = value
        End Set
    End Property
    Private __signedBy As String
    ''' <summary>
    ''' JSON array text of the signers. "[]" is passed to nz both when reading the record and again
    ''' on return, and "[]" parses to an empty list, so Signatures and SignaturesCount then give
    ''' zero.
    ''' </summary>
    Public Property SignedBy As String
        Get
            If _ESignatureInfo IsNot Nothing Then
                _signedBy = nz(_ESignatureInfo.SignedBy, "[]")
            End If
            Return nz(_signedBy, "[]")
        End Get
        Set(value As String)
            If value <> SignedBy AndAlso _ESignatureInfo IsNot Nothing Then
                _ESignatureInfo.SignedBy = value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    Private Property _viewedBy As String
        Get
            Return __viewedBy
        End Get
        Set(value As String)
            __viewedBy = value
        End Set
    End Property
    Private __viewedBy As String
    ''' <summary>
    ''' Unlike SignedBy, the return value does not pass through nz a second time, so if no record
    ''' has ever been wrapped it returns the backing field's initial Nothing.
    ''' </summary>
    Public Property ViewedBy As String
        Get
            If _ESignatureInfo IsNot Nothing Then
                _viewedBy = nz(_ESignatureInfo.ViewedBy, "[]")
            End If
            Return _viewedBy
        End Get
        Set(value As String)
            If value <> ViewedBy AndAlso _ESignatureInfo IsNot Nothing Then
                _ESignatureInfo.ViewedBy = value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    Private Property _consented As String
        Get
            Return __consented
        End Get
        Set(value As String)
            __consented = value
        End Set
    End Property
    Private __consented As String
    Public Property Consented As String
        Get
            If _ESignatureInfo IsNot Nothing Then
                _consented = nz(_ESignatureInfo.Consented, "[]")
            End If
            Return _consented
        End Get
        Set(value As String)
            If value <> Consented AndAlso _ESignatureInfo IsNot Nothing Then
                _ESignatureInfo.Consented = value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    Private Property _inactive As Boolean
        Get
            Return __inactive
        End Get
        Set(value As Boolean)
            __inactive = value
        End Set
    End Property
    Private __inactive As Boolean
    Public Property Inactive As Boolean
        Get
            If _ESignatureInfo IsNot Nothing Then
                ' Set when an Inactive notification arrives; IsActive reports the opposite.
                _inactive = nz(_ESignatureInfo.Inactive, False)
            End If
            Return _inactive
        End Get
        Set(value As Boolean)
            If value <> Inactive AndAlso _ESignatureInfo IsNot Nothing Then
                _ESignatureInfo.Inactive = value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    Private Property _expired As Boolean
        Get
            Return __expired
        End Get
        Set(value As Boolean)
            __expired = value
        End Set
    End Property
    Private __expired As Boolean
    Public Property Expired As Boolean
        Get
            If _ESignatureInfo IsNot Nothing Then
                _expired = nz(_ESignatureInfo.Expired, False)
            End If
            Return _expired
        End Get
        Set(value As Boolean)
            If value <> Expired AndAlso _ESignatureInfo IsNot Nothing Then
                _ESignatureInfo.Expired = value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    Private Property _declinedBy As String
        Get
            Return __declinedBy
        End Get
        Set(value As String)
            __declinedBy = value
        End Set
    End Property
    Private __declinedBy As String
    ''' <summary>
    ''' Holds a single JSON object rather than an array and is parsed by Declinee. Its value is read
    ''' from the record through nz with "" as the second argument, not "[]".
    ''' </summary>
    Public Property DeclinedBy As String
        Get
            If _ESignatureInfo IsNot Nothing Then
                _declinedBy = nz(_ESignatureInfo.DeclinedBy, "")
            End If
            Return _declinedBy
        End Get
        Set(value As String)
            If value <> DeclinedBy AndAlso _ESignatureInfo IsNot Nothing Then
                _ESignatureInfo.DeclinedBy = value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    Private Property _completed As Boolean
        Get
            Return __completed
        End Get
        Set(value As Boolean)
            __completed = value
        End Set
    End Property
    Private __completed As Boolean
    Public Property Completed As Boolean
        Get
            If _ESignatureInfo IsNot Nothing Then
                _completed = nz(_ESignatureInfo.Completed, False)
            End If
            Return _completed
        End Get
        Set(value As Boolean)
            If value <> Completed AndAlso _ESignatureInfo IsNot Nothing Then
                _ESignatureInfo.Completed = value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    Private Property _emailedTo As String
        Get
            Return __emailedTo
        End Get
        Set(value As String)
            __emailedTo = value
        End Set
    End Property
    Private __emailedTo As String
    ''' <summary>
    ''' JSON array of email recipients; HandleJobParameters appends at most one recipient per
    ''' notification and writes the whole list back.
    ''' </summary>
    Public Property EmailedTo As String
        Get
            If _ESignatureInfo IsNot Nothing Then
                _emailedTo = nz(_ESignatureInfo.EmailedTo, "[]")
            End If
            Return _emailedTo
        End Get
        Set(value As String)
            If value <> EmailedTo AndAlso _ESignatureInfo IsNot Nothing Then
                _ESignatureInfo.EmailedTo = value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    Private Property _signerCount As Integer
        Get
            Return __signerCount
        End Get
        Set(value As Integer)
            __signerCount = value
        End Set
    End Property
    Private __signerCount As Integer
    ''' <summary>
    ''' Expected number of signers, taken from the notification's signer_count. It is compared with
    ''' SignaturesCount to decide whether a Downloaded status counts as complete.
    ''' </summary>
    Public Property SignerCount As Integer
        Get
            If _ESignatureInfo IsNot Nothing Then
                _signerCount = nz(_ESignatureInfo.SignerCount, 0)
            End If
            Return nz(_signerCount, 0)
        End Get
        Set(value As Integer)
            If value <> SignerCount AndAlso _ESignatureInfo IsNot Nothing Then
                _ESignatureInfo.SignerCount = value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property
    ''' <summary>
    ''' Counts the parsed entries, so a read parses SignedBy again whenever its text has changed.
    ''' </summary>
    Public ReadOnly Property SignaturesCount As Integer
        Get
            Return Signatures.Count
        End Get
    End Property

    Private Property _signatures As List(Of ESignatureUserActionObject)
        Get
            Return __signatures
        End Get
        Set(value As List(Of ESignatureUserActionObject))
            __signatures = value
        End Set
    End Property
    Private __signatures As List(Of ESignatureUserActionObject)
    Private Property _signaturesLast As String
        Get
            Return __signaturesLast
        End Get
        Set(value As String)
            __signaturesLast = value
        End Set
    End Property
    Private __signaturesLast As String
    ''' <summary>
    ''' Parses SignedBy on first use and keeps the result until SignedBy's text differs from the
    ''' text last parsed. The returned list is the cached instance, so editing it does not change
    ''' SignedBy unless the list is serialized back.
    ''' </summary>
    Public ReadOnly Property Signatures As List(Of ESignatureUserActionObject)
        Get
            ' Because VB treats Nothing and "" as equal in this comparison, the Is Nothing test is
            ' what forces the first parse.
            If _signatures Is Nothing OrElse _signaturesLast <> SignedBy Then
                _signaturesLast = SignedBy
                _signatures = JsonConvert.DeserializeObject(Of List(Of ESignatureUserActionObject))(SignedBy)
            End If
            Return _signatures
        End Get
    End Property
    Public ReadOnly Property ViewersCount As Integer
        Get
            Return Viewers.Count
        End Get
    End Property
    Private Property _viewers As List(Of ESignatureUserActionObject)
        Get
            Return __viewers
        End Get
        Set(value As List(Of ESignatureUserActionObject))
            __viewers = value
        End Set
    End Property
    Private __viewers As List(Of ESignatureUserActionObject)
    Private Property _viewersLast As String
        Get
            Return __viewersLast
        End Get
        Set(value As String)
            __viewersLast = value
        End Set
    End Property
    Private __viewersLast As String
    Public ReadOnly Property Viewers As List(Of ESignatureUserActionObject)
        Get
            ' Same caching rule as Signatures, keyed on the ViewedBy text.
            If _viewers Is Nothing OrElse _viewersLast <> ViewedBy Then
                _viewersLast = ViewedBy
                _viewers = JsonConvert.DeserializeObject(Of List(Of ESignatureUserActionObject))(ViewedBy)
            End If
            Return _viewers
        End Get
    End Property

    Public ReadOnly Property EmailRecipientsCount As Integer
        Get
            Return EmailRecipients.Count
        End Get
    End Property
    Private Property _emailRecipients As List(Of ESignatureUserActionObject)
        Get
            Return __emailRecipients
        End Get
        Set(value As List(Of ESignatureUserActionObject))
            __emailRecipients = value
        End Set
    End Property
    Private __emailRecipients As List(Of ESignatureUserActionObject)
    Private Property _emailRecipientsLast As String
        Get
            Return __emailRecipientsLast
        End Get
        Set(value As String)
            __emailRecipientsLast = value
        End Set
    End Property
    Private __emailRecipientsLast As String
    Public ReadOnly Property EmailRecipients As List(Of ESignatureUserActionObject)
        Get
            ' Same caching rule, keyed on EmailedTo. HandleJobParameters adds to this cached list
            ' directly and then serializes it back into EmailedTo.
            If _emailRecipients Is Nothing OrElse _emailRecipientsLast <> EmailedTo Then
                _emailRecipientsLast = EmailedTo
                _emailRecipients = JsonConvert.DeserializeObject(Of List(Of ESignatureUserActionObject))(EmailedTo)
            End If
            Return _emailRecipients
        End Get
    End Property

    Public ReadOnly Property ConsentorCount As Integer
        Get
            Return Consentors.Count
        End Get
    End Property
    Private Property _consentors As List(Of ESignatureUserActionObject)
        Get
            Return __consentors
        End Get
        Set(value As List(Of ESignatureUserActionObject))
            __consentors = value
        End Set
    End Property
    Private __consentors As List(Of ESignatureUserActionObject)
    Private Property _consentorsLast As String
        Get
            Return __consentorsLast
        End Get
        Set(value As String)
            __consentorsLast = value
        End Set
    End Property
    Private __consentorsLast As String
    Public ReadOnly Property Consentors As List(Of ESignatureUserActionObject)
        Get
            ' Same caching rule, keyed on the Consented text.
            If _consentors Is Nothing OrElse _consentorsLast <> Consented Then
                _consentorsLast = Consented
                _consentors = JsonConvert.DeserializeObject(Of List(Of ESignatureUserActionObject))(Consented)
            End If
            Return _consentors
        End Get
    End Property

    Private Property _declinee As ESignatureUserActionObject
        Get
            Return __declinee
        End Get
        Set(value As ESignatureUserActionObject)
            __declinee = value
        End Set
    End Property
    Private __declinee As ESignatureUserActionObject
    Private Property _declineeLast As String
        Get
            Return __declineeLast
        End Get
        Set(value As String)
            __declineeLast = value
        End Set
    End Property
    Private __declineeLast As String
    Public ReadOnly Property Declinee As ESignatureUserActionObject
        Get
            ' Parses one object rather than a list, keyed on the DeclinedBy text.
            If _declinee Is Nothing OrElse _declineeLast <> DeclinedBy Then
                _declineeLast = DeclinedBy
                _declinee = JsonConvert.DeserializeObject(Of ESignatureUserActionObject)(DeclinedBy)
            End If
            Return _declinee
        End Get
    End Property

    Private Property _signedDocumentID As Integer
        Get
            Return __signedDocumentID
        End Get
        Set(value As Integer)
            __signedDocumentID = value
        End Set
    End Property
    Private __signedDocumentID As Integer
    ''' <summary>
    ''' A positive value adds the " (Downloaded)" suffix in StatusDescription when the status is
    ''' Downloaded.
    ''' </summary>
    Public Property SignedDocumentID As Integer
        Get
            If _ESignatureInfo IsNot Nothing Then
                _signedDocumentID = nz(_ESignatureInfo.SignedDocumentID, 0)
            End If
            Return _signedDocumentID
        End Get
        Set(value As Integer)
            If value <> SignedDocumentID AndAlso _ESignatureInfo IsNot Nothing Then
                _ESignatureInfo.SignedDocumentID = value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    Private Property _sentBy As Integer
        Get
            Return __sentBy
        End Get
        Set(value As Integer)
            __sentBy = value
        End Set
    End Property
    Private __sentBy As Integer
    ''' <summary>
    ''' Employee key that EmployeeName looks up.
    ''' </summary>
    Public Property SentBy As Integer
        Get
            If _ESignatureInfo IsNot Nothing Then
                _sentBy = nz(_ESignatureInfo.SentBy, 0)
            End If
            Return _sentBy
        End Get
        Set(value As Integer)
            If value <> SentBy AndAlso _ESignatureInfo IsNot Nothing Then
                _ESignatureInfo.SentBy = value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    Private Property _formLetterID As Integer
        Get
            Return __formLetterID
        End Get
        Set(value As Integer)
            __formLetterID = value
        End Set
    End Property
    Private __formLetterID As Integer
    Public Property FormLetterID As Integer
        Get
            If _ESignatureInfo IsNot Nothing Then
                ' Uses -1 as nz's second argument. IsFormLetter only counts positive IDs, so both
                ' 0 and -1 mean the record is not a form letter.
                _formLetterID = nz(_ESignatureInfo.FormLetterID, -1)
            End If
            Return _formLetterID
        End Get
        Set(value As Integer)
            If value <> FormLetterID AndAlso _ESignatureInfo IsNot Nothing Then
                _ESignatureInfo.FormLetterID = value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    Public ReadOnly Property IsFormLetter As Boolean
        Get
            Return FormLetterID > 0
        End Get
    End Property
    Public ReadOnly Property IsActive As Boolean
        Get
            Return Not Inactive
        End Get
    End Property

    Public ReadOnly Property IsComplete As Boolean
        Get
            Return Completed
        End Get
    End Property

    ''' <summary>
    ''' Unlike the column properties above, this property and Hidden go through the late-bound
    ''' DataSource and set HasChanged without raising ChangeSeverity.
    ''' </summary>
    Public Property ESignTemplateID As Integer
        Get
            If Me.DataSource IsNot Nothing Then
                _esignTemplateID = nz(Me.DataSource.ESignTemplateID, 0)
            End If
            Return _esignTemplateID
        End Get
        Set(value As Integer)
            If Me.DataSource IsNot Nothing AndAlso ESignTemplateID <> value Then
                Me.DataSource.ESignTemplateID = value
                HasChanged = True
            End If
        End Set
    End Property

    Private _esignTemplateID As Integer

    Public Property Hidden As Boolean
        Get
            If Me.DataSource IsNot Nothing Then
                _hidden = nz(Me.DataSource.Hidden, False)
            End If
            Return _hidden
        End Get
        Set(value As Boolean)
            If Me.DataSource IsNot Nothing AndAlso Hidden <> value Then
                Me.DataSource.Hidden = value
                HasChanged = True
            End If
        End Set
    End Property

    Private _hidden As Boolean

    ''' <summary>
    ''' Reads the record ID once and keeps it. Once the cached ID is nonzero, assigning a different
    ''' record through DataSource does not change it, and it survives Dispose. Assignments are
    ''' ignored.
    ''' </summary>
    Public Property ObjectID As Integer
        Get
            If _identity = 0 AndAlso _ESignatureInfo IsNot Nothing Then
                _identity = _ESignatureInfo.ID
            End If
            Return _identity
        End Get
        Set(value As Integer)
            ' do nothing
        End Set
    End Property

    Private _employeeName As String = ""

    ''' <summary>
    ''' Looked up through EmployeeManager keyed on SentBy and cached only when exactly one employee
    ''' matches. With zero or several matches it stays empty, and the lookup runs again on the next
    ''' read; the Using block disposes the manager after each lookup.
    ''' </summary>
    Public ReadOnly Property EmployeeName As String
        Get
            If String.IsNullOrEmpty(_employeeName) Then
                Using mgr As New EmployeeManager(Me.SentBy)
                    If mgr.Count = 1 Then
                        _employeeName = mgr(0).FullName
                    End If
                End Using
            End If
            Return _employeeName
        End Get
    End Property

    Public ReadOnly Property SignatureStatusString As String
        Get
            ' Two recorded signatures out of three expected signers gives "2 / 3".
            Return $"{Signatures.Count} / {SignerCount}"
        End Get
    End Property

#End Region

#Region "Constructor"
    ''' <summary>
    ''' Starts with a fresh, empty record so the setters have something to write to.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        DataSource = New ESignatureInfo
    End Sub

    ''' <summary>
    ''' Wraps an existing record. Passing Nothing makes every setter a no-op and leaves every getter
    ''' at its backing field's default.
    ''' </summary>
    Public Sub New(itm As ESignatureInfo)
        MyBase.New()
        Me.DataSource = itm
    End Sub
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Applies one status notification. Every key read here must be present, or the Dictionary
    ''' indexer throws KeyNotFoundException. viewed_by, consented and signed_by hold JSON arrays,
    ''' while declined_by and emailed_to hold either one JSON object or an empty string. The lists
    ''' and SignerCount are stored before the status logic so that the completion check compares the
    ''' new counts.
    ''' </summary>
    Public Sub HandleJobParameters(params As Dictionary(Of String, String), esigID As Integer, statusNote As String)
        Dim viewB As List(Of ESignatureUserActionObject) = JsonConvert.DeserializeObject(Of List(Of ESignatureUserActionObject))(params("viewed_by"))
        Dim consentB As List(Of ESignatureUserActionObject) = JsonConvert.DeserializeObject(Of List(Of ESignatureUserActionObject))(params("consented"))
        Dim signedB As List(Of ESignatureUserActionObject) = JsonConvert.DeserializeObject(Of List(Of ESignatureUserActionObject))(params("signed_by"))
        ' Empty text means the notification carries no decliner, and DeclinedBy later keeps its
        ' stored value.
        Dim declinedB As ESignatureUserActionObject = If(params("declined_by") <> "", JsonConvert.DeserializeObject(Of ESignatureUserActionObject)(params("declined_by")), Nothing)
        Dim emailedT As ESignatureUserActionObject = If(params("emailed_to") <> "", JsonConvert.DeserializeObject(Of ESignatureUserActionObject)(params("emailed_to")), Nothing)
        ' notification_time is a tick count read as UTC; it is moved to local time before being
        ' stored or compared with LastNotificationDate.
        Dim notificationTime As DateTime = New DateTime(Long.Parse(params("notification_time")), DateTimeKind.Utc)
        Dim notificationTimeLocal As DateTime = notificationTime.ToLocalTime

        ESignatureID = esigID
        ' Incoming action times are converted to local time in place, so the stored JSON carries
        ' local times. ToLocalTime treats an Unspecified Kind as UTC and leaves a Local value
        ' unchanged.
        For Each item In viewB
            item.Date = item.Date.ToLocalTime
        Next
        For Each item In consentB
            item.Date = item.Date.ToLocalTime
        Next
        For Each item In signedB
            item.Date = item.Date.ToLocalTime
        Next
        If declinedB IsNot Nothing Then
            declinedB.Date = declinedB.Date.ToLocalTime
        End If
        If emailedT IsNot Nothing Then
            emailedT.Date = emailedT.Date.ToLocalTime
        End If

        ' A stored list is replaced only when it is empty or the incoming list is longer, so a
        ' later notification with fewer entries cannot shrink it. With 2 stored viewers, an
        ' incoming list of 1 is ignored and a list of 3 replaces it; Consented and SignedBy follow
        ' the same rule.
        If String.IsNullOrEmpty(Me.ViewedBy) OrElse JsonConvert.DeserializeObject(Of List(Of ESignatureUserActionObject))(Me.ViewedBy).Count < viewB.Count Then
            Me.ViewedBy = JsonConvert.SerializeObject(viewB, Formatting.None)
        End If
        If String.IsNullOrEmpty(Me.Consented) OrElse JsonConvert.DeserializeObject(Of List(Of ESignatureUserActionObject))(Me.Consented).Count < consentB.Count Then
            Me.Consented = JsonConvert.SerializeObject(consentB, Formatting.None)
        End If
        If String.IsNullOrEmpty(Me.SignedBy) OrElse JsonConvert.DeserializeObject(Of List(Of ESignatureUserActionObject))(Me.SignedBy).Count < signedB.Count Then
            Me.SignedBy = JsonConvert.SerializeObject(signedB, Formatting.None)
        End If
        Me.DeclinedBy = If(declinedB IsNot Nothing, JsonConvert.SerializeObject(declinedB, Formatting.None), Me.DeclinedBy)
        If emailedT IsNot Nothing Then
            Dim existing As List(Of ESignatureUserActionObject) = Me.EmailRecipients
            ' A recipient counts as already present when both FullName and Email match. Otherwise
            ' the entry is appended to the cached EmailRecipients list before the whole list is
            ' written back as JSON.
            If Not existing.Any(Function(x) x.FullName = emailedT.FullName AndAlso x.Email = emailedT.Email) Then
                existing.Add(emailedT)
            End If
            Me.EmailedTo = JsonConvert.SerializeObject(existing, Formatting.None)
        End If
        ' Must be set before the status logic, because Downloaded completion compares
        ' SignaturesCount against it.
        Me.SignerCount = Int32.Parse(params("signer_count"))

        ' esignature_status carries the numeric enum value, and its precedence decides below
        ' whether it replaces the stored status.
        Dim esignStatus As ESignStatus = CType(Int32.Parse(params("esignature_status")), ESignStatus)
        Dim esignPrecedence As Integer = GetESignatureStatusPrecedence(esignStatus)

        Select Case esignStatus
            Case ESignStatus.Downloaded
                ' Completed is set only when the parsed signatures match the expected count: 3 of
                ' 3 completes, while 2 of 3 changes nothing here.
                If Me.SignaturesCount = Me.SignerCount Then
                    Me.Completed = True
                End If
            Case ESignStatus.Declined
                Me.Declined = True
                ' The reason comes from the statusNote argument, not from the parameter
                ' dictionary.
                Me.DeclinedReason = statusNote
                Me.DeclinedTime = notificationTimeLocal
            Case ESignStatus.Expired
                Me.Expired = True
            Case ESignStatus.Inactive '---Inactive: A user consented to this document in a different workspace.
                Me.Inactive = True
            Case Else
                'do nothing
        End Select

        ' Pushing downloaded status from the WebApp - this is used when the User has downloaded a signed document AND skipped renaming it
        If esignStatus = ESignStatus.Downloaded Then
            ' Downloaded replaces the stored status only when every expected signer has signed,
            ' whatever its precedence.
            If Me.SignerCount = Me.SignaturesCount Then
                Me.ESignatureStatus = esignStatus
            End If
        ElseIf esignStatus = ESignStatus.PartiallySigned OrElse esignPrecedence = 0 OrElse esignPrecedence > GetESignatureStatusPrecedence(Me.ESignatureStatus) Then
            ' Any other status is applied when it is PartiallySigned, when its precedence is 0
            ' (which includes members without the attribute), or when it ranks above the stored
            ' status. With a stored precedence of 3, an incoming precedence of 2 is ignored unless
            ' the status is PartiallySigned.
            Me.ESignatureStatus = esignStatus
        End If

        ' DateTime.Compare compares ticks without regard to Kind, and an unset DateTime.MinValue
        ' is earlier than any notification, so the first notification always sets the date.
        If Date.Compare(notificationTimeLocal, Me.LastNotificationDate) > 0 Then
            Me.LastNotificationDate = notificationTimeLocal
        End If
    End Sub

    ''' <summary>
    ''' Reads Precedence from the WorkSpaceESignStatusInformation attribute on the enum member. A
    ''' member without the attribute gets 0, which HandleJobParameters applies unconditionally
    ''' unless the status is Downloaded.
    ''' </summary>
    Public Shared Function GetESignatureStatusPrecedence(esignatureStatus As ESignStatus) As Integer
        Dim sn As WorkSpaceESignStatusInformation() = esignatureStatus.GetType().GetField(esignatureStatus.ToString()).GetCustomAttributes(GetType(WorkSpaceESignStatusInformation), False)
        If sn IsNot Nothing AndAlso sn.Length > 0 Then
            Return sn(0).Precedence
        Else
            Return 0
        End If
    End Function

#End Region

#Region "IDisposable Support"
    ''' <summary>
    ''' Drops the reference to the record on the first call. Afterwards getters return their cached
    ''' backing values, setters do nothing, and ObjectID keeps its cached ID.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            _ESignatureInfo = Nothing
        End If
        disposedValue = True
    End Sub
#End Region

End Class
