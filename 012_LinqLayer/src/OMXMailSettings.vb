' Holds a user's mail import settings and defines the contact key used in its allow and block
' lists. OMXMailSettings is plain state: folder names to read, contact filters, nullable import
' options and category ids, and the date window. Its constructor creates every list empty and sets
' both dates to Utility.NullDate, so a new instance has no null collections. OMXSelectedContact
' compares by ID and Source together, so list lookups such as Contains match entries that were
' created separately.
Imports Newtonsoft.Json

Public Class OMXMailSettings

#Region "Mail Exchange sync helper properties"

    Private _mailSyncEnabled As Boolean
    Public Property MailSyncEnabled() As Boolean
        Get
            Return _mailSyncEnabled
        End Get
        Set(ByVal value As Boolean)
            _mailSyncEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as an empty list, and so do the other list properties. Their setters still accept
    ''' Nothing, so code that replaces a list decides whether readers can see a null.
    ''' </summary>
    Private _inboxFolders As List(Of String)
    Public Property InboxFolders() As List(Of String)
        Get
            Return _inboxFolders
        End Get
        Set(ByVal value As List(Of String))
            _inboxFolders = value
        End Set
    End Property

    Private _sentFolders As List(Of String)
    Public Property SentFolders() As List(Of String)
        Get
            Return _sentFolders
        End Get
        Set(ByVal value As List(Of String))
            _sentFolders = value
        End Set
    End Property

    Private _whitelistContacts As List(Of OMXSelectedContact)
    Public Property WhiteListContacts() As List(Of OMXSelectedContact)
        Get
            Return _whitelistContacts
        End Get
        Set(ByVal value As List(Of OMXSelectedContact))
            _whitelistContacts = value
        End Set
    End Property

    Private _blacklistContacts As List(Of OMXSelectedContact)
    Public Property BlackListContacts() As List(Of OMXSelectedContact)
        Get
            Return _blacklistContacts
        End Get
        Set(ByVal value As List(Of OMXSelectedContact))
            _blacklistContacts = value
        End Set
    End Property

    Private _contactGroups As List(Of Integer)
    Public Property ContactGroups() As List(Of Integer)
        Get
            Return _contactGroups
        End Get
        Set(ByVal value As List(Of Integer))
            _contactGroups = value
        End Set
    End Property

    ''' <summary>
    ''' Nullable, so an unset option stays distinct from an explicit False until a caller applies
    ''' its own default.
    ''' </summary>
    Private _importUnreadEmails As Boolean?
    Public Property ImportUnreadEmails() As Boolean?
        Get
            Return _importUnreadEmails
        End Get
        Set(ByVal value As Boolean?)
            _importUnreadEmails = value
        End Set
    End Property

    Private _importUnknownToUnspecified As Boolean?
    Public Property ImportUnknownToUnspecified() As Boolean?
        Get
            Return _importUnknownToUnspecified
        End Get
        Set(ByVal value As Boolean?)
            _importUnknownToUnspecified = value
        End Set
    End Property

    Private _syncEmailsFromDate As Date
    Public Property SyncMailFromDate() As Date
        Get
            Return _syncEmailsFromDate
        End Get
        Set(ByVal value As Date)
            _syncEmailsFromDate = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing is kept apart from every numeric id, so an unset category never reads as 0.
    ''' </summary>
    Private _inboxDocumentCategory As Integer?
    Public Property InboxDocumentCategory() As Integer?
        Get
            Return _inboxDocumentCategory
        End Get
        Set(ByVal value As Integer?)
            _inboxDocumentCategory = value
        End Set
    End Property

    Private _sentDocumentCategory As Integer?
    Public Property SentDocumentCategory() As Integer?
        Get
            Return _sentDocumentCategory
        End Get
        Set(ByVal value As Integer?)
            _sentDocumentCategory = value
        End Set
    End Property

    Private _deleteAfterImport As Boolean?
    Public Property DeleteAfterImport() As Boolean?
        Get
            Return _deleteAfterImport
        End Get
        Set(ByVal value As Boolean?)
            _deleteAfterImport = value
        End Set
    End Property

    Private _lastSyncDate As Date
    Public Property LastSyncDate() As Date
        Get
            Return _lastSyncDate
        End Get
        Set(ByVal value As Date)
            _lastSyncDate = value
        End Set
    End Property

    ''' <summary>
    ''' The dates start at Utility.NullDate, the same value that MFAOptions treats as "no date" when
    ''' it reads Date properties.
    ''' </summary>
    Public Sub New()
        InboxFolders = New List(Of String)
        SentFolders = New List(Of String)
        WhiteListContacts = New List(Of OMXSelectedContact)
        BlackListContacts = New List(Of OMXSelectedContact)
        Me.ContactGroups = New List(Of Integer)
        SyncMailFromDate = Utility.NullDate
        LastSyncDate = Utility.NullDate
    End Sub

#End Region

End Class

''' <summary>
''' Identifies a contact by number and source together, so the same ID from two sources counts as
''' two different contacts.
''' </summary>
Public Class OMXSelectedContact
    Public Property ID As Integer
    Public Property Source As Utility.OMXContactSource

    Public Overrides Function Equals(obj As Object) As Boolean
        ' An argument of any other type, including Nothing, compares unequal instead of throwing.
        If Not (TypeOf (obj) Is OMXSelectedContact) Then
            Return False
        Else
            Dim selectedObj As OMXSelectedContact = DirectCast(obj, OMXSelectedContact)
            Return selectedObj.ID = Me.ID AndAlso selectedObj.Source = Me.Source
        End If
    End Function

    ''' <summary>
    ''' Both operators go through Equals, so = and &lt;&gt; agree with it on ID and Source.
    ''' </summary>
    Public Shared Operator =(a As OMXSelectedContact, b As OMXSelectedContact) As Boolean
        Return a.Equals(b)
    End Operator

    Public Shared Operator <>(a As OMXSelectedContact, b As OMXSelectedContact) As Boolean
        Return Not a.Equals(b)
    End Operator

End Class
