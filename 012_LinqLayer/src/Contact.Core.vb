Imports System.ComponentModel
Imports System.Data.Linq

''' <summary>
''' The first half of Contact: the wrapped tblContacts row, its constructors and identity, and the
''' properties A-R. Setters follow the rest of the class: a value is written (and HasChanged set)
''' only when it differs from the getter's value or the column is still null; the fields the
''' portal and the tax-program sync show also set NeedsSync, PortalNeedsUpdated and Major severity.
''' </summary>
Partial Public Class Contact
    Inherits ManagedDTO
    Implements INotifyPropertyChanged
    Implements IQbRefItem

#Region "Fields and events"
    Private _ContactTable As tblContact
    Private _identity As Integer
    Private _isnew As Boolean = False
    Private _cm As CallsManager
    Private _tm As ToDoManager
    Private _sm As ScheduleManager

    ''' <summary>
    ''' Dates an API request supplies; ContactManager.Save applies them in place of "now".
    ''' </summary>
    Public _otApiCreatedDate As Date
    Public _otApiModifedDate As Date

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Raised by Save; the ContactManager holding the contact does the saving.
    ''' </summary>
    Friend Event SaveRequested As SaveRequestedEventHandler
    Public Event RefreshRequested As RefreshRequestedEventHandler
    ''' <summary>
    ''' Raised after a contact is saved, so open invoices holding a copy of it reload theirs.
    ''' </summary>
    Public Shared Event RefreshInvoiceContactObject As RefreshInvoiceContactObjectEventHandler

    Friend Shared Sub OnRefreshInvoiceContactObject(contactID As Integer)
        RaiseEvent RefreshInvoiceContactObject(contactID)
    End Sub

    Public Property IsOTApiRequest As Boolean = False
    ''' <summary>
    ''' True while ContactManager.SetupDefaults fills in a new contact.
    ''' </summary>
    Public Property IsCreating As Boolean
    ''' <summary>
    ''' True while contacts are imported; no spouse-name prompt is shown then.
    ''' </summary>
    Public Property IsImporting As Boolean
    ''' <summary>
    ''' Set to make the next read of Dependants load them again from the database.
    ''' </summary>
    Public Property ForceDependantsRefresh As Boolean
    ''' <summary>
    ''' Set by the setters of synced fields; ContactManager.Save clears it after the save.
    ''' </summary>
    Public Property NeedsSync As Boolean
    ''' <summary>
    ''' Set by the setters of fields the portal shows; ContactManager.Save clears it when it sends
    ''' the update.
    ''' </summary>
    Public Property PortalNeedsUpdated As Boolean
#End Region

#Region "Constructors"
    ''' <summary>
    ''' A new contact, created now by the signed-in employee.
    ''' </summary>
    Public Sub New()
        _isnew = True
        ContactTable = New tblContact
        CreatedBy = GetEmployeeID()
        CreatedDate = Date.Now
    End Sub

    Public Sub New(ByVal table As tblContact)
        ContactTable = table
        _identity = ContactID
    End Sub

    ''' <summary>
    ''' The stored contact with this ID, or Nothing.
    ''' </summary>
    Public Shared Function [Get](ByVal contactID As Integer) As Contact
        Dim manager As New ContactManager(contactID, ContactManager.ID_Type.ContactID, -1)
        Return manager.FirstOrDefault
    End Function
#End Region

#Region "Core properties"
    ''' <summary>
    ''' DataSource and ContactTable are the same row; the assigned object must be a tblContact.
    ''' </summary>
    Public Overrides Property DataSource() As Object
        Get
            Return ContactTable
        End Get
        Set(ByVal value As Object)
            ContactTable = value
        End Set
    End Property

    Public Property ContactTable() As tblContact
        Get
            Return _ContactTable
        End Get
        Set(ByVal value As tblContact)
            _ContactTable = value
        End Set
    End Property

    ''' <summary>
    ''' The contact ID, fixed at its first nonzero value.
    ''' </summary>
    Public Overrides ReadOnly Property Identity As Integer
        Get
            If _identity = 0 Then _identity = ContactID
            Return _identity
        End Get
    End Property

    Public ReadOnly Property ContactID As Integer
        Get
            Return ContactTable.fldContactID
        End Get
    End Property

    Public ReadOnly Property IsNew As Boolean
        Get
            Return _isnew
        End Get
    End Property

    ''' <summary>
    ''' The address kept as "address#mailto:address#"; this returns the address part.
    ''' </summary>
    Public Property EmailAddress As String
        Get
            Return ParseEmail(nz(ContactTable.fldEmailAddress, ""))
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value <> EmailAddress OrElse (ContactTable.fldEmailAddress Is Nothing) Then
                ContactTable.fldEmailAddress = CreateEmailLink(Value)
                HasChanged = True
                NeedsSync = True
                PortalNeedsUpdated = True
                Me.ChangeSeverity = SeverityLevel.Major
                NotifyPropertyChanged("EmailAddress")
            End If
        End Set
    End Property

    Public ReadOnly Property EntityTypeDescription As String
        Get
            If Not IsEntityType Then Return ""
            Return GetEntityTypeDesc(EntityTypeID.Value)
        End Get
    End Property

    Public ReadOnly Property IsEntityType As Boolean
        Get
            Return EntityTypeID.HasValue AndAlso EntityTypeID.Value > 0
        End Get
    End Property

    ''' <summary>
    ''' The alternate contacts; ContactManager fills the list when it loads the contact.
    ''' </summary>
    Public ReadOnly Property AltContacts As List(Of AltContact)
        Get
            If _AltContacts Is Nothing Then _AltContacts = New List(Of AltContact)
            Return _AltContacts
        End Get
    End Property

    ''' <summary>
    ''' The dependants; ContactManager fills the list when it loads the contact. With
    ''' ForceDependantsRefresh set, they are read again from the database.
    ''' </summary>
    Public ReadOnly Property Dependants As List(Of ContactDependant)
        Get
            If _Dependants Is Nothing OrElse ForceDependantsRefresh Then
                If _Dependants IsNot Nothing Then
                    For Each dep In _Dependants
                        RemoveHandler dep.NameChanged, AddressOf DependentNameChanged
                    Next
                End If
                _Dependants = New List(Of ContactDependant)
                If ForceDependantsRefresh AndAlso ContactID > 0 Then
                    For Each row In InternalDB.tblFamilyInfos.Where(Function(f) f.fldContactID = ContactID)
                        _Dependants.Add(New ContactDependant(row))
                    Next
                End If
                ForceDependantsRefresh = False
                For Each dep In _Dependants
                    AddHandler dep.NameChanged, AddressOf DependentNameChanged
                Next
            End If
            Return _Dependants
        End Get
    End Property

    ''' <summary>
    ''' The context used to read dependants again; shared by all contacts and dropped by
    ''' RefreshInternalDB.
    ''' </summary>
    Private Shared ReadOnly Property InternalDB As PelriNorDataContext
        Get
            If _internalDB Is Nothing Then _internalDB = New PelriNorDataContext(GetSQLConnectionString(120))
            Return _internalDB
        End Get
    End Property

    ''' <summary>
    ''' Called after a save: the contact is no longer new and later dependant reloads see the
    ''' saved rows.
    ''' </summary>
    Public Sub RefreshInternalDB()
        _isnew = False
        If _internalDB IsNot Nothing Then
            _internalDB.Dispose()
            _internalDB = Nothing
        End If
    End Sub
#End Region

#Region "Sensitive data helpers"
    Private Function SensitiveValue(elementName As String) As String
        If SensitiveData.Element(elementName) Is Nothing Then Return String.Empty
        Return SensitiveData.Element(elementName).Value.Decrypt
    End Function

    ''' <summary>
    ''' Stores the value encrypted when it differs from the current one.
    ''' </summary>
    Private Sub SetSensitiveValue(elementName As String, value As String)
        If value Is Nothing Then value = String.Empty
        If value <> SensitiveValue(elementName) Then
            If SensitiveData.Element(elementName) Is Nothing Then
                SensitiveData.Add(New XElement(elementName, value.Encrypt))
            Else
                SensitiveData.Element(elementName).Value = value.Encrypt
            End If
            HasChanged = True
            NotifyPropertyChanged(elementName)
        End If
    End Sub

    Private Function SensitiveDate(elementName As String) As Date?
        Dim text As String = SensitiveValue(elementName)
        If text = "" Then Return Nothing
        Return Date.Parse(text, Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Sub SetSensitiveDate(elementName As String, value As Date?)
        SetSensitiveValue(elementName, If(value.HasValue, value.Value.ToString("s", Globalization.CultureInfo.InvariantCulture), ""))
    End Sub
#End Region

#Region "Properties (tblContacts)"
    Public Property AccountNumber As String
        Get
            Return nz(ContactTable.fldAccountNumber, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value.Length > 25 Then Value = Value.Substring(0, 25)
            If Value <> AccountNumber OrElse (ContactTable.fldAccountNumber Is Nothing) Then
                ContactTable.fldAccountNumber = Value
                HasChanged = True
                NeedsSync = True
                PortalNeedsUpdated = True
                Me.ChangeSeverity = SeverityLevel.Major
                NotifyPropertyChanged("AccountNumber")
            End If
        End Set
    End Property

    Public Property AddressLine1 As String
        Get
            Return nz(ContactTable.fldAddressLine1, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value.Length > 50 Then Value = Value.Substring(0, 50)
            If Value <> AddressLine1 OrElse (ContactTable.fldAddressLine1 Is Nothing) Then
                ContactTable.fldAddressLine1 = Value
                HasChanged = True
                NeedsSync = True
                PortalNeedsUpdated = True
                Me.ChangeSeverity = SeverityLevel.Major
                NotifyPropertyChanged("AddressLine1")
            End If
        End Set
    End Property

    Public Property AddressLine2 As String
        Get
            Return nz(ContactTable.fldAddressLine2, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value.Length > 50 Then Value = Value.Substring(0, 50)
            If Value <> AddressLine2 OrElse (ContactTable.fldAddressLine2 Is Nothing) Then
                ContactTable.fldAddressLine2 = Value
                HasChanged = True
                NeedsSync = True
                PortalNeedsUpdated = True
                Me.ChangeSeverity = SeverityLevel.Major
                NotifyPropertyChanged("AddressLine2")
            End If
        End Set
    End Property

    Public Property AddressLine3 As String
        Get
            Return nz(ContactTable.fldAddressLine3, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value.Length > 50 Then Value = Value.Substring(0, 50)
            If Value <> AddressLine3 OrElse (ContactTable.fldAddressLine3 Is Nothing) Then
                ContactTable.fldAddressLine3 = Value
                HasChanged = True
                NeedsSync = True
                PortalNeedsUpdated = True
                Me.ChangeSeverity = SeverityLevel.Major
                NotifyPropertyChanged("AddressLine3")
            End If
        End Set
    End Property

    Public Property APXPayerID As String
        Get
            Return nz(ContactTable.APXPayerID, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value <> APXPayerID OrElse (ContactTable.APXPayerID Is Nothing) Then
                ContactTable.APXPayerID = Value
                HasChanged = True
                PortalNeedsUpdated = True
                NotifyPropertyChanged("APXPayerID")
            End If
        End Set
    End Property

    Public Property City As String
        Get
            Return nz(ContactTable.fldCity, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value.Length > 30 Then Value = Value.Substring(0, 30)
            If Value <> City OrElse (ContactTable.fldCity Is Nothing) Then
                ContactTable.fldCity = Value
                HasChanged = True
                NeedsSync = True
                PortalNeedsUpdated = True
                Me.ChangeSeverity = SeverityLevel.Major
                NotifyPropertyChanged("City")
            End If
        End Set
    End Property

    Public Property Country As String
        Get
            Return nz(ContactTable.fldCountry, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value.Length > 50 Then Value = Value.Substring(0, 50)
            If Value <> Country OrElse (ContactTable.fldCountry Is Nothing) Then
                ContactTable.fldCountry = Value
                HasChanged = True
                NeedsSync = True
                PortalNeedsUpdated = True
                Me.ChangeSeverity = SeverityLevel.Major
                NotifyPropertyChanged("Country")
            End If
        End Set
    End Property

    Public Property Custom1 As String
        Get
            Return nz(ContactTable.fldCustom1, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value <> Custom1 OrElse (ContactTable.fldCustom1 Is Nothing) Then
                ContactTable.fldCustom1 = Value
                HasChanged = True
                PortalNeedsUpdated = True
                NotifyPropertyChanged("Custom1")
            End If
        End Set
    End Property

    Public Property Custom2 As String
        Get
            Return nz(ContactTable.fldCustom2, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value <> Custom2 OrElse (ContactTable.fldCustom2 Is Nothing) Then
                ContactTable.fldCustom2 = Value
                HasChanged = True
                PortalNeedsUpdated = True
                NotifyPropertyChanged("Custom2")
            End If
        End Set
    End Property

    Public Property Custom3 As String
        Get
            Return nz(ContactTable.fldCustom3, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value <> Custom3 OrElse (ContactTable.fldCustom3 Is Nothing) Then
                ContactTable.fldCustom3 = Value
                HasChanged = True
                PortalNeedsUpdated = True
                NotifyPropertyChanged("Custom3")
            End If
        End Set
    End Property

    Public Property Custom4 As String
        Get
            Return nz(ContactTable.fldCustom4, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value <> Custom4 OrElse (ContactTable.fldCustom4 Is Nothing) Then
                ContactTable.fldCustom4 = Value
                HasChanged = True
                PortalNeedsUpdated = True
                NotifyPropertyChanged("Custom4")
            End If
        End Set
    End Property

    Public Property Custom5 As String
        Get
            Return nz(ContactTable.fldCustom5, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value <> Custom5 OrElse (ContactTable.fldCustom5 Is Nothing) Then
                ContactTable.fldCustom5 = Value
                HasChanged = True
                PortalNeedsUpdated = True
                NotifyPropertyChanged("Custom5")
            End If
        End Set
    End Property

    Public Property ExtraPhone1 As String
        Get
            Return nz(ContactTable.fldExtraPhone1, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value.Length > 30 Then Value = Value.Substring(0, 30)
            Value = FormatPhoneNumber(Value)
            If Value <> ExtraPhone1 OrElse (ContactTable.fldExtraPhone1 Is Nothing) Then
                ContactTable.fldExtraPhone1 = Value
                HasChanged = True
                PortalNeedsUpdated = True
                NotifyPropertyChanged("ExtraPhone1")
            End If
        End Set
    End Property

    Public Property FaxPhone As String
        Get
            Return nz(ContactTable.fldFaxPhone, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value.Length > 30 Then Value = Value.Substring(0, 30)
            Value = FormatPhoneNumber(Value)
            If Value <> FaxPhone OrElse (ContactTable.fldFaxPhone Is Nothing) Then
                ContactTable.fldFaxPhone = Value
                HasChanged = True
                NeedsSync = True
                PortalNeedsUpdated = True
                Me.ChangeSeverity = SeverityLevel.Major
                NotifyPropertyChanged("FaxPhone")
            End If
        End Set
    End Property

    Public ReadOnly Property ContactMiddleInitial As String
        Get
            Return nz(ContactTable.fldContactMiddleInitial, "")
        End Get
    End Property

    Public Property FirstName As String
        Get
            Return nz(ContactTable.fldFirstName, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value.Length > 50 Then Value = Value.Substring(0, 50)
            If Value <> FirstName OrElse (ContactTable.fldFirstName Is Nothing) Then
                ContactTable.fldFirstName = Value
                HasChanged = True
                NeedsSync = True
                PortalNeedsUpdated = True
                Me.ChangeSeverity = SeverityLevel.Major
                NotifyPropertyChanged("FirstName")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The contact's file-as name (fldCompanyName), as FullName; the C# callers read it under this name.
    ''' </summary>
    Public ReadOnly Property CompanyName As String
        Get
            Return FullName
        End Get
    End Property

    Public Property FullName As String
        Get
            Return nz(ContactTable.fldCompanyName, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value.Length > 255 Then Value = Value.Substring(0, 255)
            If Value <> FullName OrElse (ContactTable.fldCompanyName Is Nothing) Then
                ContactTable.fldCompanyName = Value
                HasChanged = True
                NeedsSync = True
                PortalNeedsUpdated = True
                Me.ChangeSeverity = SeverityLevel.Major
                NotifyPropertyChanged("FullName")
            End If
        End Set
    End Property

    Public Property HomePhone As String
        Get
            Return nz(ContactTable.fldHomePhone, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value.Length > 30 Then Value = Value.Substring(0, 30)
            Value = FormatPhoneNumber(Value)
            If Value <> HomePhone OrElse (ContactTable.fldHomePhone Is Nothing) Then
                ContactTable.fldHomePhone = Value
                HasChanged = True
                NeedsSync = True
                PortalNeedsUpdated = True
                Me.ChangeSeverity = SeverityLevel.Major
                NotifyPropertyChanged("HomePhone")
            End If
        End Set
    End Property

    Public Property IntPhone As String
        Get
            Return nz(ContactTable.fldIntPhone, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value.Length > 30 Then Value = Value.Substring(0, 30)
            If Value <> IntPhone OrElse (ContactTable.fldIntPhone Is Nothing) Then
                ContactTable.fldIntPhone = Value
                HasChanged = True
                PortalNeedsUpdated = True
                NotifyPropertyChanged("IntPhone")
            End If
        End Set
    End Property

    Public Property InvoiceBillingAddress As String
        Get
            Return nz(ContactTable.fldInvoiceBillingAddress, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value <> InvoiceBillingAddress OrElse (ContactTable.fldInvoiceBillingAddress Is Nothing) Then
                ContactTable.fldInvoiceBillingAddress = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceBillingAddress")
            End If
        End Set
    End Property

    Public Property LastName As String
        Get
            Return nz(ContactTable.fldLastName, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value.Length > 50 Then Value = Value.Substring(0, 50)
            If Value <> LastName OrElse (ContactTable.fldLastName Is Nothing) Then
                ContactTable.fldLastName = Value
                HasChanged = True
                NeedsSync = True
                PortalNeedsUpdated = True
                Me.ChangeSeverity = SeverityLevel.Major
                NotifyPropertyChanged("LastName")
            End If
        End Set
    End Property

    Public Property ListID As String
        Get
            Return nz(ContactTable.fldQBID, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value <> ListID OrElse (ContactTable.fldQBID Is Nothing) Then
                ContactTable.fldQBID = Value
                HasChanged = True
                NotifyPropertyChanged("ListID")
            End If
        End Set
    End Property

    Public Property MainPhone As String
        Get
            Return nz(ContactTable.fldMainPhone, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value.Length > 30 Then Value = Value.Substring(0, 30)
            Value = FormatPhoneNumber(Value)
            If Value <> MainPhone OrElse (ContactTable.fldMainPhone Is Nothing) Then
                ContactTable.fldMainPhone = Value
                HasChanged = True
                NeedsSync = True
                PortalNeedsUpdated = True
                Me.ChangeSeverity = SeverityLevel.Major
                NotifyPropertyChanged("MainPhone")
            End If
        End Set
    End Property

    Public Property MobilePhone As String
        Get
            Return nz(ContactTable.fldMobilePhone, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value.Length > 30 Then Value = Value.Substring(0, 30)
            Value = FormatPhoneNumber(Value)
            If Value <> MobilePhone OrElse (ContactTable.fldMobilePhone Is Nothing) Then
                ContactTable.fldMobilePhone = Value
                HasChanged = True
                NeedsSync = True
                PortalNeedsUpdated = True
                Me.ChangeSeverity = SeverityLevel.Major
                NotifyPropertyChanged("MobilePhone")
            End If
        End Set
    End Property

    Public Property Notes As String
        Get
            Return nz(ContactTable.fldNotes, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value <> Notes OrElse (ContactTable.fldNotes Is Nothing) Then
                ContactTable.fldNotes = Value
                HasChanged = True
                NotifyPropertyChanged("Notes")
            End If
        End Set
    End Property

    Public Property Pager As String
        Get
            Return nz(ContactTable.fldPager, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value.Length > 30 Then Value = Value.Substring(0, 30)
            Value = FormatPhoneNumber(Value)
            If Value <> Pager OrElse (ContactTable.fldPager Is Nothing) Then
                ContactTable.fldPager = Value
                HasChanged = True
                NotifyPropertyChanged("Pager")
            End If
        End Set
    End Property

    Public Property PrintAs As String
        Get
            Return nz(ContactTable.fldPrintAs, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value.Length > 255 Then Value = Value.Substring(0, 255)
            If Value <> PrintAs OrElse (ContactTable.fldPrintAs Is Nothing) Then
                ContactTable.fldPrintAs = Value
                HasChanged = True
                NeedsSync = True
                PortalNeedsUpdated = True
                Me.ChangeSeverity = SeverityLevel.Major
                NotifyPropertyChanged("PrintAs")
            End If
        End Set
    End Property

    Public Property AssignedEmpID As Integer
        Get
            Return nz(ContactTable.fldAssignedEmpID, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> AssignedEmpID OrElse (ContactTable.fldAssignedEmpID Is Nothing) Then
                ContactTable.fldAssignedEmpID = Value
                HasChanged = True
                NotifyPropertyChanged("AssignedEmpID")
            End If
        End Set
    End Property

    Public Property BillingContactID As Integer
        Get
            Return nz(ContactTable.fldBillingContactID, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> BillingContactID OrElse (ContactTable.fldBillingContactID Is Nothing) Then
                ContactTable.fldBillingContactID = Value
                HasChanged = True
                NotifyPropertyChanged("BillingContactID")
            End If
        End Set
    End Property

    Public Property BillingManagerID As Integer
        Get
            Return nz(ContactTable.fldBillingManagerID, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> BillingManagerID OrElse (ContactTable.fldBillingManagerID Is Nothing) Then
                ContactTable.fldBillingManagerID = Value
                HasChanged = True
                NotifyPropertyChanged("BillingManagerID")
            End If
        End Set
    End Property

    Public Property CompanyID As Integer
        Get
            Return nz(ContactTable.fldCompanyID, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> CompanyID OrElse (ContactTable.fldCompanyID Is Nothing) Then
                ContactTable.fldCompanyID = Value
                HasChanged = True
                NotifyPropertyChanged("CompanyID")
            End If
        End Set
    End Property

    Public Property ContactTypeID As Integer?
        Get
            Return ContactTable.fldContactTypeID
        End Get
        Set(ByVal Value As Integer?)
            If ((Value Is Nothing) Xor (ContactTypeID Is Nothing)) OrElse ContactTypeID <> Value Then
                ContactTable.fldContactTypeID = Value
                HasChanged = True
                NeedsSync = True
                PortalNeedsUpdated = True
                Me.ChangeSeverity = SeverityLevel.Major
                NotifyPropertyChanged("ContactTypeID")
            End If
        End Set
    End Property

    Public Property CreatedBy As Integer
        Get
            Return nz(ContactTable.fldCreatedBy, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> CreatedBy OrElse (ContactTable.fldCreatedBy Is Nothing) Then
                ContactTable.fldCreatedBy = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property CreatedDate As Date
        Get
            Return nz(ContactTable.fldCreatedDate, NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value <> CreatedDate OrElse (ContactTable.fldCreatedDate Is Nothing) Then
                ContactTable.fldCreatedDate = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property Current As Boolean
        Get
            Return nz(ContactTable.fldCurrent, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> Current OrElse (ContactTable.fldCurrent Is Nothing) Then
                ContactTable.fldCurrent = Value
                HasChanged = True
                NeedsSync = True
                PortalNeedsUpdated = True
                Me.ChangeSeverity = SeverityLevel.Major
                NotifyPropertyChanged("Current")
            End If
        End Set
    End Property

    Public Property DOB As Date?
        Get
            Return ContactTable.fldDOB
        End Get
        Set(ByVal Value As Date?)
            If ((Value Is Nothing) Xor (DOB Is Nothing)) OrElse DOB <> Value Then
                ContactTable.fldDOB = Value
                HasChanged = True
                NeedsSync = True
                PortalNeedsUpdated = True
                Me.ChangeSeverity = SeverityLevel.Major
                NotifyPropertyChanged("DOB")
            End If
        End Set
    End Property

    Public Property EntityTypeID As Integer?
        Get
            Return ContactTable.fldEntityTypeID
        End Get
        Set(ByVal Value As Integer?)
            If ((Value Is Nothing) Xor (EntityTypeID Is Nothing)) OrElse EntityTypeID <> Value Then
                ContactTable.fldEntityTypeID = Value
                HasChanged = True
                NeedsSync = True
                PortalNeedsUpdated = True
                Me.ChangeSeverity = SeverityLevel.Major
                NotifyPropertyChanged("EntityTypeID")
            End If
        End Set
    End Property

    Public Property FYEnding As Date
        Get
            Return nz(ContactTable.fldFYEnding, Default_FYEnding)
        End Get
        Set(ByVal Value As Date)
            If Value <> FYEnding OrElse (ContactTable.fldFYEnding Is Nothing) Then
                ContactTable.fldFYEnding = Value
                HasChanged = True
                NeedsSync = True
                PortalNeedsUpdated = True
                Me.ChangeSeverity = SeverityLevel.Major
                NotifyPropertyChanged("FYEnding")
            End If
        End Set
    End Property

    Public Property ModifiedBy As Integer
        Get
            Return nz(ContactTable.fldModifiedBy, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> ModifiedBy OrElse (ContactTable.fldModifiedBy Is Nothing) Then
                ContactTable.fldModifiedBy = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property ModifiedDate As Date
        Get
            Return nz(ContactTable.fldModifiedDate, NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value <> ModifiedDate OrElse (ContactTable.fldModifiedDate Is Nothing) Then
                ContactTable.fldModifiedDate = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property ProfessionID As Integer
        Get
            Return nz(ContactTable.fldProfessionID, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> ProfessionID OrElse (ContactTable.fldProfessionID Is Nothing) Then
                ContactTable.fldProfessionID = Value
                HasChanged = True
                NotifyPropertyChanged("ProfessionID")
            End If
        End Set
    End Property

    Public Property ReferredBy As Integer
        Get
            Return nz(ContactTable.fldReferredBy, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> ReferredBy OrElse (ContactTable.fldReferredBy Is Nothing) Then
                ContactTable.fldReferredBy = Value
                HasChanged = True
                NotifyPropertyChanged("ReferredBy")
            End If
        End Set
    End Property

    Public Property InvoiceBalanceDueDescSource As Integer
        Get
            Return nz(ContactTable.fldInvoiceBalanceDueDescSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoiceBalanceDueDescSource OrElse (ContactTable.fldInvoiceBalanceDueDescSource Is Nothing) Then
                ContactTable.fldInvoiceBalanceDueDescSource = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceBalanceDueDescSource")
            End If
        End Set
    End Property

    Public Property InvoiceBillingAddressSource As Integer
        Get
            Return nz(ContactTable.fldInvoiceBillingAddressSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoiceBillingAddressSource OrElse (ContactTable.fldInvoiceBillingAddressSource Is Nothing) Then
                ContactTable.fldInvoiceBillingAddressSource = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceBillingAddressSource")
            End If
        End Set
    End Property

    Public Property InvoiceClosingSource As Integer
        Get
            Return nz(ContactTable.fldInvoiceClosingSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoiceClosingSource OrElse (ContactTable.fldInvoiceClosingSource Is Nothing) Then
                ContactTable.fldInvoiceClosingSource = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceClosingSource")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultBalanceDueDesc As String
        Get
            Return nz(ContactTable.fldinvoiceDefaultBalanceDueDesc, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value <> InvoiceDefaultBalanceDueDesc OrElse (ContactTable.fldinvoiceDefaultBalanceDueDesc Is Nothing) Then
                ContactTable.fldinvoiceDefaultBalanceDueDesc = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultBalanceDueDesc")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultClosingParagraph As String
        Get
            Return nz(ContactTable.fldInvoiceDefaultClosingParagraph, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value <> InvoiceDefaultClosingParagraph OrElse (ContactTable.fldInvoiceDefaultClosingParagraph Is Nothing) Then
                ContactTable.fldInvoiceDefaultClosingParagraph = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultClosingParagraph")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultDescParagraph As String
        Get
            Return nz(ContactTable.fldInvoiceDefaultDescParagraph, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value <> InvoiceDefaultDescParagraph OrElse (ContactTable.fldInvoiceDefaultDescParagraph Is Nothing) Then
                ContactTable.fldInvoiceDefaultDescParagraph = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultDescParagraph")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultDiscountDesc As String
        Get
            Return nz(ContactTable.fldInvoiceDefaultDiscountDesc, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value <> InvoiceDefaultDiscountDesc OrElse (ContactTable.fldInvoiceDefaultDiscountDesc Is Nothing) Then
                ContactTable.fldInvoiceDefaultDiscountDesc = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultDiscountDesc")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultEmailFormat As Integer
        Get
            Return nz(ContactTable.fldInvoiceDefaultEmailFormat, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoiceDefaultEmailFormat OrElse (ContactTable.fldInvoiceDefaultEmailFormat Is Nothing) Then
                ContactTable.fldInvoiceDefaultEmailFormat = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultEmailFormat")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultEmailSource As Integer
        Get
            Return nz(ContactTable.fldInvoiceDefaultEmailSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoiceDefaultEmailSource OrElse (ContactTable.fldInvoiceDefaultEmailSource Is Nothing) Then
                ContactTable.fldInvoiceDefaultEmailSource = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultEmailSource")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultHeaderParagraph As String
        Get
            Return nz(ContactTable.fldInvoiceDefaultHeaderParagraph, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value <> InvoiceDefaultHeaderParagraph OrElse (ContactTable.fldInvoiceDefaultHeaderParagraph Is Nothing) Then
                ContactTable.fldInvoiceDefaultHeaderParagraph = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultHeaderParagraph")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultIncludeExpense As Boolean
        Get
            Return nz(ContactTable.fldInvoiceDefaultIncludeExpense, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> InvoiceDefaultIncludeExpense OrElse (ContactTable.fldInvoiceDefaultIncludeExpense Is Nothing) Then
                ContactTable.fldInvoiceDefaultIncludeExpense = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultIncludeExpense")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultIncludeExpenseNotes As Boolean
        Get
            Return nz(ContactTable.fldInvoiceDefaultIncludeExpenseNotes, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> InvoiceDefaultIncludeExpenseNotes OrElse (ContactTable.fldInvoiceDefaultIncludeExpenseNotes Is Nothing) Then
                ContactTable.fldInvoiceDefaultIncludeExpenseNotes = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultIncludeExpenseNotes")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultIncludeExpenseNotesSource As Integer
        Get
            Return nz(ContactTable.fldInvoiceDefaultIncludeExpenseNotesSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoiceDefaultIncludeExpenseNotesSource OrElse (ContactTable.fldInvoiceDefaultIncludeExpenseNotesSource Is Nothing) Then
                ContactTable.fldInvoiceDefaultIncludeExpenseNotesSource = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultIncludeExpenseNotesSource")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultLevelOfDetail As Integer
        Get
            Return nz(ContactTable.fldInvoiceDefaultLevelofDetail, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoiceDefaultLevelOfDetail OrElse (ContactTable.fldInvoiceDefaultLevelofDetail Is Nothing) Then
                ContactTable.fldInvoiceDefaultLevelofDetail = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultLevelOfDetail")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultLongWorkCodes As Boolean
        Get
            Return nz(ContactTable.fldInvoiceDefaultLongWorkCodes, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> InvoiceDefaultLongWorkCodes OrElse (ContactTable.fldInvoiceDefaultLongWorkCodes Is Nothing) Then
                ContactTable.fldInvoiceDefaultLongWorkCodes = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultLongWorkCodes")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultPaymentDesc As String
        Get
            Return nz(ContactTable.fldInvoiceDefaultPaymentDesc, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value <> InvoiceDefaultPaymentDesc OrElse (ContactTable.fldInvoiceDefaultPaymentDesc Is Nothing) Then
                ContactTable.fldInvoiceDefaultPaymentDesc = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultPaymentDesc")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultPrevBalanceDesc As String
        Get
            Return nz(ContactTable.fldInvoiceDefaultPrevBalanceDesc, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value <> InvoiceDefaultPrevBalanceDesc OrElse (ContactTable.fldInvoiceDefaultPrevBalanceDesc Is Nothing) Then
                ContactTable.fldInvoiceDefaultPrevBalanceDesc = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultPrevBalanceDesc")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultPrintAging As Boolean
        Get
            Return nz(ContactTable.fldInvoiceDefaultPrintAging, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> InvoiceDefaultPrintAging OrElse (ContactTable.fldInvoiceDefaultPrintAging Is Nothing) Then
                ContactTable.fldInvoiceDefaultPrintAging = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultPrintAging")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultPrintColumns As Boolean
        Get
            Return nz(ContactTable.fldInvoiceDefaultPrintColumns, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> InvoiceDefaultPrintColumns OrElse (ContactTable.fldInvoiceDefaultPrintColumns Is Nothing) Then
                ContactTable.fldInvoiceDefaultPrintColumns = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultPrintColumns")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultPrintHours As Boolean
        Get
            Return nz(ContactTable.fldInvoiceDefaultPrintHours, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> InvoiceDefaultPrintHours OrElse (ContactTable.fldInvoiceDefaultPrintHours Is Nothing) Then
                ContactTable.fldInvoiceDefaultPrintHours = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultPrintHours")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultPrintPrevBalancePayment As Boolean
        Get
            Return nz(ContactTable.fldInvoiceDefaultPrintPrevBalancePayment, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> InvoiceDefaultPrintPrevBalancePayment OrElse (ContactTable.fldInvoiceDefaultPrintPrevBalancePayment Is Nothing) Then
                ContactTable.fldInvoiceDefaultPrintPrevBalancePayment = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultPrintPrevBalancePayment")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultPrintRates As Boolean
        Get
            Return nz(ContactTable.fldInvoiceDefaultPrintRates, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> InvoiceDefaultPrintRates OrElse (ContactTable.fldInvoiceDefaultPrintRates Is Nothing) Then
                ContactTable.fldInvoiceDefaultPrintRates = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultPrintRates")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultShowSubtotal As Boolean
        Get
            Return nz(ContactTable.fldInvoiceDefaultShowSubtotal, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> InvoiceDefaultShowSubtotal OrElse (ContactTable.fldInvoiceDefaultShowSubtotal Is Nothing) Then
                ContactTable.fldInvoiceDefaultShowSubtotal = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultShowSubtotal")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultToBeEmailed As Boolean
        Get
            Return nz(ContactTable.fldInvoiceDefaultToBeEmailed, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> InvoiceDefaultToBeEmailed OrElse (ContactTable.fldInvoiceDefaultToBeEmailed Is Nothing) Then
                ContactTable.fldInvoiceDefaultToBeEmailed = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultToBeEmailed")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultToBePrinted As Boolean
        Get
            Return nz(ContactTable.fldInvoiceDefaultToBePrinted, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> InvoiceDefaultToBePrinted OrElse (ContactTable.fldInvoiceDefaultToBePrinted Is Nothing) Then
                ContactTable.fldInvoiceDefaultToBePrinted = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultToBePrinted")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultTotalLineDesc As String
        Get
            Return nz(ContactTable.fldInvoiceDefaultTotalLineDesc, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value <> InvoiceDefaultTotalLineDesc OrElse (ContactTable.fldInvoiceDefaultTotalLineDesc Is Nothing) Then
                ContactTable.fldInvoiceDefaultTotalLineDesc = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultTotalLineDesc")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultTotalLineDescExp As String
        Get
            Return nz(ContactTable.fldInvoiceDefaultTotalLineDescExp, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value <> InvoiceDefaultTotalLineDescExp OrElse (ContactTable.fldInvoiceDefaultTotalLineDescExp Is Nothing) Then
                ContactTable.fldInvoiceDefaultTotalLineDescExp = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultTotalLineDescExp")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultTypeNew As Integer
        Get
            Return nz(ContactTable.fldInvoiceDefaultTypeNew, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoiceDefaultTypeNew OrElse (ContactTable.fldInvoiceDefaultTypeNew Is Nothing) Then
                ContactTable.fldInvoiceDefaultTypeNew = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultTypeNew")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultUseClosing As Boolean
        Get
            Return nz(ContactTable.fldInvoiceDefaultUseClosing, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> InvoiceDefaultUseClosing OrElse (ContactTable.fldInvoiceDefaultUseClosing Is Nothing) Then
                ContactTable.fldInvoiceDefaultUseClosing = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultUseClosing")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultUseHeader As Boolean
        Get
            Return nz(ContactTable.fldInvoiceDefaultUseHeader, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> InvoiceDefaultUseHeader OrElse (ContactTable.fldInvoiceDefaultUseHeader Is Nothing) Then
                ContactTable.fldInvoiceDefaultUseHeader = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultUseHeader")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultUseLetterhead As Boolean
        Get
            Return nz(ContactTable.fldInvoiceDefaultUseLetterHead, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> InvoiceDefaultUseLetterhead OrElse (ContactTable.fldInvoiceDefaultUseLetterHead Is Nothing) Then
                ContactTable.fldInvoiceDefaultUseLetterHead = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultUseLetterhead")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultUseLetterheadGraphic As Boolean
        Get
            Return nz(ContactTable.fldInvoiceDefaultUseLetterheadGraphic, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> InvoiceDefaultUseLetterheadGraphic OrElse (ContactTable.fldInvoiceDefaultUseLetterheadGraphic Is Nothing) Then
                ContactTable.fldInvoiceDefaultUseLetterheadGraphic = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultUseLetterheadGraphic")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultZeroAmountDesc As String
        Get
            Return nz(ContactTable.fldinvoiceDefaultZeroAmountDesc, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value <> InvoiceDefaultZeroAmountDesc OrElse (ContactTable.fldinvoiceDefaultZeroAmountDesc Is Nothing) Then
                ContactTable.fldinvoiceDefaultZeroAmountDesc = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultZeroAmountDesc")
            End If
        End Set
    End Property

    Public Property InvoiceDescSource As Integer
        Get
            Return nz(ContactTable.fldInvoiceDescSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoiceDescSource OrElse (ContactTable.fldInvoiceDescSource Is Nothing) Then
                ContactTable.fldInvoiceDescSource = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDescSource")
            End If
        End Set
    End Property

    Public Property InvoiceDiscountDescSource As Integer
        Get
            Return nz(ContactTable.fldinvoiceDiscountDescSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoiceDiscountDescSource OrElse (ContactTable.fldinvoiceDiscountDescSource Is Nothing) Then
                ContactTable.fldinvoiceDiscountDescSource = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDiscountDescSource")
            End If
        End Set
    End Property

    Public Property InvoiceHeaderSource As Integer
        Get
            Return nz(ContactTable.fldInvoiceHeaderSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoiceHeaderSource OrElse (ContactTable.fldInvoiceHeaderSource Is Nothing) Then
                ContactTable.fldInvoiceHeaderSource = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceHeaderSource")
            End If
        End Set
    End Property

    Public Property InvoiceIncludeExpenseSource As Integer
        Get
            Return nz(ContactTable.fldInvoiceIncludeExpenseSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoiceIncludeExpenseSource OrElse (ContactTable.fldInvoiceIncludeExpenseSource Is Nothing) Then
                ContactTable.fldInvoiceIncludeExpenseSource = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceIncludeExpenseSource")
            End If
        End Set
    End Property

    Public Property InvoiceInlineExpenses As Boolean
        Get
            Return nz(ContactTable.fldInvoiceInlineExpenses, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> InvoiceInlineExpenses OrElse (ContactTable.fldInvoiceInlineExpenses Is Nothing) Then
                ContactTable.fldInvoiceInlineExpenses = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceInlineExpenses")
            End If
        End Set
    End Property

    Public Property InvoiceInlineExpensesSource As Integer
        Get
            Return nz(ContactTable.fldInvoiceInlineExpensesSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoiceInlineExpensesSource OrElse (ContactTable.fldInvoiceInlineExpensesSource Is Nothing) Then
                ContactTable.fldInvoiceInlineExpensesSource = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceInlineExpensesSource")
            End If
        End Set
    End Property

    Public Property InvoiceLongWorkCodesSource As Integer
        Get
            Return nz(ContactTable.fldInvoiceLongWorkCodesSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoiceLongWorkCodesSource OrElse (ContactTable.fldInvoiceLongWorkCodesSource Is Nothing) Then
                ContactTable.fldInvoiceLongWorkCodesSource = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceLongWorkCodesSource")
            End If
        End Set
    End Property

    Public Property InvoicePaymentDescSource As Integer
        Get
            Return nz(ContactTable.fldInvoicePaymentDescSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoicePaymentDescSource OrElse (ContactTable.fldInvoicePaymentDescSource Is Nothing) Then
                ContactTable.fldInvoicePaymentDescSource = Value
                HasChanged = True
                NotifyPropertyChanged("InvoicePaymentDescSource")
            End If
        End Set
    End Property

    Public Property InvoicePrevBalanceDescSource As Integer
        Get
            Return nz(ContactTable.fldInvoicePrevBalanceDescSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoicePrevBalanceDescSource OrElse (ContactTable.fldInvoicePrevBalanceDescSource Is Nothing) Then
                ContactTable.fldInvoicePrevBalanceDescSource = Value
                HasChanged = True
                NotifyPropertyChanged("InvoicePrevBalanceDescSource")
            End If
        End Set
    End Property

    Public Property InvoicePrintAgingSource As Integer
        Get
            Return nz(ContactTable.fldInvoicePrintAgingSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoicePrintAgingSource OrElse (ContactTable.fldInvoicePrintAgingSource Is Nothing) Then
                ContactTable.fldInvoicePrintAgingSource = Value
                HasChanged = True
                NotifyPropertyChanged("InvoicePrintAgingSource")
            End If
        End Set
    End Property

    Public Property InvoicePrintAmounts As Boolean
        Get
            Return nz(ContactTable.fldInvoicePrintAmounts, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> InvoicePrintAmounts OrElse (ContactTable.fldInvoicePrintAmounts Is Nothing) Then
                ContactTable.fldInvoicePrintAmounts = Value
                HasChanged = True
                NotifyPropertyChanged("InvoicePrintAmounts")
            End If
        End Set
    End Property

    Public Property InvoicePrintAmountsSource As Integer
        Get
            Return nz(ContactTable.fldInvoicePrintAmountsSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoicePrintAmountsSource OrElse (ContactTable.fldInvoicePrintAmountsSource Is Nothing) Then
                ContactTable.fldInvoicePrintAmountsSource = Value
                HasChanged = True
                NotifyPropertyChanged("InvoicePrintAmountsSource")
            End If
        End Set
    End Property

    Public Property InvoicePrintColumnsSource As Integer
        Get
            Return nz(ContactTable.fldInvoicePrintColumnsSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoicePrintColumnsSource OrElse (ContactTable.fldInvoicePrintColumnsSource Is Nothing) Then
                ContactTable.fldInvoicePrintColumnsSource = Value
                HasChanged = True
                NotifyPropertyChanged("InvoicePrintColumnsSource")
            End If
        End Set
    End Property

    Public Property InvoicePrintHoursSource As Integer
        Get
            Return nz(ContactTable.fldInvoicePrintHoursSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoicePrintHoursSource OrElse (ContactTable.fldInvoicePrintHoursSource Is Nothing) Then
                ContactTable.fldInvoicePrintHoursSource = Value
                HasChanged = True
                NotifyPropertyChanged("InvoicePrintHoursSource")
            End If
        End Set
    End Property

    Public Property InvoicePrintInvoiceNumberSource As Integer
        Get
            Return nz(ContactTable.fldInvoicePrintInvoiceNumberSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoicePrintInvoiceNumberSource OrElse (ContactTable.fldInvoicePrintInvoiceNumberSource Is Nothing) Then
                ContactTable.fldInvoicePrintInvoiceNumberSource = Value
                HasChanged = True
                NotifyPropertyChanged("InvoicePrintInvoiceNumberSource")
            End If
        End Set
    End Property

    Public Property InvoicePrintPrevBalancePaymentSource As Integer
        Get
            Return nz(ContactTable.fldInvoicePrintPrevBalancePaymentSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoicePrintPrevBalancePaymentSource OrElse (ContactTable.fldInvoicePrintPrevBalancePaymentSource Is Nothing) Then
                ContactTable.fldInvoicePrintPrevBalancePaymentSource = Value
                HasChanged = True
                NotifyPropertyChanged("InvoicePrintPrevBalancePaymentSource")
            End If
        End Set
    End Property

    Public Property InvoicePrintRatesSource As Integer
        Get
            Return nz(ContactTable.fldInvoicePrintRatesSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoicePrintRatesSource OrElse (ContactTable.fldInvoicePrintRatesSource Is Nothing) Then
                ContactTable.fldInvoicePrintRatesSource = Value
                HasChanged = True
                NotifyPropertyChanged("InvoicePrintRatesSource")
            End If
        End Set
    End Property

    Public Property InvoicePrintTimeCardNotes As Boolean
        Get
            Return nz(ContactTable.fldInvoicePrintTimeCardNotes, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> InvoicePrintTimeCardNotes OrElse (ContactTable.fldInvoicePrintTimeCardNotes Is Nothing) Then
                ContactTable.fldInvoicePrintTimeCardNotes = Value
                HasChanged = True
                NotifyPropertyChanged("InvoicePrintTimeCardNotes")
            End If
        End Set
    End Property

    Public Property InvoicePrintTimeCardNotesSource As Integer
        Get
            Return nz(ContactTable.fldInvoicePrintTimeCardNotesSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoicePrintTimeCardNotesSource OrElse (ContactTable.fldInvoicePrintTimeCardNotesSource Is Nothing) Then
                ContactTable.fldInvoicePrintTimeCardNotesSource = Value
                HasChanged = True
                NotifyPropertyChanged("InvoicePrintTimeCardNotesSource")
            End If
        End Set
    End Property

    Public Property InvoicePrintWorkCodes As Boolean
        Get
            Return nz(ContactTable.fldInvoicePrintWorkCodes, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> InvoicePrintWorkCodes OrElse (ContactTable.fldInvoicePrintWorkCodes Is Nothing) Then
                ContactTable.fldInvoicePrintWorkCodes = Value
                HasChanged = True
                NotifyPropertyChanged("InvoicePrintWorkCodes")
            End If
        End Set
    End Property

    Public Property InvoicePrintWorkCodesSource As Integer
        Get
            Return nz(ContactTable.fldInvoicePrintWorkCodesSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoicePrintWorkCodesSource OrElse (ContactTable.fldInvoicePrintWorkCodesSource Is Nothing) Then
                ContactTable.fldInvoicePrintWorkCodesSource = Value
                HasChanged = True
                NotifyPropertyChanged("InvoicePrintWorkCodesSource")
            End If
        End Set
    End Property

    Public Property InvoiceShowSubtotalSource As Integer
        Get
            Return nz(ContactTable.fldInvoiceShowSubtotalSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoiceShowSubtotalSource OrElse (ContactTable.fldInvoiceShowSubtotalSource Is Nothing) Then
                ContactTable.fldInvoiceShowSubtotalSource = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceShowSubtotalSource")
            End If
        End Set
    End Property

    Public Property InvoiceToBePrintedSource As Integer
        Get
            Return nz(ContactTable.fldInvoiceToBePrintedSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoiceToBePrintedSource OrElse (ContactTable.fldInvoiceToBePrintedSource Is Nothing) Then
                ContactTable.fldInvoiceToBePrintedSource = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceToBePrintedSource")
            End If
        End Set
    End Property

    Public Property InvoiceTotalLineDescExpSource As Integer
        Get
            Return nz(ContactTable.fldInvoiceTotalLineDescExpSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoiceTotalLineDescExpSource OrElse (ContactTable.fldInvoiceTotalLineDescExpSource Is Nothing) Then
                ContactTable.fldInvoiceTotalLineDescExpSource = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceTotalLineDescExpSource")
            End If
        End Set
    End Property

    Public Property InvoiceTotalLineDescSource As Integer
        Get
            Return nz(ContactTable.fldInvoiceTotalLineDescSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoiceTotalLineDescSource OrElse (ContactTable.fldInvoiceTotalLineDescSource Is Nothing) Then
                ContactTable.fldInvoiceTotalLineDescSource = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceTotalLineDescSource")
            End If
        End Set
    End Property

    Public Property InvoiceTypeSource As Integer
        Get
            Return nz(ContactTable.fldInvoiceTypeSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoiceTypeSource OrElse (ContactTable.fldInvoiceTypeSource Is Nothing) Then
                ContactTable.fldInvoiceTypeSource = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceTypeSource")
            End If
        End Set
    End Property

    Public Property InvoiceUseClosingSource As Integer
        Get
            Return nz(ContactTable.fldInvoiceUseClosingSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoiceUseClosingSource OrElse (ContactTable.fldInvoiceUseClosingSource Is Nothing) Then
                ContactTable.fldInvoiceUseClosingSource = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceUseClosingSource")
            End If
        End Set
    End Property

    Public Property InvoiceUseHeaderSource As Integer
        Get
            Return nz(ContactTable.fldInvoiceUseHeaderSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoiceUseHeaderSource OrElse (ContactTable.fldInvoiceUseHeaderSource Is Nothing) Then
                ContactTable.fldInvoiceUseHeaderSource = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceUseHeaderSource")
            End If
        End Set
    End Property

    Public Property InvoiceUseLetterheadGraphicSource As Integer
        Get
            Return nz(ContactTable.fldInvoiceUseLetterheadGraphicSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoiceUseLetterheadGraphicSource OrElse (ContactTable.fldInvoiceUseLetterheadGraphicSource Is Nothing) Then
                ContactTable.fldInvoiceUseLetterheadGraphicSource = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceUseLetterheadGraphicSource")
            End If
        End Set
    End Property

    Public Property InvoiceUseLetterheadSource As Integer
        Get
            Return nz(ContactTable.fldInvoiceUseLetterheadSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoiceUseLetterheadSource OrElse (ContactTable.fldInvoiceUseLetterheadSource Is Nothing) Then
                ContactTable.fldInvoiceUseLetterheadSource = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceUseLetterheadSource")
            End If
        End Set
    End Property

    Public Property InvoiceZeroAmountDescSource As Integer
        Get
            Return nz(ContactTable.fldInvoiceZeroAmountDescSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> InvoiceZeroAmountDescSource OrElse (ContactTable.fldInvoiceZeroAmountDescSource Is Nothing) Then
                ContactTable.fldInvoiceZeroAmountDescSource = Value
                HasChanged = True
                NotifyPropertyChanged("InvoiceZeroAmountDescSource")
            End If
        End Set
    End Property

    Public Property LateChargeDescription As String
        Get
            Return nz(ContactTable.fldLateChargeDescription, "")
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            If Value <> LateChargeDescription OrElse (ContactTable.fldLateChargeDescription Is Nothing) Then
                ContactTable.fldLateChargeDescription = Value
                HasChanged = True
                NotifyPropertyChanged("LateChargeDescription")
            End If
        End Set
    End Property

    Public Property LateChargeDescriptionSource As Integer
        Get
            Return nz(ContactTable.fldLateChargeDescriptionSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> LateChargeDescriptionSource OrElse (ContactTable.fldLateChargeDescriptionSource Is Nothing) Then
                ContactTable.fldLateChargeDescriptionSource = Value
                HasChanged = True
                NotifyPropertyChanged("LateChargeDescriptionSource")
            End If
        End Set
    End Property

    Public Property LateChargeEnable As Boolean
        Get
            Return nz(ContactTable.fldLateChargeEnable, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> LateChargeEnable OrElse (ContactTable.fldLateChargeEnable Is Nothing) Then
                ContactTable.fldLateChargeEnable = Value
                HasChanged = True
                NotifyPropertyChanged("LateChargeEnable")
            End If
        End Set
    End Property

    Public Property LateChargeEnableSource As Integer
        Get
            Return nz(ContactTable.fldLateChargeEnableSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> LateChargeEnableSource OrElse (ContactTable.fldLateChargeEnableSource Is Nothing) Then
                ContactTable.fldLateChargeEnableSource = Value
                HasChanged = True
                NotifyPropertyChanged("LateChargeEnableSource")
            End If
        End Set
    End Property

    Public Property LateChargeFlatFee As Double
        Get
            Return nz(ContactTable.fldLateChargeFlatFee, 0R)
        End Get
        Set(ByVal Value As Double)
            If Value <> LateChargeFlatFee OrElse (ContactTable.fldLateChargeFlatFee Is Nothing) Then
                ContactTable.fldLateChargeFlatFee = Value
                HasChanged = True
                NotifyPropertyChanged("LateChargeFlatFee")
            End If
        End Set
    End Property

    Public Property LateChargeInterestRate As Double
        Get
            Return nz(ContactTable.fldLateChargeInterestRate, 0R)
        End Get
        Set(ByVal Value As Double)
            If Value <> LateChargeInterestRate OrElse (ContactTable.fldLateChargeInterestRate Is Nothing) Then
                ContactTable.fldLateChargeInterestRate = Value
                HasChanged = True
                NotifyPropertyChanged("LateChargeInterestRate")
            End If
        End Set
    End Property

    Public Property LateChargeType As Integer
        Get
            Return nz(ContactTable.fldLateChargeType, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> LateChargeType OrElse (ContactTable.fldLateChargeType Is Nothing) Then
                ContactTable.fldLateChargeType = Value
                HasChanged = True
                NotifyPropertyChanged("LateChargeType")
            End If
        End Set
    End Property

    Public Property LateChargeTypeSource As Integer
        Get
            Return nz(ContactTable.fldLateChargeTypeSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> LateChargeTypeSource OrElse (ContactTable.fldLateChargeTypeSource Is Nothing) Then
                ContactTable.fldLateChargeTypeSource = Value
                HasChanged = True
                NotifyPropertyChanged("LateChargeTypeSource")
            End If
        End Set
    End Property

    Public Property PaymentCouponLocation As Integer
        Get
            Return nz(ContactTable.PaymentCouponLocation, 0)
        End Get
        Set(ByVal Value As Integer)
            If Value <> PaymentCouponLocation OrElse (ContactTable.PaymentCouponLocation Is Nothing) Then
                ContactTable.PaymentCouponLocation = Value
                HasChanged = True
                NotifyPropertyChanged("PaymentCouponLocation")
            End If
        End Set
    End Property

    Public Property PaymentCouponLocationSource As Integer
        Get
            Return nz(ContactTable.PaymentCouponLocationSource, 1)
        End Get
        Set(ByVal Value As Integer)
            If Value <> PaymentCouponLocationSource OrElse (ContactTable.PaymentCouponLocationSource Is Nothing) Then
                ContactTable.PaymentCouponLocationSource = Value
                HasChanged = True
                NotifyPropertyChanged("PaymentCouponLocationSource")
            End If
        End Set
    End Property

    Public Property PrintInvoiceNumber As Boolean
        Get
            Return nz(ContactTable.fldPrintInvoiceNumber, False)
        End Get
        Set(ByVal Value As Boolean)
            If Value <> PrintInvoiceNumber OrElse (ContactTable.fldPrintInvoiceNumber Is Nothing) Then
                ContactTable.fldPrintInvoiceNumber = Value
                HasChanged = True
                NotifyPropertyChanged("PrintInvoiceNumber")
            End If
        End Set
    End Property

#End Region

#Region "Properties (Mapped to Contact Information)"
    Public Property AlwaysPrintAmountInTotals As Boolean
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return False
            Return nz(ContactTable.ContactInformations(0).AlwaysPrintAmountInTotals, False)
        End Get
        Set(ByVal value As Boolean)
            If AlwaysPrintAmountInTotals <> value Then
                ContactTable.ContactInformations(0).AlwaysPrintAmountInTotals = value
                HasChanged = True
                NotifyPropertyChanged("AlwaysPrintAmountInTotals")
            End If
        End Set
    End Property

    Public Property AlwaysPrintAmountInTotalsSource As Integer
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return 1
            Return Math.Abs(CInt(nz(ContactTable.ContactInformations(0).AlwaysPrintAmountInTotalsSource, True)))
        End Get
        Set(ByVal value As Integer)
            If AlwaysPrintAmountInTotalsSource <> value Then
                ContactTable.ContactInformations(0).AlwaysPrintAmountInTotalsSource = value
                HasChanged = True
                NotifyPropertyChanged("AlwaysPrintAmountInTotalsSource")
            End If
        End Set
    End Property

    Public Property GrandSubtotalDesc As String
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return ""
            Return nz(ContactTable.ContactInformations(0).GrandSubtotalDesc, "")
        End Get
        Set(ByVal value As String)
            If GrandSubtotalDesc <> value Then
                ContactTable.ContactInformations(0).GrandSubtotalDesc = value
                HasChanged = True
                NotifyPropertyChanged("GrandSubtotalDesc")
            End If
        End Set
    End Property

    Public Property GrandSubtotalDescSource As Integer
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return 1
            Return nz(ContactTable.ContactInformations(0).GrandSubtotalDescSource, 1)
        End Get
        Set(ByVal value As Integer)
            If GrandSubtotalDescSource <> value Then
                ContactTable.ContactInformations(0).GrandSubtotalDescSource = value
                HasChanged = True
                NotifyPropertyChanged("GrandSubtotalDescSource")
            End If
        End Set
    End Property

    Public Property HideZeroTimeCards As Boolean
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return False
            Return nz(ContactTable.ContactInformations(0).HideZeroTimeCards, False)
        End Get
        Set(ByVal value As Boolean)
            If HideZeroTimeCards <> value Then
                ContactTable.ContactInformations(0).HideZeroTimeCards = value
                HasChanged = True
                NotifyPropertyChanged("HideZeroTimeCards")
            End If
        End Set
    End Property

    Public Property HideZeroTimeCardsSource As Integer
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return 1
            Return nz(ContactTable.ContactInformations(0).HideZeroTimeCardsSource, 1)
        End Get
        Set(ByVal value As Integer)
            If HideZeroTimeCardsSource <> value Then
                ContactTable.ContactInformations(0).HideZeroTimeCardsSource = value
                HasChanged = True
                NotifyPropertyChanged("HideZeroTimeCardsSource")
            End If
        End Set
    End Property

    Public Property IncludeInFormLetters As Boolean
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return False
            Return nz(ContactTable.ContactInformations(0).IncludeInFormLetters, False)
        End Get
        Set(ByVal value As Boolean)
            ' A new contact gets its ContactInformation row on its first save, which sets this then.
            If ContactTable.ContactInformations.Count = 0 Then Return
            If IncludeInFormLetters <> value Then
                ContactTable.ContactInformations(0).IncludeInFormLetters = value
                HasChanged = True
                NotifyPropertyChanged("IncludeInFormLetters")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultPrimarySalesTaxDesc As String
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return ""
            Return nz(ContactTable.ContactInformations(0).fldSalesTaxDesc, "")
        End Get
        Set(ByVal value As String)
            If InvoiceDefaultPrimarySalesTaxDesc <> value Then
                ContactTable.ContactInformations(0).fldSalesTaxDesc = value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultPrimarySalesTaxDesc")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultPrintStaff As Boolean
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return False
            Return nz(ContactTable.ContactInformations(0).fldInvoiceDefaultPrintStaff, False)
        End Get
        Set(ByVal value As Boolean)
            If InvoiceDefaultPrintStaff <> value Then
                ContactTable.ContactInformations(0).fldInvoiceDefaultPrintStaff = value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultPrintStaff")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultPrintStaffOptions As Integer
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return 0
            Return nz(ContactTable.ContactInformations(0).fldInvoiceDefaultPrintStaffOptions, 0)
        End Get
        Set(ByVal value As Integer)
            If InvoiceDefaultPrintStaffOptions <> value Then
                ContactTable.ContactInformations(0).fldInvoiceDefaultPrintStaffOptions = value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultPrintStaffOptions")
            End If
        End Set
    End Property

    Public Property InvoiceDefaultSecondarySalesTaxDesc As String
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return ""
            Return nz(ContactTable.ContactInformations(0).fldSalesTaxDesc2, "")
        End Get
        Set(ByVal value As String)
            If InvoiceDefaultSecondarySalesTaxDesc <> value Then
                ContactTable.ContactInformations(0).fldSalesTaxDesc2 = value
                HasChanged = True
                NotifyPropertyChanged("InvoiceDefaultSecondarySalesTaxDesc")
            End If
        End Set
    End Property

    Public Property InvoiceFooterSize As InvoiceManager.FooterSize
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return InvoiceManager.FooterSize.HalfInch
            Return nz(ContactTable.ContactInformations(0).InvoiceFooterSize, InvoiceManager.FooterSize.HalfInch)
        End Get
        Set(ByVal value As InvoiceManager.FooterSize)
            If InvoiceFooterSize <> value Then
                ContactTable.ContactInformations(0).InvoiceFooterSize = value
                HasChanged = True
                NotifyPropertyChanged("InvoiceFooterSize")
            End If
        End Set
    End Property

    Public Property InvoiceFooterSizeSource As Integer
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return 1
            Return nz(ContactTable.ContactInformations(0).InvoiceFooterSource, 1)
        End Get
        Set(ByVal value As Integer)
            If InvoiceFooterSizeSource <> value Then
                ContactTable.ContactInformations(0).InvoiceFooterSource = value
                HasChanged = True
                NotifyPropertyChanged("InvoiceFooterSizeSource")
            End If
        End Set
    End Property

    Public Property InvoicePrimarySalesTaxDescSource As Integer
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return 1
            Return nz(ContactTable.ContactInformations(0).fldSalesTaxDescSource, 1)
        End Get
        Set(ByVal value As Integer)
            If InvoicePrimarySalesTaxDescSource <> value Then
                ContactTable.ContactInformations(0).fldSalesTaxDescSource = value
                HasChanged = True
                NotifyPropertyChanged("InvoicePrimarySalesTaxDescSource")
            End If
        End Set
    End Property

    Public Property InvoicePrintStaffSource As Integer
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return 1
            Return nz(ContactTable.ContactInformations(0).fldInvoicePrintStaffSource, 1)
        End Get
        Set(ByVal value As Integer)
            If InvoicePrintStaffSource <> value Then
                ContactTable.ContactInformations(0).fldInvoicePrintStaffSource = value
                HasChanged = True
                NotifyPropertyChanged("InvoicePrintStaffSource")
            End If
        End Set
    End Property

    Public Property InvoiceSecondarySalesTaxDescSource As Integer
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return 1
            Return nz(ContactTable.ContactInformations(0).fldSalesTaxDescSource2, 1)
        End Get
        Set(ByVal value As Integer)
            If InvoiceSecondarySalesTaxDescSource <> value Then
                ContactTable.ContactInformations(0).fldSalesTaxDescSource2 = value
                HasChanged = True
                NotifyPropertyChanged("InvoiceSecondarySalesTaxDescSource")
            End If
        End Set
    End Property

    Public Property PageMargin As InvoiceManager.PageMargin
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return InvoiceManager.PageMargin.Half
            Return nz(ContactTable.ContactInformations(0).PageMargin, InvoiceManager.PageMargin.Half)
        End Get
        Set(ByVal value As InvoiceManager.PageMargin)
            If PageMargin <> value Then
                ContactTable.ContactInformations(0).PageMargin = value
                HasChanged = True
                NotifyPropertyChanged("PageMargin")
            End If
        End Set
    End Property

    Public Property PageMarginSource As Integer
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return 1
            Return nz(ContactTable.ContactInformations(0).PageMarginSource, 1)
        End Get
        Set(ByVal value As Integer)
            If PageMarginSource <> value Then
                ContactTable.ContactInformations(0).PageMarginSource = value
                HasChanged = True
                NotifyPropertyChanged("PageMarginSource")
            End If
        End Set
    End Property

    Public Property PrintAccountNumber As Boolean
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return False
            Return nz(ContactTable.ContactInformations(0).PrintAccountNumber, False)
        End Get
        Set(ByVal value As Boolean)
            If PrintAccountNumber <> value Then
                ContactTable.ContactInformations(0).PrintAccountNumber = value
                HasChanged = True
                NotifyPropertyChanged("PrintAccountNumber")
            End If
        End Set
    End Property

    Public Property PrintAccountNumberSource As Integer
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return 1
            Return Math.Abs(CInt(nz(ContactTable.ContactInformations(0).PrintAccountNumberSource, True)))
        End Get
        Set(ByVal value As Integer)
            If PrintAccountNumberSource <> value Then
                ContactTable.ContactInformations(0).PrintAccountNumberSource = value
                HasChanged = True
                NotifyPropertyChanged("PrintAccountNumberSource")
            End If
        End Set
    End Property

    Public Property PrintExpense As Boolean
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return False
            Return nz(ContactTable.ContactInformations(0).PrintExpense, False)
        End Get
        Set(ByVal value As Boolean)
            If PrintExpense <> value Then
                ContactTable.ContactInformations(0).PrintExpense = value
                HasChanged = True
                NotifyPropertyChanged("PrintExpense")
            End If
        End Set
    End Property

    Public Property PrintExpenseSource As Integer
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return 1
            Return nz(ContactTable.ContactInformations(0).PrintExpenseSource, 1)
        End Get
        Set(ByVal value As Integer)
            If PrintExpenseSource <> value Then
                ContactTable.ContactInformations(0).PrintExpenseSource = value
                HasChanged = True
                NotifyPropertyChanged("PrintExpenseSource")
            End If
        End Set
    End Property

    Public Property PrintSecondPageHeader As Boolean
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return False
            Return nz(ContactTable.ContactInformations(0).PrintSecondPageHeader, False)
        End Get
        Set(ByVal value As Boolean)
            If PrintSecondPageHeader <> value Then
                ContactTable.ContactInformations(0).PrintSecondPageHeader = value
                HasChanged = True
                NotifyPropertyChanged("PrintSecondPageHeader")
            End If
        End Set
    End Property

    Public Property PrintSecondPageHeaderSource As Integer
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return 1
            Return nz(ContactTable.ContactInformations(0).PrintSecondPageHeaderSource, 1)
        End Get
        Set(ByVal value As Integer)
            If PrintSecondPageHeaderSource <> value Then
                ContactTable.ContactInformations(0).PrintSecondPageHeaderSource = value
                HasChanged = True
                NotifyPropertyChanged("PrintSecondPageHeaderSource")
            End If
        End Set
    End Property

#End Region

#Region "Properties (Sensitive data)"
    Public Property ContactBankAddress As String
        Get
            Return SensitiveValue("ContactBankAddress")
        End Get
        Set(ByVal value As String)
            SetSensitiveValue("ContactBankAddress", value)
        End Set
    End Property

    Public Property ContactBankBranch As String
        Get
            Return SensitiveValue("ContactBankBranch")
        End Get
        Set(ByVal value As String)
            SetSensitiveValue("ContactBankBranch", value)
        End Set
    End Property

    Public Property ContactBankCity As String
        Get
            Return SensitiveValue("ContactBankCity")
        End Get
        Set(ByVal value As String)
            SetSensitiveValue("ContactBankCity", value)
        End Set
    End Property

    Public Property ContactBankExt As String
        Get
            Return SensitiveValue("ContactBankExt")
        End Get
        Set(ByVal value As String)
            SetSensitiveValue("ContactBankExt", value)
        End Set
    End Property

    Public Property ContactBankFax As String
        Get
            Return SensitiveValue("ContactBankFax")
        End Get
        Set(ByVal value As String)
            SetSensitiveValue("ContactBankFax", value)
        End Set
    End Property

    Public Property ContactBankName As String
        Get
            Return SensitiveValue("ContactBankName")
        End Get
        Set(ByVal value As String)
            SetSensitiveValue("ContactBankName", value)
        End Set
    End Property

    Public Property ContactBankPhone As String
        Get
            Return SensitiveValue("ContactBankPhone")
        End Get
        Set(ByVal value As String)
            SetSensitiveValue("ContactBankPhone", value)
        End Set
    End Property

    Public Property ContactBankZipCode As String
        Get
            Return SensitiveValue("ContactBankZipCode")
        End Get
        Set(ByVal value As String)
            SetSensitiveValue("ContactBankZipCode", value)
        End Set
    End Property

    Public Property ContactEmployer As String
        Get
            Return SensitiveValue("ContactEmployer")
        End Get
        Set(ByVal value As String)
            SetSensitiveValue("ContactEmployer", value)
        End Set
    End Property

    Public Property ContactExperience As String
        Get
            Return SensitiveValue("ContactExperience")
        End Get
        Set(ByVal value As String)
            SetSensitiveValue("ContactExperience", value)
        End Set
    End Property

    Public Property ContactObjective As String
        Get
            Return SensitiveValue("ContactObjective")
        End Get
        Set(ByVal value As String)
            SetSensitiveValue("ContactObjective", value)
        End Set
    End Property

    Public Property ContactWorkAddress As String
        Get
            Return SensitiveValue("ContactWorkAddress")
        End Get
        Set(ByVal value As String)
            SetSensitiveValue("ContactWorkAddress", value)
        End Set
    End Property

    Public Property ContactWorkCity As String
        Get
            Return SensitiveValue("ContactWorkCity")
        End Get
        Set(ByVal value As String)
            SetSensitiveValue("ContactWorkCity", value)
        End Set
    End Property

    Public Property ContactWorkSuite As String
        Get
            Return SensitiveValue("ContactWorkSuite")
        End Get
        Set(ByVal value As String)
            SetSensitiveValue("ContactWorkSuite", value)
        End Set
    End Property

    Public Property ContactWorkZipCode As String
        Get
            Return SensitiveValue("ContactWorkZipCode")
        End Get
        Set(ByVal value As String)
            SetSensitiveValue("ContactWorkZipCode", value)
        End Set
    End Property

    Public Property DriverLicense As String
        Get
            Return SensitiveValue("DriverLicense")
        End Get
        Set(ByVal value As String)
            SetSensitiveValue("DriverLicense", value)
        End Set
    End Property

    Public Property DriverLicenseIssuingEntity As String
        Get
            Return SensitiveValue("DriverLicenseIssuingEntity")
        End Get
        Set(ByVal value As String)
            SetSensitiveValue("DriverLicenseIssuingEntity", value)
        End Set
    End Property

    Public Property FEIN As String
        Get
            Return SensitiveValue("FEIN")
        End Get
        Set(ByVal value As String)
            SetSensitiveValue("FEIN", value)
        End Set
    End Property

    Public Property GreenCard As String
        Get
            Return SensitiveValue("GreenCard")
        End Get
        Set(ByVal value As String)
            SetSensitiveValue("GreenCard", value)
        End Set
    End Property

    Public Property GreenCardIssuingEntity As String
        Get
            Return SensitiveValue("GreenCardIssuingEntity")
        End Get
        Set(ByVal value As String)
            SetSensitiveValue("GreenCardIssuingEntity", value)
        End Set
    End Property

    Public Property Passport As String
        Get
            Return SensitiveValue("Passport")
        End Get
        Set(ByVal value As String)
            SetSensitiveValue("Passport", value)
        End Set
    End Property

    Public Property PassportIssuingEntity As String
        Get
            Return SensitiveValue("PassportIssuingEntity")
        End Get
        Set(ByVal value As String)
            SetSensitiveValue("PassportIssuingEntity", value)
        End Set
    End Property

    Public Property ContactBankStateID As Integer
        Get
            Return CInt(Val(SensitiveValue("ContactBankStateID")))
        End Get
        Set(ByVal value As Integer)
            SetSensitiveValue("ContactBankStateID", value.ToString(Globalization.CultureInfo.InvariantCulture))
        End Set
    End Property

    Public Property ContactWorkStateID As Integer
        Get
            Return CInt(Val(SensitiveValue("ContactWorkStateID")))
        End Get
        Set(ByVal value As Integer)
            SetSensitiveValue("ContactWorkStateID", value.ToString(Globalization.CultureInfo.InvariantCulture))
        End Set
    End Property

    Public Property ContactIncome As Double
        Get
            Return Val(SensitiveValue("ContactIncome"))
        End Get
        Set(ByVal value As Double)
            SetSensitiveValue("ContactIncome", value.ToString(Globalization.CultureInfo.InvariantCulture))
        End Set
    End Property

    Public Property ContactJointIncome As Double
        Get
            Return Val(SensitiveValue("ContactJointIncome"))
        End Get
        Set(ByVal value As Double)
            SetSensitiveValue("ContactJointIncome", value.ToString(Globalization.CultureInfo.InvariantCulture))
        End Set
    End Property

    Public Property ContactLifeInsurance As Double
        Get
            Return Val(SensitiveValue("ContactLifeInsurance"))
        End Get
        Set(ByVal value As Double)
            SetSensitiveValue("ContactLifeInsurance", value.ToString(Globalization.CultureInfo.InvariantCulture))
        End Set
    End Property

    Public Property ContactLiquidAssets As Double
        Get
            Return Val(SensitiveValue("ContactLiquidAssets"))
        End Get
        Set(ByVal value As Double)
            SetSensitiveValue("ContactLiquidAssets", value.ToString(Globalization.CultureInfo.InvariantCulture))
        End Set
    End Property

    Public Property ContactNetWorth As Double
        Get
            Return Val(SensitiveValue("ContactNetWorth"))
        End Get
        Set(ByVal value As Double)
            SetSensitiveValue("ContactNetWorth", value.ToString(Globalization.CultureInfo.InvariantCulture))
        End Set
    End Property

    Public Property ContactSpouseIncome As Double
        Get
            Return Val(SensitiveValue("ContactSpouseIncome"))
        End Get
        Set(ByVal value As Double)
            SetSensitiveValue("ContactSpouseIncome", value.ToString(Globalization.CultureInfo.InvariantCulture))
        End Set
    End Property

    Public Property ContactSpouseTaxBracket As Double
        Get
            Return Val(SensitiveValue("ContactSpouseTaxBracket"))
        End Get
        Set(ByVal value As Double)
            SetSensitiveValue("ContactSpouseTaxBracket", value.ToString(Globalization.CultureInfo.InvariantCulture))
        End Set
    End Property

    Public Property ContactTaxBracket As Double
        Get
            Return Val(SensitiveValue("ContactTaxBracket"))
        End Get
        Set(ByVal value As Double)
            SetSensitiveValue("ContactTaxBracket", value.ToString(Globalization.CultureInfo.InvariantCulture))
        End Set
    End Property

    Public Property DriverLicenseExpDate As Date?
        Get
            Return SensitiveDate("DriverLicenseExpDate")
        End Get
        Set(ByVal value As Date?)
            SetSensitiveDate("DriverLicenseExpDate", value)
        End Set
    End Property

    Public Property DriverLicenseIssueDate As Date?
        Get
            Return SensitiveDate("DriverLicenseIssueDate")
        End Get
        Set(ByVal value As Date?)
            SetSensitiveDate("DriverLicenseIssueDate", value)
        End Set
    End Property

    Public Property GreenCardExpDate As Date?
        Get
            Return SensitiveDate("GreenCardExpDate")
        End Get
        Set(ByVal value As Date?)
            SetSensitiveDate("GreenCardExpDate", value)
        End Set
    End Property

    Public Property GreenCardIssueDate As Date?
        Get
            Return SensitiveDate("GreenCardIssueDate")
        End Get
        Set(ByVal value As Date?)
            SetSensitiveDate("GreenCardIssueDate", value)
        End Set
    End Property

    Public Property PassportExpDate As Date?
        Get
            Return SensitiveDate("PassportExpDate")
        End Get
        Set(ByVal value As Date?)
            SetSensitiveDate("PassportExpDate", value)
        End Set
    End Property

    Public Property PassportIssueDate As Date?
        Get
            Return SensitiveDate("PassportIssueDate")
        End Get
        Set(ByVal value As Date?)
            SetSensitiveDate("PassportIssueDate", value)
        End Set
    End Property

#End Region

#Region "Merge field values (BaseTemplateGenerator)"
    Public ReadOnly Property ClientSince As Date?
        Get
            Return ContactTable.fldClientSince
        End Get
    End Property

    Public ReadOnly Property DOI As Date?
        Get
            Return ContactTable.fldDOI
        End Get
    End Property

    Public ReadOnly Property CustomerNumber As String
        Get
            Return nz(ContactTable.fldCustomerNumber, "")
        End Get
    End Property

    Public ReadOnly Property CustServPhone As String
        Get
            Return nz(ContactTable.fldCustServPhone, "")
        End Get
    End Property

    Public ReadOnly Property EDDNumber As String
        Get
            Return nz(ContactTable.fldEDDNumber, "")
        End Get
    End Property

    Public ReadOnly Property ExtraPhone1Desc As String
        Get
            Return nz(ContactTable.fldExtraPhone1Desc, "")
        End Get
    End Property

    Public ReadOnly Property ExtraPhone2 As String
        Get
            Return nz(ContactTable.fldExtraPhone2, "")
        End Get
    End Property

    Public ReadOnly Property ExtraPhone2Desc As String
        Get
            Return nz(ContactTable.fldExtraPhone2Desc, "")
        End Get
    End Property

    Public ReadOnly Property ContactTypeString As String
        Get
            Return GetContactTypeDesc(nz(ContactTypeID, 0))
        End Get
    End Property

    Public ReadOnly Property ProfessionIDString As String
        Get
            Return GetProfessionDesc(ProfessionID)
        End Get
    End Property

    Public ReadOnly Property IndustryDesc As String
        Get
            Return nz(DLookup("fldIndustry", "valTblIndustry", "fldIndustryID = @p0", New System.Data.SqlClient.SqlParameter("@p0", nz(ContactTable.fldIndustryID, 0))), "")
        End Get
    End Property
#End Region

End Class
