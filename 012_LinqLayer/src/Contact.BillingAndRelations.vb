' Exposes a contact's billing, late-fee, portal and invoice-layout settings, most of them stored
' on the first row of ContactTable.ContactInformations, plus name and summary strings that call
' into DataStoreRepository. Related data (invoices, time cards, payments, documents, calls,
' to-dos, projects, appointments) comes through manager objects that are created on first access
' and then reused. Setters mark the object with HasChanged, and some also raise PropertyChanged.
' Save and Refresh only raise events, so persistence and reload happen in whatever code handles
' SaveRequested and RefreshRequested. The changedFields list is checked against fixed field-name
' lists to classify an edit as critical or major.
Imports System.ComponentModel
Imports System.Data.Linq
Imports System.IO

Partial Public Class Contact
    Inherits ManagedDTO
    Implements INotifyPropertyChanged
    Implements IQbRefItem

    ''' <summary>
    ''' Cache for the encrypted data block. Nothing means it has not been loaded yet. SensitiveData
    ''' fills it on first read, RefreshSensitiveData clears it, and SensitiveDataAccessed reports
    ''' whether it is set.
    ''' </summary>
    Private _sInfo As XElement

    ''' <summary>
    ''' Each manager is built from the ContactID current at its first access and is kept afterwards,
    ''' so later reads reuse that same instance.
    ''' </summary>
    Private _im As InvoiceManager
    Private _tcm As TimeCardManager
    Private _pm As PaymentManager
    Private _dm As DocumentManager
    Private _pjm As ProjectManager

    ''' <summary>
    ''' Decodes the stored MapImage binary into a Bitmap. It returns Nothing when there is no
    ''' binary, when the byte array is empty, or when decoding throws.
    ''' </summary>
    Public Property MapPortrait As System.Drawing.Image
        Get
            Try
                If MapImage Is Nothing Then Return Nothing
                Dim bary() As Byte = MapImage.ToArray
                If bary.Count = 0 Then Return Nothing
                ' The MemoryStream is not disposed because a GDI+ bitmap built from a stream needs
                ' that stream to stay open for the image's lifetime.
                Return Drawing.Bitmap.FromStream(New IO.MemoryStream(bary))
            Catch ex As Exception
                Return Nothing
            End Try

        End Get
        Set(value As System.Drawing.Image)
            ' Encodes the image as PNG by saving it to a fixed file name in the roaming AppData
            ' folder and reading that file back. Each call overwrites the same tmpimg.png. Any
            ' exception, including one from a Nothing value, is swallowed and leaves MapImage and
            ' HasChanged untouched.
            Try
                Dim tmp As New System.IO.MemoryStream()
                Dim fname As String
                fname = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                fname = My.Computer.FileSystem.CombinePath(fname, "tmpimg.png")
                value.Save(fname, System.Drawing.Imaging.ImageFormat.Png)
                Dim finfo As New FileInfo(fname)
                Dim fs As FileStream = finfo.OpenRead()
                ' VB array bounds are inclusive, so Length - 1 gives an array of exactly Length
                ' bytes.
                Dim buf(fs.Length - 1) As Byte
                fs.Read(buf, 0, fs.Length)
                fs.Close()
                MapImage = New Binary(buf)
                HasChanged = True
            Catch ex As Exception

            End Try
        End Set
    End Property

    ''' <summary>
    ''' The getters read row 0 of ContactInformations and return a default when the row is missing.
    ''' The setters index row 0 directly, so they expect that row to exist. This setter and
    ''' PrintProgressBillTitle set HasChanged even when the value is unchanged.
    ''' </summary>
    Public Property PrintProgressBillTitleSource As Integer
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return 0
            Return CInt(nz(ContactTable.ContactInformations(0).PrintProgressBillTitleSource, 0))
        End Get
        Set(value As Integer)
            ContactTable.ContactInformations(0).PrintProgressBillTitleSource = value
            HasChanged = True
        End Set
    End Property

    Public Property PrintProgressBillTitle As Boolean
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return False
            Return CBool(nz(ContactTable.ContactInformations(0).PrintProgressBillTitle, 0))
        End Get
        Set(value As Boolean)
            ContactTable.ContactInformations(0).PrintProgressBillTitle = value
            HasChanged = True
        End Set
    End Property

    ''' <summary>
    ''' The late-fee setters compare against the getter first, so HasChanged is raised only on a
    ''' real difference. The Source properties default to 1 when no row exists, while their value
    ''' counterparts default to 0.
    ''' </summary>
    Public Property LateFeeGracePeriodSource As Integer
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return 1
            Return CInt(nz(ContactTable.ContactInformations(0).LateFeeGracePeriodSource, 1))
        End Get
        Set(value As Integer)
            If value <> LateFeeGracePeriodSource Then
                ContactTable.ContactInformations(0).LateFeeGracePeriodSource = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property LateFeeGracePeriod As Integer
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return 0
            Return CInt(nz(ContactTable.ContactInformations(0).LateFeeGracePeriod, 0))
        End Get
        Set(value As Integer)
            If value <> LateFeeGracePeriod Then
                ContactTable.ContactInformations(0).LateFeeGracePeriod = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property LateFeeGracePeriodUnit As Integer
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return 0
            Return CInt(nz(ContactTable.ContactInformations(0).LateFeeGracePeriodUnit, 0))
        End Get
        Set(value As Integer)
            If value <> LateFeeGracePeriodUnit Then
                ContactTable.ContactInformations(0).LateFeeGracePeriodUnit = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property LateFeeInterestPeriodSoruce As Integer
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return 1
            Return CInt(nz(ContactTable.ContactInformations(0).LateFeeInterestPeriodSoruce, 1))
        End Get
        Set(value As Integer)
            If value <> LateFeeInterestPeriodSoruce Then
                ContactTable.ContactInformations(0).LateFeeInterestPeriodSoruce = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property LateFeeInterestPeriod As Integer
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return 0
            Return CInt(nz(ContactTable.ContactInformations(0).LateFeeInterestPeriod, 0))
        End Get
        Set(value As Integer)
            If value <> LateFeeInterestPeriod Then
                ContactTable.ContactInformations(0).LateFeeInterestPeriod = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property LateFeeInterestPeriodUnit As Integer
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return 0
            Return CInt(nz(ContactTable.ContactInformations(0).LateFeeInterestPeriodUnit, 0))
        End Get
        Set(value As Integer)
            If value <> LateFeeInterestPeriodUnit Then
                ContactTable.ContactInformations(0).LateFeeInterestPeriodUnit = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property LateFeeDoNotCalcOptionSource As Integer
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return 1
            Return CInt(nz(ContactTable.ContactInformations(0).LateFeeDoNotCalcOptionSource, 1))
        End Get
        Set(value As Integer)
            If value <> LateFeeDoNotCalcOptionSource Then
                ContactTable.ContactInformations(0).LateFeeDoNotCalcOptionSource = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property LateFeeDoNotCalcOption As Integer
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return 0
            Return CInt(nz(ContactTable.ContactInformations(0).LateFeeDoNotCalcOption, 0))
        End Get
        Set(value As Integer)
            If value <> LateFeeDoNotCalcOption Then
                ContactTable.ContactInformations(0).LateFeeDoNotCalcOption = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property LateFeeDoNotCalcDays As Integer
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return 0
            Return CInt(nz(ContactTable.ContactInformations(0).LateFeeDoNotCalcDays, 0))
        End Get
        Set(value As Integer)
            If value <> LateFeeDoNotCalcDays Then
                ContactTable.ContactInformations(0).LateFeeDoNotCalcDays = value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored as a fraction. MonthlyInterestRateDisplay presents it as a percentage.
    ''' </summary>
    Public Property MonthlyInterestRate As Double
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return 0.0
            Return CDbl(nz(ContactTable.ContactInformations(0).MonthlyInterestRate, 0))
        End Get
        Set(value As Double)
            If value <> MonthlyInterestRate Then
                ContactTable.ContactInformations(0).MonthlyInterestRate = value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Percentage view of LateChargeInterestRate. A stored 0.18 reads as 18, and entering 1.5
    ''' stores 0.015.
    ''' </summary>
    Public Property AnnualInterestRateDisplay As Double
        Get
            Return LateChargeInterestRate * 100
        End Get
        Set(value As Double)
            LateChargeInterestRate = value / 100
        End Set
    End Property

    ''' <summary>
    ''' Same scaling for the monthly rate: a stored 0.015 reads as 1.5.
    ''' </summary>
    Public Property MonthlyInterestRateDisplay As Double
        Get
            Return MonthlyInterestRate * 100
        End Get
        Set(value As Double)
            MonthlyInterestRate = value / 100
        End Set
    End Property

    ''' <summary>
    ''' The getter loads from ContactManager.GetEncryptedData once and then serves the cache. The
    ''' setter updates the cache and writes immediately through SaveEncryptedData, without touching
    ''' HasChanged and independently of Save.
    ''' </summary>
    Public Property SensitiveData As XElement
        Get
            If _sInfo Is Nothing Then
                _sInfo = ContactManager.GetEncryptedData(ContactID)
            End If
            Return _sInfo
        End Get
        Set(value As XElement)
            _sInfo = value
            ContactManager.SaveEncryptedData(ContactID, value)
        End Set
    End Property

    ''' <summary>
    ''' True once SensitiveData has been read or assigned, until RefreshSensitiveData clears it.
    ''' </summary>
    Friend ReadOnly Property SensitiveDataAccessed As Boolean
        Get
            Return (_sInfo IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' The setter also writes when the column is null, even if the getter already reports the same
    ''' value. For example, assigning 0 to a row whose PortalID is null stores 0 and raises
    ''' HasChanged.
    ''' </summary>
    Public Property PortalID As Integer
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return 0
            Return CInt(nz(ContactTable.ContactInformations(0).PortalID, 0))
        End Get
        Set(value As Integer)
            If Not ContactTable.ContactInformations(0).PortalID.HasValue OrElse PortalID <> value Then
                ContactTable.ContactInformations(0).PortalID = value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same null-aware write as PortalID. The getter reads the same first row through First instead
    ''' of index 0.
    ''' </summary>
    Public Property PortalUserID As Integer
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return 0
            Return CInt(nz(ContactTable.ContactInformations.First.PortalUserID, 0L))
        End Get
        Set(value As Integer)
            If Not ContactTable.ContactInformations(0).PortalUserID.HasValue OrElse PortalUserID <> value Then
                ContactTable.ContactInformations(0).PortalUserID = value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Wraps the related record in a new Contact on every read. Two reads therefore give separate
    ''' objects, each with its own lazily created managers.
    ''' </summary>
    Public ReadOnly Property BillingContact As Contact
        Get
            If ContactTable.fly IsNot Nothing Then
                Return New Contact(ContactTable.fly)
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty string when BillingContactID is zero or negative, and skips the lookup in
    ''' that case.
    ''' </summary>
    Public ReadOnly Property BillingContactName As String
        Get
            If BillingContactID > 0 Then Return DataStoreRepository.GetCompanyName(BillingContactID)
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' The account-manager and billing-manager strings run a repository lookup on every read and
    ''' are not cached.
    ''' </summary>
    Public ReadOnly Property AccountManagerName As String
        Get
            Return DataStoreRepository.GetEmployeeName(AssignedEmpID)
        End Get
    End Property

    Public ReadOnly Property AccountManagerInitials As String
        Get
            Return DataStoreRepository.GetEmployeeInitials(AssignedEmpID)
        End Get
    End Property

    Public ReadOnly Property AccountManagerFirstInitialLastName As String
        Get
            Return DataStoreRepository.GetEmployeeFirstInitialLastName(AssignedEmpID)
        End Get
    End Property

    Public ReadOnly Property AccountManagerInitialsAndName As String
        Get
            ' Makes two lookups and joins them as initials, a spaced hyphen, then the full name.
            Return AccountManagerInitials + " - " + AccountManagerName
        End Get
    End Property

    Public ReadOnly Property BillingManagerName As String
        Get
            Return DataStoreRepository.GetEmployeeName(BillingManagerID)
        End Get
    End Property

    Public ReadOnly Property BillingManagerInitials As String
        Get
            Return DataStoreRepository.GetEmployeeInitials(BillingManagerID)
        End Get
    End Property

    Public ReadOnly Property BillingManagerFirstInitialLastName As String
        Get
            Return DataStoreRepository.GetEmployeeFirstInitialLastName(BillingManagerID)
        End Get
    End Property

    Public ReadOnly Property BillingManagerInitialsAndName As String
        Get
            Return BillingManagerInitials + " - " + BillingManagerName
        End Get
    End Property

    ''' <summary>
    ''' The manager properties below share one pattern: create on the first read using ContactID,
    ''' then return the cached instance.
    ''' </summary>
    Public ReadOnly Property Invoices As InvoiceManager
        Get
            If _im Is Nothing Then
                _im = New InvoiceManager(ContactID)
            End If
            Return _im
        End Get
    End Property

    Public ReadOnly Property TimeCards As TimeCardManager
        Get
            If _tcm Is Nothing Then
                ' The IDType argument tells TimeCardManager that the ID passed is a contact ID.
                _tcm = New TimeCardManager(ContactID, TimeCardManager.IDType.ContactID)
            End If
            Return _tcm
        End Get
    End Property

    Public ReadOnly Property Payments As PaymentManager
        Get
            If _pm Is Nothing Then
                _pm = New PaymentManager(ContactID)
            End If
            Return _pm
        End Get
    End Property

    Public ReadOnly Property Documents As DocumentManager
        Get
            If _dm Is Nothing Then
                _dm = New DocumentManager(ContactID)
            End If
            Return _dm
        End Get
    End Property

    Public ReadOnly Property Calls As CallsManager
        Get
            If _cm Is Nothing Then
                _cm = New CallsManager(ContactID)
            End If
            Return _cm
        End Get
    End Property

    Public ReadOnly Property Todos As ToDoManager
        Get
            If _tm Is Nothing Then
                _tm = New ToDoManager(ContactID)
            End If
            Return _tm
        End Get
    End Property

    Public ReadOnly Property Projects As ProjectManager
        Get
            If _pjm Is Nothing Then
                _pjm = New ProjectManager(ContactID, True)
            End If
            Return _pjm
        End Get
    End Property

    Public ReadOnly Property Appointments As ScheduleManager
        Get
            If _sm Is Nothing Then
                _sm = New ScheduleManager(ContactID, True)
            End If
            Return _sm
        End Get
    End Property

    ''' <summary>
    ''' Builds a fixed label padded with three spaces. The short date and four spaces are appended
    ''' only when ModifiedDate is not NullDate, and staff initials only when ModifiedBy is positive.
    ''' A contact with neither yields just "Modified   ".
    ''' </summary>
    Public ReadOnly Property ModifiedByString As String
        Get

            Dim result = "Modified   "
            If Not ModifiedDate = NullDate Then result &= ModifiedDate.ToShortDateString & "    "
            If ModifiedBy > 0 Then
                result &= GetStaffInitials(ModifiedBy)
            End If
            Return result
        End Get
    End Property
    ''' <summary>
    ''' Same layout as ModifiedByString, using the creation date and creator.
    ''' </summary>
    Public ReadOnly Property CreatedByString As String
        Get
            Dim result = "Created   "
            If Not CreatedDate = NullDate Then result &= CreatedDate.ToShortDateString & "    "
            If CreatedBy > 0 Then
                result &= GetStaffInitials(CreatedBy)
            End If
            Return result
        End Get
    End Property
    ''' <summary>
    ''' Returns an empty string unless ReferredBy holds a positive contact ID, which is resolved to
    ''' a company name.
    ''' </summary>
    Public ReadOnly Property ReferredByString As String
        Get
            Dim result As String = ""
            If ReferredBy > 0 Then
                result = DataStoreRepository.GetCompanyName(ReferredBy)
            End If
            Return result
        End Get
    End Property
    ''' <summary>
    ''' Looks up the newest invoice by fldInvoiceDate for this contact, limited to statuses 3, 4 and
    ''' 5 and to non-negative amounts. The SQL adds discount and finance charge, treating nulls as
    ''' 0: amount 100, discount 5 and a null finance charge give 105. The total is rounded to two
    ''' places, then formatted with the Currency style. ContactID is concatenated into the query
    ''' text.
    ''' </summary>
    Public ReadOnly Property LastInvoice As String
        Get
            Return Format(Math.Round(nz(DLookup _
            ("TOP 1 fldInvoiceAmount + isnull(fldInvoiceDiscount, 0) + isnull(fldFinanceChargeAmount, 0)", _
            "tblInvoice", "fldInvoiceContactID = " & ContactID & " AND fldInvoiceStatusID IN ( 3,4,5 )" _
             & " AND fldInvoiceAmount >= 0 ORDER BY fldInvoiceDate DESC"), 0), 2).ToString, "Currency")
        End Get
    End Property

    ''' <summary>
    ''' Unlike most settings here, a change also sets NeedsSync and raises PropertyChanged.
    ''' </summary>
    Public Property LacerteID As String

        Get
            Return nz(ContactTable.LacerteID, "")
        End Get
        Set(value As String)
            If Not value = LacerteID Then
                ContactTable.LacerteID = value
                HasChanged = True
                NeedsSync = True
                NotifyPropertyChanged("LacerteID")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Takes the tax type of the first LacerteFilePathManager entry whose lstEntityIDs contains
    ''' this contact's entity type, or Nothing if none match. EntityTypeID.Value throws when
    ''' EntityTypeID has no value.
    ''' </summary>
    Public ReadOnly Property LacerteTaxType As String
        Get
            Return (From l In New LacerteFilePathManager(CompanyID) Where l.lstEntityIDs.Contains(EntityTypeID.Value) Select TaxType = l.LacerteTaxType).FirstOrDefault
        End Get
    End Property
    ''' <summary>
    ''' FirstOrDefault yields Nothing when no changed field is in CriticalFields, so IsNullOrEmpty
    ''' turns a match into True and no match into False. changedFields must be assigned before this
    ''' is read.
    ''' </summary>
    Friend ReadOnly Property IsCriticalChange As Boolean
        Get
            Return Not String.IsNullOrEmpty(changedFields.FirstOrDefault(Function(x) CriticalFields.Contains(x)))
        End Get
    End Property
    ''' <summary>
    ''' Same test as IsCriticalChange, against MajorFields.
    ''' </summary>
    Friend ReadOnly Property IsMajorChange As Boolean
        Get
            Return Not String.IsNullOrEmpty(changedFields.FirstOrDefault(Function(x) MajorFields.Contains(x)))
        End Get
    End Property

    ''' <summary>
    ''' The stored value is a semicolon-separated list with empty entries dropped, so "a;;b" yields
    ''' two items. With no row or an empty column, the getter falls back to a one-item list holding
    ''' EmailAddress, or to an empty list if that is empty too.
    ''' </summary>
    Public Property BillingEmailAddresses As List(Of String)
        Get

            If ContactTable.ContactInformations.Count = 0 OrElse String.IsNullOrEmpty(ContactTable.ContactInformations(0).BillingEmailAddresses) Then
                If String.IsNullOrEmpty(EmailAddress) Then Return New List(Of String)
                Return New List(Of String)({EmailAddress})
            End If
            Return ContactTable.ContactInformations(0).BillingEmailAddresses.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries).ToList

        End Get
        Set(value As List(Of String))
            ' VB string comparison treats Nothing as equal to "", so joining an empty list would
            ' not differ from a null column. The second clause forces the write in that case,
            ' storing "" and raising HasChanged.
            If ContactTable.ContactInformations(0).BillingEmailAddresses <> String.Join(";", value) OrElse ContactTable.ContactInformations(0).BillingEmailAddresses Is Nothing Then
                ContactTable.ContactInformations(0).BillingEmailAddresses = String.Join(";", value)
                HasChanged = True
                NotifyPropertyChanged("BillingEmailAddresses")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns 1 when no ContactInformations row exists. The setter raises PropertyChanged on a
    ''' change.
    ''' </summary>
    Public Property IncludeInvoiceReportsSource As Integer
        Get
            If ContactTable.ContactInformations.Count = 0 Then Return 1
            Return CInt(nz(ContactTable.ContactInformations(0).IncludeInvoiceReportsSource, 1))
        End Get
        Set(value As Integer)
            If IncludeInvoiceReportsSource <> value Then
                ContactTable.ContactInformations(0).IncludeInvoiceReportsSource = value
                HasChanged = True
                NotifyPropertyChanged("IncludeInvoiceReportsSource")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike most getters above, this one and IncludeWipReportOnInvoice index row 0 without a
    ''' count check, so they expect the row to exist.
    ''' </summary>
    Public Property IncludeStatementOnInvoice As Boolean
        Get
            Return CBool(nz(ContactTable.ContactInformations(0).IncludeStatementOnInvoice, False))
        End Get
        Set(value As Boolean)
            If IncludeStatementOnInvoice <> value Then
                ContactTable.ContactInformations(0).IncludeStatementOnInvoice = value
                HasChanged = True
                NotifyPropertyChanged("IncludeStatementOnInvoice")
            End If
        End Set
    End Property

    Public Property IncludeWipReportOnInvoice As Boolean
        Get
            Return CBool(nz(ContactTable.ContactInformations(0).IncludeWipReportOnInvoice, False))
        End Get
        Set(value As Boolean)
            If IncludeWipReportOnInvoice <> value Then
                ContactTable.ContactInformations(0).IncludeWipReportOnInvoice = value
                HasChanged = True
                NotifyPropertyChanged("IncludeWipReportOnInvoice")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Built once on first use. Names must match changedFields entries exactly, because
    ''' List.Contains compares strings case-sensitively.
    ''' </summary>
    Private c_fields As List(Of String)
    Private ReadOnly Property CriticalFields As List(Of String)
        Get
            If c_fields Is Nothing Then
                c_fields = New List(Of String)
                With c_fields
                    .Add("CompanyName")
                    .Add("PrintAs")
                    .Add("AccountNumber")
                    .Add("Current")
                End With
            End If
            Return c_fields
        End Get
    End Property

    ''' <summary>
    ''' Lazily built list of names that make an edit a major change. It is checked only after no
    ''' critical field matched, if callers test IsCriticalChange first.
    ''' </summary>
    Private m_fields As List(Of String)
    Private ReadOnly Property MajorFields As List(Of String)
        Get
            If m_fields Is Nothing Then
                m_fields = New List(Of String)
                With m_fields
                    .Add("FirstName")
                    .Add("LastName")
                    .Add("MainPhone")
                    .Add("HomePhone")
                    .Add("WorkPhone")
                    .Add("MobilePhone")
                    .Add("FaxPhone")
                    .Add("AddressLine1")
                    .Add("AddressLine2")
                    .Add("AddressLine3")
                    .Add("City")
                    .Add("State")
                    .Add("ZipCode")
                    .Add("Country")
                    .Add("Title")
                    .Add("ContactTypeID")
                    .Add("EntityTypeID")
                    .Add("FYEnding")
                    .Add("DOB")
                    .Add("EmailAddress")
                End With
            End If
            Return m_fields
        End Get
    End Property

    Private _changedFields As List(Of String)
    ''' <summary>
    ''' Property names consulted by IsCriticalChange and IsMajorChange. Nothing until a caller
    ''' assigns a list.
    ''' </summary>
    Friend Property changedFields As List(Of String)
        Get
            Return _changedFields
        End Get
        Set(value As List(Of String))
            _changedFields = value
        End Set
    End Property

    ''' <summary>
    ''' Joins FullName and ListID with a tilde separator.
    ''' </summary>
    Public ReadOnly Property RefString As String Implements IQbRefItem.RefString
        Get
            Return FullName & "~" & ListID
        End Get
    End Property

    ''' <summary>
    ''' Raises PropertyChanged for the given property name. Callers pass the name as a literal
    ''' string.
    ''' </summary>
    Private Sub NotifyPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub

#Region "Public Functions"

    ''' <summary>
    ''' The setter writes and raises HasChanged without comparing against the current value.
    ''' </summary>
    Public Property TaxEntityID As Integer
        Get
            Return CInt(nz(ContactTable.TaxEntityID, 0))
        End Get

        Set(value As Integer)
            ContactTable.TaxEntityID = value
            HasChanged = True

        End Set
    End Property

    ''' <summary>
    ''' Pairs the contact's own column with the company-wide setting from MyCompany.Cache().
    ''' Assigning Nothing stores null on the contact.
    ''' </summary>
    Public Property APXSurchargeClient As Boolean?
        Get
            Return nz(ContactTable.APXSurchargeClient, MyCompany.Cache().MyCompany2.APXSurchargeClient)
        End Get
        Set(value As Boolean?)
            ContactTable.APXSurchargeClient = value
            HasChanged = True
        End Set
    End Property

    ''' <summary>
    ''' Same pairing as APXSurchargeClient, for the always-ask setting.
    ''' </summary>
    Public Property APXSurchargeAlwaysAsk As Boolean?
        Get
            Return nz(ContactTable.APXSurchargeAlwaysAsk, MyCompany.Cache().MyCompany2.APXSurchargeAlwaysAsk)
        End Get
        Set(value As Boolean?)
            ContactTable.APXSurchargeAlwaysAsk = value
            HasChanged = True
        End Set
    End Property

    ''' <summary>
    ''' The column holds an encrypted form. Reads decrypt it, and the setter compares against the
    ''' decrypted value, so re-assigning the same text does not rewrite the column. An empty or
    ''' Nothing value stores null instead of encrypting.
    ''' </summary>
    Public Property ExchangeExternalID As String
        Get
            Return ContactTable.fldExchangeExternalID.Decrypt()
        End Get
        Set(value As String)
            If ExchangeExternalID <> value Then
                If String.IsNullOrEmpty(value) Then
                    ContactTable.fldExchangeExternalID = Nothing
                Else
                    ContactTable.fldExchangeExternalID = value.Encrypt()
                End If
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns every contact whose fldBillingContactID equals this ContactID. That includes this
    ''' contact itself if it is its own billing contact. The loop materialises the rows before the
    ''' Using block disposes the data context.
    ''' </summary>
    Public Function GetBillingGroup() As List(Of Contact)
        Dim result As New List(Of Contact)
        Using dx = New PelriNorDataContext(GetSQLConnectionString(120))
            Dim q = From x In dx.tblContacts Where x.fldBillingContactID = ContactID

            For Each c In q
                Dim ct As New Contact(c)
                result.Add(ct)
            Next
        End Using
        Return result
    End Function

    ''' <summary>
    ''' Only raises SaveRequested. Nothing is written unless a handler is attached.
    ''' </summary>
    Public Sub Save()
        RaiseEvent SaveRequested(Me)
    End Sub

    ''' <summary>
    ''' Returns Nothing when AltContacts is Nothing or when no entry has the given AltContactID.
    ''' </summary>
    Public Function GetAltContact(AltID As Integer) As AltContact
        Dim Result As AltContact = Nothing
        If AltContacts IsNot Nothing Then
            Result = AltContacts.FirstOrDefault(Function(f) f.AltContactID = AltID)
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Returns an empty list when APXPayerID is Nothing. Otherwise it enumerates an
    ''' APXPaymentInfoManager for that payer.
    ''' </summary>
    Public Function GetAPXPaymentMethods() As List(Of APXPaymentInfo)
        Dim Result = New List(Of APXPaymentInfo)
        If APXPayerID IsNot Nothing Then
            Result = New APXPaymentInfoManager(APXPayerID).ToList
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Keeps only the payment methods whose PortalID is still 0.
    ''' </summary>
    Public Function GetUnsyncedAPXPaymentMethods() As List(Of APXPaymentInfo)
        Dim all = GetAPXPaymentMethods()
        Return (From x In all Where x.PortalID = 0).ToList
    End Function

    ''' <summary>
    ''' Loads the payment method for this payer and method ID, sets its PortalID, and saves it
    ''' through the same manager. The first match is used without a Nothing check, so a matching
    ''' record must exist.
    ''' </summary>
    Public Function UpdateAPXPaymentMethodPortalID(PayerID As String, PaymentMethodID As String, PortalID As Integer)
        Dim pimgr = New APXPaymentInfoManager(PayerID, PaymentMethodID)
        Dim pminfo = pimgr.FirstOrDefault
        pminfo.PortalID = PortalID
        pimgr.Save(pminfo)
    End Function

    ''' <summary>
    ''' Looks up a dependant by FamilyInfoID within Dependants, if that list is loaded.
    ''' </summary>
    Public Function GetDependent(DepID As Integer) As ContactDependant
        Dim Result As ContactDependant
        If Dependants IsNot Nothing Then
            Result = Dependants.FirstOrDefault(Function(f) f.FamilyInfoID = DepID)
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Clears the cache so the next SensitiveData read reloads from ContactManager.
    ''' </summary>
    Public Sub RefreshSensitiveData()
        _sInfo = Nothing
    End Sub
#End Region

    ''' <summary>
    ''' Once ContactTable is loaded, contacts with the same ContactID hash alike. Otherwise the base
    ''' implementation is used.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer

        If ContactTable IsNot Nothing Then Return ContactID
        Return MyBase.GetHashCode()

    End Function
    ''' <summary>
    ''' Only raises RefreshRequested. The reload is done by the handler.
    ''' </summary>
    Public Sub Refresh()
        RaiseEvent RefreshRequested(Me)
    End Sub

    ''' <summary>
    ''' A contact with ID 42 formats as "ID:42 : " followed by FullName.
    ''' </summary>
    Public Overrides Function ToString() As String Implements IQbRefItem.ToString
        Return String.Format("ID:{0} : {1}", ContactID, FullName)
    End Function
    ''' <summary>
    ''' Overwrites fldCompanyName with the formatted file-as text. This happens only for a contact
    ''' with a nonzero ID and a non-empty AccountNumber.
    ''' </summary>
    Private Sub FormatFileAs(Optional sp As ContactDependant = Nothing)
        If ContactID <> 0 AndAlso AccountNumber <> "" Then
            ContactTable.fldCompanyName = GetFormattedFileAs(sp)
        End If

    End Sub

    ''' <summary>
    ''' Returns early when the company's DisablePrintAsOnLacerteSync setting is True, reading it
    ''' through a parameterised lookup. Otherwise it overwrites fldPrintAs for any contact with a
    ''' nonzero ID.
    ''' </summary>
    Private Sub FormatPrintAs(Optional sp As ContactDependant = Nothing)
        If nz(DLookup("DisablePrintAsOnLacerteSync", "tblMyCompanyInfo2", "fldCompanyID = @p0", New System.Data.SqlClient.SqlParameter("@p0", CompanyID)), False) = True Then Return
        If ContactID <> 0 Then
            ContactTable.fldPrintAs = GetFormattedPrintAs(sp)
        End If
    End Sub

End Class
