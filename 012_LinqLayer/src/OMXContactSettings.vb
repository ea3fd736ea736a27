''' <summary>
''' Holds a user's contact sync settings: an on switch, a target folder, six lists of integer ids
''' that narrow which contacts are included, and nullable flags for alternates, dependents and the
''' add, update and delete operations. Every property is a plain accessor with no validation. The
''' constructor gives the folder an empty string and each id list a new empty list, so callers can
''' add ids at once, though a setter can still replace a list with Nothing. The nullable flags start
''' as Nothing, which keeps an unset choice distinct from False.
''' </summary>
Public Class OMXContactSettings
#Region "Contact Exchange sync helper properties"

    Private _contactSyncEnabled As Boolean
    Public Property ContactSyncEnabled() As Boolean
        Get
            Return _contactSyncEnabled
        End Get
        Set(ByVal value As Boolean)
            _contactSyncEnabled = value
        End Set
    End Property

    Private _contactFolder As String
    Public Property ContactFolder() As String
        Get
            Return _contactFolder
        End Get
        Set(ByVal value As String)
            _contactFolder = value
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

    Private _accountManagers As List(Of Integer)
    Public Property AccountManagers() As List(Of Integer)
        Get
            Return _accountManagers
        End Get
        Set(ByVal value As List(Of Integer))
            _accountManagers = value
        End Set
    End Property

    Private _contactTypes As List(Of Integer)
    Public Property ContactTypes() As List(Of Integer)
        Get
            Return _contactTypes
        End Get
        Set(ByVal value As List(Of Integer))
            _contactTypes = value
        End Set
    End Property

    Private _entityTypes As List(Of Integer)
    Public Property EntityTypes() As List(Of Integer)
        Get
            Return _entityTypes
        End Get
        Set(ByVal value As List(Of Integer))
            _entityTypes = value
        End Set
    End Property

    Private _professions As List(Of Integer)
    Public Property Professions() As List(Of Integer)
        Get
            Return _professions
        End Get
        Set(ByVal value As List(Of Integer))
            _professions = value
        End Set
    End Property

    Private _offices As List(Of Integer)
    Public Property Offices() As List(Of Integer)
        Get
            Return _offices
        End Get
        Set(ByVal value As List(Of Integer))
            _offices = value
        End Set
    End Property

    Private _syncAlts As Boolean?
    Public Property SyncAlts() As Boolean?
        Get
            Return _syncAlts
        End Get
        Set(ByVal value As Boolean?)
            _syncAlts = value
        End Set
    End Property

    Private _syncDependents As Boolean?
    Public Property SyncDependents() As Boolean?
        Get
            Return _syncDependents
        End Get
        Set(ByVal value As Boolean?)
            _syncDependents = value
        End Set
    End Property

    Private _addContacts As Boolean?
    Public Property AddContacts() As Boolean?
        Get
            Return _addContacts
        End Get
        Set(ByVal value As Boolean?)
            _addContacts = value
        End Set
    End Property

    Private _updateContacts As Boolean?
    Public Property UpdateContacts() As Boolean?
        Get
            Return _updateContacts
        End Get
        Set(ByVal value As Boolean?)
            _updateContacts = value
        End Set
    End Property

    Private _deleteContacts As Boolean?
    Public Property DeleteContacts() As Boolean?
        Get
            Return _deleteContacts
        End Get
        Set(ByVal value As Boolean?)
            _deleteContacts = value
        End Set
    End Property

    Public Sub New()
        ContactFolder = String.Empty
        Me.ContactGroups = New List(Of Integer)
        AccountManagers = New List(Of Integer)
        ContactTypes = New List(Of Integer)
        EntityTypes = New List(Of Integer)
        Professions = New List(Of Integer)
        Me.Offices = New List(Of Integer)
    End Sub

#End Region
End Class
