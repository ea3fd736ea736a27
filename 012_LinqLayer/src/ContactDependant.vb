' Wraps one tblFamilyInfo row as an editable dependant or family-member record for a contact. Each
' column is exposed through a property whose setter writes to the row only when the value differs,
' and then flags the record as changed. Some setters also set NeedsSync, and name or relationship
' edits that involve a spouse raise NameChanged. Identity-document numbers and dates are not kept
' in row columns; they live in an encrypted XML element that is loaded lazily from the
' SensitiveInfo column and written back with a parameterized UPDATE. Setting HasChanged stamps
' ModifiedBy and ModifiedDate, so every tracked edit also updates the row's audit fields.
Imports System.Data.SqlClient

Public Class ContactDependant
    Implements IDisposable

#Region "Constructors"

    ''' <summary>
    ''' Starts a fresh row. CreatedBy is assigned through its setter, so an employee ID that differs
    ''' from what the getter returns for the blank row sets HasChanged, which also stamps ModifiedBy
    ''' and ModifiedDate; the new instance therefore begins marked as changed. CreatedDate is set
    ''' afterwards and does not touch HasChanged.
    ''' </summary>
    Public Sub New()
        Me.FamilyInfoTable = New tblFamilyInfo
        Me.CreatedBy = OTMy.MyNamespace.EmployeeID
        Me.CreatedDate = Date.Now
    End Sub
    ''' <summary>
    ''' Wraps an existing row as given, without stamping anything. HasChanged and NeedsSync start
    ''' False, and the row's stored audit values are kept.
    ''' </summary>
    Public Sub New(ByVal famTable As tblFamilyInfo)
        Me.FamilyInfoTable = famTable
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Raised when an edit can affect how a spouse's name appears: a first or last name edit on a
    ''' record whose relationship is Spouse, or a RelationshipTypeID change into or out of Spouse.
    ''' The sender is this instance and e is always EventArgs.Empty.
    ''' </summary>
    Public Event NameChanged(ByVal sender As ContactDependant, ByVal e As EventArgs)

#Region "Properties"

    Public Property IsOTApiRequest As Boolean = False
    Public _otApiCreatedDate As Date = Utility.NullDate
    Public _otApiModifedDate As Date = Utility.NullDate

    Private _HasChanged As Boolean = False
    ''' <summary>
    ''' Setting this, to True or False, always stamps ModifiedBy with Utility.GetEmployeeID and
    ''' ModifiedDate with the current time. When the ID differs, ModifiedBy's setter assigns
    ''' HasChanged = True again, which re-enters this setter once more; on that pass the ID matches,
    ''' so the chain stops. As a result, assigning False still rewrites the audit fields, and it can
    ''' leave HasChanged True if the stored ModifiedBy was a different employee.
    ''' </summary>
    Public Property HasChanged As Boolean
        Get
            Return _HasChanged
        End Get
        Set(ByVal value As Boolean)
            _HasChanged = value
            ModifiedBy = Utility.GetEmployeeID
            ModifiedDate = Date.Now
        End Set
    End Property
    ''' <summary>
    ''' Set by the setters for first and last name, SSN, birth date, work phone, fax, pager, mobile,
    ''' email, AddressLine1, city, state, zip, salutation and home phone. Other fields only set
    ''' HasChanged. Nothing in this class sets it back to False.
    ''' </summary>
    Private _NeedsSync As Boolean = False
    Public Property NeedsSync As Boolean
        Get
            Return _NeedsSync
        End Get
        Set(ByVal value As Boolean)
            _NeedsSync = value
        End Set
    End Property
    Private _FamilyInfoTable As tblFamilyInfo
    ''' <summary>
    ''' Every column-backed property reads and writes through this row, so replacing it repoints
    ''' them all. The sensitive XML cached in _sInfo is not reset here and stays as loaded for the
    ''' earlier row.
    ''' </summary>
    Public Property FamilyInfoTable() As tblFamilyInfo
        Get
            Return _FamilyInfoTable
        End Get
        Set(ByVal value As tblFamilyInfo)
            _FamilyInfoTable = value
        End Set
    End Property

    ''' <summary>
    ''' The setter does not set HasChanged. SensitiveData loads its cache using the ID in effect at
    ''' first access, and saves using the ID in effect at assignment.
    ''' </summary>
    Public Property FamilyInfoID As Integer
        Get
            Return Utility.nz(FamilyInfoTable.fldFamilyInfoID, 0)
        End Get
        Set(ByVal value As Integer)
            FamilyInfoTable.fldFamilyInfoID = value
        End Set
    End Property

    Public Property ContactID As Integer
        Get
            Return Utility.nz(FamilyInfoTable.fldContactID, 0)
        End Get
        Set(ByVal value As Integer)
            ' Comparing against the current getter value keeps a re-assignment of the same value
            ' from marking the record changed. This compare-then-write pattern repeats in the
            ' setters below.
            If value <> ContactID Then
                FamilyInfoTable.fldContactID = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property RelationshipTypeID As Integer?
        Get
            Return Utility.nz(FamilyInfoTable.fldRelationshipTypeID, 0)
        End Get
        Set(ByVal value As Integer?)
            ' Nothing bypasses the comparison, because a lifted <> involving Nothing yields
            ' Nothing, which If treats as False. Clearing the relationship therefore always writes
            ' and marks the record changed, even when it is already clear.
            If value Is Nothing OrElse value <> RelationshipTypeID Then
                ' Captured before overwriting, so OldRelationshipTypeID reports the previous value
                ' and the spouse check below can see both sides of the change.
                _OldRelationshipTypeID = RelationshipTypeID
                FamilyInfoTable.fldRelationshipTypeID = value
                HasChanged = True
                ' Fires when the record moves into or out of Spouse. getSpouseRelationshipTypeID
                ' queries the database on every call, so this condition can cost two queries. When
                ' value is Nothing, the second comparison is Nothing and the outcome rests on the
                ' first comparison.
                If OldRelationshipTypeID = getSpouseRelationshipTypeID() OrElse
                    value = getSpouseRelationshipTypeID() Then
                    RaiseEvent NameChanged(Me, EventArgs.Empty)
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Declared As Object and starting at 0, so OldRelationshipTypeID reports 0 until the
    ''' relationship setter runs. After that it holds the boxed Integer? captured there, which can
    ''' be Nothing.
    ''' </summary>
    Private _OldRelationshipTypeID As Object = 0
    Public ReadOnly Property OldRelationshipTypeID As Integer?
        Get
            Return _OldRelationshipTypeID
        End Get
    End Property

    ''' <summary>
    ''' Builds the lookup criteria by concatenating the numeric ID into the string. The description
    ''' is fetched from the database on every read and is not cached.
    ''' </summary>
    Public ReadOnly Property RelationshipDesc As String
        Get
            Return Utility.nz(Utility.DLookup("fldFamilyRelationDesc", "valTblFamilyRelationships",
                                              "fldFamilyRelationID = " & RelationshipTypeID), "")
        End Get
    End Property

    Public Property FirstName As String
        Get
            Return Utility.nz(FamilyInfoTable.fldFirstName, "")
        End Get
        Set(ByVal value As String)
            ' A first-name edit always sets NeedsSync. NameChanged is raised only while the
            ' relationship is Spouse, which is checked after the write and costs one query;
            ' LastName below follows the same rule.
            If value <> FirstName Then
                FamilyInfoTable.fldFirstName = value
                Me.HasChanged = True
                Me.NeedsSync = True
                If RelationshipTypeID = getSpouseRelationshipTypeID() Then
                    RaiseEvent NameChanged(Me, EventArgs.Empty)
                End If
            End If
        End Set
    End Property
    Public Property LastName As String
        Get
            Return Utility.nz(FamilyInfoTable.fldLastName, "")
        End Get
        Set(ByVal value As String)
            If value <> LastName Then
                FamilyInfoTable.fldLastName = value
                Me.HasChanged = True
                Me.NeedsSync = True
                If RelationshipTypeID = getSpouseRelationshipTypeID() Then
                    RaiseEvent NameChanged(Me, EventArgs.Empty)
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Trims each part separately and always inserts the space, so a record with only a last name
    ''' gets a leading space: "" and "Smith" give " Smith".
    ''' </summary>
    Public ReadOnly Property FullName As String
        Get
            Return Trim(Utility.nz(Me.FirstName, "")) & " " & Trim(Utility.nz(Me.LastName, ""))
        End Get
    End Property
    ''' <summary>
    ''' Unlike FullName, trims the joined name, so a lone first or last name carries no stray space.
    ''' It then appends " - " and the company name for ContactID; for example, "Ann" and "" give
    ''' "Ann - " followed by the company name.
    ''' </summary>
    Public ReadOnly Property FullNameMainCompanyName As String
        Get
            Return Trim(Utility.nz(FirstName, "") & " " & Utility.nz(LastName, "")) & " - " & Utility.GetCompanyName(ContactID)
        End Get
    End Property
    Public ReadOnly Property MainCompanyName As String
        Get
            Return Utility.GetCompanyName(ContactID)
        End Get
    End Property
    ''' <summary>
    ''' Decrypts the stored digits and adds dashes only when exactly nine characters are present.
    ''' With Country "Canada", "123456789" becomes "123-456-789": the dash goes at 3, then at 7
    ''' because the first dash shifted the string. Any other country gives "123-45-6789". Other
    ''' lengths, including empty, are returned unformatted.
    ''' </summary>
    Public Property SSN As String
        Get
            Dim s As String = String.Empty
            If SensitiveData.Element("SSN") IsNot Nothing Then
                s = SensitiveData.Element("SSN").Value.Decrypt
            End If
            If s.Length = 9 Then
                Select Case Me.Country
                    Case "Canada"
                        s = s.Insert(3, "-")
                        s = s.Insert(7, "-")
                    Case Else
                        s = s.Insert(3, "-")
                        s = s.Insert(6, "-")
                End Select
            End If
            Return s
        End Get
        Set(ByVal value As String)
            ' Nothing is turned into an empty string so the dash loop and the comparison below can
            ' run.
            If value Is Nothing Then value = String.Empty
            ' Dashes are stripped from both the new value and the formatted current value. So
            ' "123-45-6789" against a stored "123456789" counts as unchanged, and digits are
            ' always saved without dashes.
            Do While value.Contains("-")
                value = value.Remove(value.IndexOf("-"), 1)
            Loop
            Dim OldSSN As String = SSN
            Do While OldSSN.Contains("-")
                OldSSN = OldSSN.Remove(OldSSN.IndexOf("-"), 1)
            Loop
            ' Writes only into the cached SensitiveData XML. The SensitiveInfo column is updated
            ' when SensitiveData is reassigned or SaveEncryptedData is called.
            If value <> OldSSN Then
                If SensitiveData.Element("SSN") Is Nothing Then
                    SensitiveData.Add(New XElement("SSN", value.Encrypt))
                Else
                    SensitiveData.Element("SSN").Value = value.Encrypt
                End If
                Me.HasChanged = True
                Me.NeedsSync = True
            End If
        End Set
    End Property

    Public Property WorkPhone As String
        Get
            Return Utility.nz(FamilyInfoTable.fldWorkPhone, "")
        End Get
        Set(ByVal value As String)
            ' The work phone sets NeedsSync, while WorkPhoneExt below only sets HasChanged.
            If value <> WorkPhone Then
                FamilyInfoTable.fldWorkPhone = value
                Me.HasChanged = True
                Me.NeedsSync = True
            End If
        End Set
    End Property
    Public Property WorkPhoneExt As String
        Get
            Return Utility.nz(FamilyInfoTable.fldWorkPhoneExt, "")
        End Get
        Set(ByVal value As String)
            If value <> WorkPhoneExt Then
                FamilyInfoTable.fldWorkPhoneExt = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property BirthDate As Date?
        Get
            Return Utility.nz(FamilyInfoTable.fldBirthDate, Utility.NullDate)
        End Get
        Set(ByVal value As Date?)
            ' Assigning Nothing is skipped whatever is stored, because the lifted <> comparison
            ' yields Nothing and If treats that as False. To clear the date, assign
            ' Utility.NullDate instead.
            If value <> BirthDate Then
                ' Utility.NullDate is written as Nothing, so the column stays empty rather than
                ' holding that date.
                FamilyInfoTable.fldBirthDate = If(value = Utility.NullDate, Nothing, value)
                Me.HasChanged = True
                Me.NeedsSync = True
            End If
        End Set
    End Property
    Public Property FaxNumber As String
        Get
            Return Utility.nz(FamilyInfoTable.fldFaxNumber, "")
        End Get
        Set(ByVal value As String)
            If value <> FaxNumber Then
                FamilyInfoTable.fldFaxNumber = value
                Me.HasChanged = True
                Me.NeedsSync = True
            End If
        End Set
    End Property
    Public Property PagerNumber As String
        Get
            Return Utility.nz(FamilyInfoTable.fldPagerNumber, "")
        End Get
        Set(ByVal value As String)
            If value <> PagerNumber Then
                FamilyInfoTable.fldPagerNumber = value
                Me.HasChanged = True
                Me.NeedsSync = True
            End If
        End Set
    End Property
    Public Property MobileNumber As String
        Get
            Return Utility.nz(FamilyInfoTable.fldMobileNumber, "")
        End Get
        Set(ByVal value As String)
            If value <> MobileNumber Then
                FamilyInfoTable.fldMobileNumber = value
                Me.HasChanged = True
                Me.NeedsSync = True
            End If
        End Set
    End Property
    Public Property Email As String
        Get
            Return Utility.nz(FamilyInfoTable.fldEmail, "")
        End Get
        Set(ByVal value As String)
            If value <> Email Then
                FamilyInfoTable.fldEmail = value
                Me.HasChanged = True
                Me.NeedsSync = True
            End If
        End Set
    End Property
    Public Property Notes As String
        Get
            Return Utility.nz(FamilyInfoTable.fldNotes, "")
        End Get
        Set(ByVal value As String)
            If value <> Notes Then
                FamilyInfoTable.fldNotes = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property ProfessionID As Integer?
        Get
            Return Utility.nz(FamilyInfoTable.fldProfessionID, 0)
        End Get
        Set(ByVal value As Integer?)
            ' As with BirthDate, assigning Nothing is skipped because the lifted comparison is
            ' Nothing. The same holds for the other nullable setters below, such as State,
            ' SortOrder and NumberSortOrder.
            If value <> ProfessionID Then
                FamilyInfoTable.fldProfessionID = value
                Me.HasChanged = True
            End If
        End Set
    End Property


    Public Property AddressLine1 As String
        Get
            Return Utility.nz(FamilyInfoTable.fldFamilyAddressLine1, "")
        End Get
        Set(ByVal value As String)
            If value <> AddressLine1 Then
                FamilyInfoTable.fldFamilyAddressLine1 = value
                Me.HasChanged = True
                Me.NeedsSync = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Unlike AddressLine1, edits here and to AddressLine3 set HasChanged only, never NeedsSync.
    ''' </summary>
    Public Property AddressLine2 As String
        Get
            Return Utility.nz(FamilyInfoTable.fldFamilyAddressLine2, "")
        End Get
        Set(ByVal value As String)
            If value <> AddressLine2 Then
                FamilyInfoTable.fldFamilyAddressLine2 = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property City As String
        Get
            Return Utility.nz(FamilyInfoTable.fldFamilyCity, "")
        End Get
        Set(ByVal value As String)
            If value <> City Then
                FamilyInfoTable.fldFamilyCity = value
                Me.HasChanged = True
                Me.NeedsSync = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Computed from the numeric State ID on every read through Utility.GetStateName; nothing is
    ''' stored for it.
    ''' </summary>
    Public ReadOnly Property StateAbbr As String
        Get
            Return Utility.GetStateName(State)
        End Get
    End Property
    Public Property State As Integer?
        Get
            Return Utility.nz(FamilyInfoTable.fldFamilyState, 0)
        End Get
        Set(ByVal value As Integer?)
            If value <> State Then
                FamilyInfoTable.fldFamilyState = value
                Me.HasChanged = True
                Me.NeedsSync = True
            End If
        End Set
    End Property
    Public Property ZipCode As String
        Get
            Return Utility.nz(FamilyInfoTable.fldFamilyZipCode, "")
        End Get
        Set(ByVal value As String)
            If value <> ZipCode Then
                FamilyInfoTable.fldFamilyZipCode = value
                Me.HasChanged = True
                Me.NeedsSync = True
            End If
        End Set
    End Property
    Public Property Salutation As String
        Get
            Return Utility.nz(FamilyInfoTable.fldFamilySalutation, "")
        End Get
        Set(ByVal value As String)
            If value <> Salutation Then
                FamilyInfoTable.fldFamilySalutation = value
                Me.HasChanged = True
                Me.NeedsSync = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' The five custom text fields share the compare-then-write pattern and only set HasChanged.
    ''' </summary>
    Public Property Custom1 As String
        Get
            Return Utility.nz(FamilyInfoTable.fldCustom1, "")
        End Get
        Set(ByVal value As String)
            If value <> Custom1 Then
                FamilyInfoTable.fldCustom1 = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property Custom2 As String
        Get
            Return Utility.nz(FamilyInfoTable.fldCustom2, "")
        End Get
        Set(ByVal value As String)
            If value <> Custom2 Then
                FamilyInfoTable.fldCustom2 = value
                Me.HasChanged = True
            End If
        End Set
    End Property

    Public Property Custom3 As String
        Get
            Return Utility.nz(FamilyInfoTable.fldCustom3, "")
        End Get
        Set(ByVal value As String)
            If value <> Custom3 Then
                FamilyInfoTable.fldCustom3 = value
                Me.HasChanged = True
            End If
        End Set
    End Property

    Public Property Custom4 As String
        Get
            Return Utility.nz(FamilyInfoTable.fldCustom4, "")
        End Get
        Set(ByVal value As String)
            If value <> Custom4 Then
                FamilyInfoTable.fldCustom4 = value
                Me.HasChanged = True
            End If
        End Set
    End Property

    Public Property Custom5 As String
        Get
            Return Utility.nz(FamilyInfoTable.fldCustom5, "")
        End Get
        Set(ByVal value As String)
            If value <> Custom5 Then
                FamilyInfoTable.fldCustom5 = value
                Me.HasChanged = True
            End If
        End Set
    End Property

    Public Property HomePhone As String
        Get
            Return Utility.nz(FamilyInfoTable.fldHomePhone, "")
        End Get
        Set(ByVal value As String)
            If value <> HomePhone Then
                FamilyInfoTable.fldHomePhone = value
                Me.HasChanged = True
                Me.NeedsSync = True
            End If
        End Set
    End Property

    Public Property AddressLine3 As String
        Get
            Return Utility.nz(FamilyInfoTable.fldAddressLine3, "")
        End Get
        Set(ByVal value As String)
            If value <> AddressLine3 Then
                FamilyInfoTable.fldAddressLine3 = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' A column separate from RelationshipTypeID. Changing it raises no NameChanged and leaves
    ''' OldRelationshipTypeID alone.
    ''' </summary>
    Public Property RelationshipID As Integer
        Get
            Return Utility.nz(FamilyInfoTable.fldRelationshipID, 0)
        End Get
        Set(ByVal value As Integer)
            If value <> RelationshipID Then
                FamilyInfoTable.fldRelationshipID = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Also drives SSN formatting: only the exact text "Canada" selects the 3-3-3 dash layout.
    ''' Changing Country sets HasChanged but not NeedsSync, even though it changes how SSN reads.
    ''' </summary>
    Public Property Country As String
        Get
            Return Utility.nz(FamilyInfoTable.fldCountry, "")
        End Get
        Set(ByVal value As String)
            If value <> Country Then
                FamilyInfoTable.fldCountry = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property MiddleInitial As String
        Get
            Return Utility.nz(FamilyInfoTable.fldMiddleInitial, "")
        End Get
        Set(ByVal value As String)
            If value <> MiddleInitial Then
                FamilyInfoTable.fldMiddleInitial = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property Employer As String
        Get
            Return Utility.nz(FamilyInfoTable.fldEmployer, "")
        End Get
        Set(ByVal value As String)
            If value <> Employer Then
                FamilyInfoTable.fldEmployer = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property WorkAddress As String
        Get
            Return Utility.nz(FamilyInfoTable.fldWorkAddress, "")
        End Get
        Set(ByVal value As String)
            If value <> WorkAddress Then
                FamilyInfoTable.fldWorkAddress = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property WorkSuite As String
        Get
            Return Utility.nz(FamilyInfoTable.fldWorkSuite, "")
        End Get
        Set(ByVal value As String)
            If value <> WorkSuite Then
                FamilyInfoTable.fldWorkSuite = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property WorkCity As String
        Get
            Return Utility.nz(FamilyInfoTable.fldWorkCity, "")
        End Get
        Set(ByVal value As String)
            If value <> WorkCity Then
                FamilyInfoTable.fldWorkCity = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property WorkState As Integer
        Get
            Return Utility.nz(FamilyInfoTable.fldWorkStateID, 0)
        End Get
        Set(ByVal value As Integer)
            If value <> WorkState Then
                FamilyInfoTable.fldWorkStateID = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property WorkZip As Integer
        Get
            Return Utility.nz(FamilyInfoTable.fldWorkZip, 0)
        End Get
        Set(ByVal value As Integer)
            If value <> WorkZip Then
                FamilyInfoTable.fldWorkZip = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property Occupation As String
        Get
            Return Utility.nz(FamilyInfoTable.fldOccupation, "")
        End Get
        Set(ByVal value As String)
            If value <> Occupation Then
                FamilyInfoTable.fldOccupation = value
                Me.HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' A missing element reads as empty. The first change adds the element to the cached XML, and
    ''' later changes overwrite its text. Like the other document fields, it sets HasChanged but not
    ''' NeedsSync.
    ''' </summary>
    Public Property DriversLicense As String
        Get
            Dim s As String = String.Empty
            If SensitiveData.Element("DriverLicense") IsNot Nothing Then
                s = SensitiveData.Element("DriverLicense").Value.Decrypt
            End If
            Return s
        End Get
        Set(ByVal value As String)
            If value <> DriversLicense Then
                If SensitiveData.Element("DriverLicense") Is Nothing Then
                    SensitiveData.Add(New XElement("DriverLicense", value.Encrypt))
                Else
                    SensitiveData.Element("DriverLicense").Value = value.Encrypt
                End If
                Me.HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Dates are kept as encrypted text. The getter treats a missing element, or one that decrypts
    ''' to empty, as Nothing; otherwise it runs Date.Parse on the decrypted text, which throws if
    ''' that text is not a date the current culture accepts.
    ''' </summary>
    Public Property DriversLicenseExpiration As Date?
        Get
            Dim s As String = "DriverLicenseExpDate"
            Dim d As Date? = Nothing
            If SensitiveData.Element(s) IsNot Nothing AndAlso SensitiveData.Element(s).Value.Decrypt.Equals("") = False Then
                d = Date.Parse(SensitiveData.Element(s).Value.Decrypt)
            End If
            Return d
        End Get
        Set(ByVal value As Date?)
            ' The OrElse branch forces a write whenever no date is stored yet, even when value is
            ' Nothing. A Nothing Date? gives an empty string from ToString, and the getter reads
            ' that back as Nothing. When a date is stored, assigning Nothing makes the comparison
            ' Nothing, so clearing an existing date is skipped.
            If value <> DriversLicenseExpiration OrElse DriversLicenseExpiration Is Nothing Then
                If SensitiveData.Element("DriverLicenseExpDate") Is Nothing Then
                    ' value.ToString formats with the current culture, and the getter parses with
                    ' Date.Parse under whatever culture is current at read time.
                    SensitiveData.Add(New XElement("DriverLicenseExpDate", value.ToString.Encrypt))
                Else
                    SensitiveData.Element("DriverLicenseExpDate").Value = value.ToString.Encrypt
                End If
                Me.HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Follows the same storage and comparison rules as DriversLicenseExpiration, under the
    ''' DriverLicenseIssueDate element.
    ''' </summary>
    Public Property DriversLicenseIssueDate As Date?
        Get
            Dim s As String = "DriverLicenseIssueDate"
            Dim d As Date? = Nothing
            If SensitiveData.Element(s) IsNot Nothing AndAlso SensitiveData.Element(s).Value.Decrypt.Equals("") = False Then
                d = Date.Parse(SensitiveData.Element(s).Value.Decrypt)
            End If
            Return d
        End Get
        Set(ByVal value As Date?)
            If value <> DriversLicenseIssueDate OrElse DriversLicenseIssueDate Is Nothing Then
                If SensitiveData.Element("DriverLicenseIssueDate") Is Nothing Then
                    SensitiveData.Add(New XElement("DriverLicenseIssueDate", value.ToString.Encrypt))
                Else
                    SensitiveData.Element("DriverLicenseIssueDate").Value = value.ToString.Encrypt
                End If
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property DriversLicenseIssuingEntity As String
        Get
            Dim s As String = String.Empty
            If SensitiveData.Element("DriverLicenseIssuingEntity") IsNot Nothing Then
                s = SensitiveData.Element("DriverLicenseIssuingEntity").Value.Decrypt
            End If
            Return s
        End Get
        Set(ByVal value As String)
            If value <> DriversLicenseIssuingEntity Then
                If SensitiveData.Element("DriverLicenseIssuingEntity") Is Nothing Then
                    SensitiveData.Add(New XElement("DriverLicenseIssuingEntity", value.Encrypt))
                Else
                    SensitiveData.Element("DriverLicenseIssuingEntity").Value = value.Encrypt
                End If
                Me.HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Follows the same pattern as DriversLicense, using the Passport element of SensitiveData.
    ''' </summary>
    Public Property Passport As String
        Get
            Dim s As String = String.Empty
            If SensitiveData.Element("Passport") IsNot Nothing Then
                s = SensitiveData.Element("Passport").Value.Decrypt
            End If
            Return s
        End Get
        Set(ByVal value As String)
            If value <> Passport Then
                If SensitiveData.Element("Passport") Is Nothing Then
                    SensitiveData.Add(New XElement("Passport", value.Encrypt))
                Else
                    SensitiveData.Element("Passport").Value = value.Encrypt
                End If
                Me.HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Follows the same encrypted-date rules as DriversLicenseExpiration, under PassportExpDate;
    ''' PassportIssueDate below works the same way.
    ''' </summary>
    Public Property PassportExpiration As Date?
        Get
            Dim s As String = "PassportExpDate"
            Dim d As Date? = Nothing
            If SensitiveData.Element(s) IsNot Nothing AndAlso SensitiveData.Element(s).Value.Decrypt.Equals("") = False Then
                d = Date.Parse(SensitiveData.Element(s).Value.Decrypt)
            End If
            Return d
        End Get
        Set(ByVal value As Date?)
            If value <> PassportExpiration OrElse PassportExpiration Is Nothing Then
                If SensitiveData.Element("PassportExpDate") Is Nothing Then
                    SensitiveData.Add(New XElement("PassportExpDate", value.ToString.Encrypt))
                Else
                    SensitiveData.Element("PassportExpDate").Value = value.ToString.Encrypt
                End If
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property PassportIssueDate As Date?
        Get
            Dim s As String = "PassportIssueDate"
            Dim d As Date? = Nothing
            If SensitiveData.Element(s) IsNot Nothing AndAlso SensitiveData.Element(s).Value.Decrypt.Equals("") = False Then
                d = Date.Parse(SensitiveData.Element(s).Value.Decrypt)
            End If
            Return d
        End Get
        Set(ByVal value As Date?)
            If value <> PassportIssueDate OrElse PassportIssueDate Is Nothing Then
                If SensitiveData.Element("PassportIssueDate") Is Nothing Then
                    SensitiveData.Add(New XElement("PassportIssueDate", value.ToString.Encrypt))
                Else
                    SensitiveData.Element("PassportIssueDate").Value = value.ToString.Encrypt
                End If
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property PassportIssuingEntity As String
        Get
            Dim s As String = String.Empty
            If SensitiveData.Element("PassportIssuingEntity") IsNot Nothing Then
                s = SensitiveData.Element("PassportIssuingEntity").Value.Decrypt
            End If
            Return s
        End Get
        Set(ByVal value As String)
            If value <> PassportIssuingEntity Then
                If SensitiveData.Element("PassportIssuingEntity") Is Nothing Then
                    SensitiveData.Add(New XElement("PassportIssuingEntity", value.Encrypt))
                Else
                    SensitiveData.Element("PassportIssuingEntity").Value = value.Encrypt
                End If
                Me.HasChanged = True
            End If
        End Set
    End Property


    ''' <summary>
    ''' Follows the same pattern as DriversLicense, under the GreenCard element; its date and
    ''' issuing-entity siblings mirror the passport ones.
    ''' </summary>
    Public Property GreenCard As String
        Get
            Dim s As String = String.Empty
            If SensitiveData.Element("GreenCard") IsNot Nothing Then
                s = SensitiveData.Element("GreenCard").Value.Decrypt
            End If
            Return s
        End Get
        Set(ByVal value As String)
            If value <> GreenCard Then
                If SensitiveData.Element("GreenCard") Is Nothing Then
                    SensitiveData.Add(New XElement("GreenCard", value.Encrypt))
                Else
                    SensitiveData.Element("GreenCard").Value = value.Encrypt
                End If
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property GreenCardExpiration As Date?
        Get
            Dim s As String = "GreenCardExpDate"
            Dim d As Date? = Nothing
            If SensitiveData.Element(s) IsNot Nothing AndAlso SensitiveData.Element(s).Value.Decrypt.Equals("") = False Then
                d = Date.Parse(SensitiveData.Element(s).Value.Decrypt)
            End If
            Return d
        End Get
        Set(ByVal value As Date?)
            If value <> GreenCardExpiration OrElse GreenCardExpiration Is Nothing Then
                If SensitiveData.Element("GreenCardExpDate") Is Nothing Then
                    SensitiveData.Add(New XElement("GreenCardExpDate", value.ToString.Encrypt))
                Else
                    SensitiveData.Element("GreenCardExpDate").Value = value.ToString.Encrypt
                End If
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property GreenCardIssueDate As Date?
        Get
            Dim s As String = "GreenCardIssueDate"
            Dim d As Date? = Nothing
            If SensitiveData.Element(s) IsNot Nothing AndAlso SensitiveData.Element(s).Value.Decrypt.Equals("") = False Then
                d = Date.Parse(SensitiveData.Element(s).Value.Decrypt)
            End If
            Return d
        End Get
        Set(ByVal value As Date?)
            If value <> GreenCardIssueDate OrElse GreenCardIssueDate Is Nothing Then
                If SensitiveData.Element("GreenCardIssueDate") Is Nothing Then
                    SensitiveData.Add(New XElement("GreenCardIssueDate", value.ToString.Encrypt))
                Else
                    SensitiveData.Element("GreenCardIssueDate").Value = value.ToString.Encrypt
                End If
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property GreenCardIssuingEntity As String
        Get
            Dim s As String = String.Empty
            If SensitiveData.Element("GreenCardIssuingEntity") IsNot Nothing Then
                s = SensitiveData.Element("GreenCardIssuingEntity").Value.Decrypt
            End If
            Return s
        End Get
        Set(ByVal value As String)
            If value <> GreenCardIssuingEntity Then
                If SensitiveData.Element("GreenCardIssuingEntity") Is Nothing Then
                    SensitiveData.Add(New XElement("GreenCardIssuingEntity", value.Encrypt))
                Else
                    SensitiveData.Element("GreenCardIssuingEntity").Value = value.Encrypt
                End If
                Me.HasChanged = True
            End If
        End Set
    End Property

    Public Property Gender As Integer
        Get
            Return Utility.nz(FamilyInfoTable.fldGender, 0)
        End Get
        Set(ByVal value As Integer)
            If value <> Gender Then
                FamilyInfoTable.fldGender = value
                Me.HasChanged = True
            End If
        End Set
    End Property

    Public Property Audit As String
        Get
            Return Utility.nz(FamilyInfoTable.fldAudit, "")
        End Get
        Set(ByVal value As String)
            If value <> Audit Then
                FamilyInfoTable.fldAudit = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Unlike CreatedBy, this setter does not set HasChanged, so changing only the creation date
    ''' leaves the record unmarked.
    ''' </summary>
    Public Property CreatedDate As Date
        Get
            Return Utility.nz(FamilyInfoTable.CreatedDate, Utility.NullDate)
        End Get
        Set(ByVal value As Date)
            If CreatedDate <> value Then
                FamilyInfoTable.CreatedDate = value
            End If
        End Set
    End Property

    Public Property CreatedBy As Integer
        Get
            Return Utility.nz(FamilyInfoTable.CreatedBy, 0)
        End Get
        Set(ByVal value As Integer)
            If CreatedBy <> value Then
                FamilyInfoTable.CreatedBy = value
                Me.HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Does not set HasChanged, which lets the HasChanged setter assign it without re-entering
    ''' itself.
    ''' </summary>
    Public Property ModifiedDate As Date
        Get
            Return Utility.nz(FamilyInfoTable.fldModifiedDate, Utility.NullDate)
        End Get
        Set(ByVal value As Date)
            If ModifiedDate <> value Then
                FamilyInfoTable.fldModifiedDate = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sets HasChanged when the ID differs; the HasChanged setter comment explains how the
    ''' resulting re-entry stops after one extra pass.
    ''' </summary>
    Public Property ModifiedBy As Integer
        Get
            Return Utility.nz(FamilyInfoTable.fldModifiedBy, 0)
        End Get
        Set(ByVal value As Integer)
            If ModifiedBy <> value Then
                FamilyInfoTable.fldModifiedBy = value
                Me.HasChanged = True
            End If
        End Set
    End Property


    ''' <summary>
    ''' Starts with the label, adds the short date plus four spaces when CreatedDate is not
    ''' Utility.NullDate, then adds staff initials when CreatedBy is positive. With neither set, the
    ''' result is just "Created   ".
    ''' </summary>
    Public ReadOnly Property CreatedByString As String
        Get
            Dim str As String = "Created   "
            If CreatedDate <> Utility.NullDate Then
                str &= CreatedDate.ToShortDateString & "    "
            End If
            If CreatedBy > 0 Then
                str &= Utility.GetStaffInitials(CreatedBy)
            End If
            Return str
        End Get
    End Property

    ''' <summary>
    ''' Uses the same layout as CreatedByString, built from ModifiedDate and ModifiedBy.
    ''' </summary>
    Public ReadOnly Property ModifiedByString As String
        Get
            Dim str As String = "Modified   "
            If ModifiedDate <> Utility.NullDate Then
                str &= ModifiedDate.ToShortDateString & "    "
            End If
            If ModifiedBy > 0 Then
                str &= Utility.GetStaffInitials(ModifiedBy)
            End If
            Return str
        End Get
    End Property

    Public Property BirthDateString As String
        Get
            ' Reads the column directly, returning empty for a null birth date and the short date
            ' text otherwise.
            If FamilyInfoTable.fldBirthDate.HasValue = False Then
                Return ""
            Else
                Return FamilyInfoTable.fldBirthDate.Value.ToShortDateString
            End If
        End Get
        Set(ByVal value As String)
            ' A parse failure is swallowed and leaves the stored date as it was. An empty string
            ' either matches an empty current value or fails to parse, so this property cannot
            ' clear the date. Unlike BirthDate, it does not set NeedsSync.
            Try
                If value <> BirthDateString Then
                    FamilyInfoTable.fldBirthDate = Date.Parse(value)
                    Me.HasChanged = True
                End If
            Catch ex As Exception  'value was unable to be parsed into a date.
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Goes through the _FamilyInfoTable field directly rather than the FamilyInfoTable property;
    ''' both reach the same row.
    ''' </summary>
    Public Property IncludeInFormLetters As Boolean
        Get
            Return Utility.nz(_FamilyInfoTable.AllowInFormLetters, True)
        End Get
        Set(ByVal value As Boolean)
            If value <> IncludeInFormLetters Then
                _FamilyInfoTable.AllowInFormLetters = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property SortOrder As Double?
        Get
            Return Utility.nz(_FamilyInfoTable.SortOrder, 0.0)
        End Get
        Set(ByVal value As Double?)
            If value <> SortOrder Then
                _FamilyInfoTable.SortOrder = value
                Me.HasChanged = True
            End If
        End Set
    End Property

    Public Property DependentNumber As Integer
        Get
            Return Utility.nz(_FamilyInfoTable.DependentNumber, 0)
        End Get
        Set(ByVal value As Integer)
            If value <> DependentNumber Then
                _FamilyInfoTable.DependentNumber = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property NumberSortOrder As Double?
        Get
            Return Utility.nz(_FamilyInfoTable.NumberSortOrder, 0.0)
        End Get
        Set(ByVal value As Double?)
            If value <> NumberSortOrder Then
                _FamilyInfoTable.NumberSortOrder = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property UniqueID As Integer
        Get
            Return Utility.nz(_FamilyInfoTable.UniqueID, 0)
        End Get
        Set(ByVal value As Integer)
            If value <> UniqueID Then
                _FamilyInfoTable.UniqueID = value
                Me.HasChanged = True
            End If
        End Set
    End Property


    ''' <summary>
    ''' Caches the sensitive XML once loaded or assigned. Nothing means it has not been loaded yet,
    ''' which SensitiveDataAccessed reports.
    ''' </summary>
    Private _sInfo As XElement
    Public Property SensitiveData As XElement
        Get
            ' Loads on first read, keyed by the current FamilyInfoID. For a row with empty
            ' SensitiveInfo, GetEncryptedData also writes an empty root back, so a first read can
            ' issue an UPDATE.
            If _sInfo Is Nothing Then
                _sInfo = GetEncryptedData(Me.FamilyInfoID)
            End If
            Return _sInfo
        End Get
        Set(ByVal value As XElement)
            ' Assigning replaces the cache and saves at once, which pushes any per-element edits
            ' made through the document properties to the database.
            _sInfo = value
            SaveEncryptedData(Me.FamilyInfoID, value)
        End Set
    End Property

    ''' <summary>
    ''' Changing this flag sets HasChanged but not NeedsSync.
    ''' </summary>
    Public Property SyncToLacerte As Boolean
        Get
            Return Utility.nz(_FamilyInfoTable.SyncToLacerte, False)
        End Get
        Set(ByVal value As Boolean)
            If SyncToLacerte <> value Then
                _FamilyInfoTable.SyncToLacerte = value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lets code in the same assembly tell whether the sensitive XML was ever loaded or assigned,
    ''' without triggering the lazy load that reading SensitiveData would cause.
    ''' </summary>
    Friend ReadOnly Property SensitiveDataAccessed As Boolean
        Get
            Return _sInfo IsNot Nothing
        End Get
    End Property

    Public Property ExchangeExternalID As String
        Get
            Return FamilyInfoTable.fldExchangeExternalID.Decrypt
        End Get
        Set(ByVal value As String)
            ' Compares decrypted text, and equal values exit before HasChanged is touched. An
            ' empty or Nothing value clears the column to Nothing instead of storing an encrypted
            ' empty string.
            If Me.ExchangeExternalID = value Then Exit Property ' no need for update.
            If String.IsNullOrEmpty(value) Then
                FamilyInfoTable.fldExchangeExternalID = Nothing
            Else
                FamilyInfoTable.fldExchangeExternalID = value.Encrypt
            End If
            HasChanged = True
        End Set
    End Property

#End Region
#Region "Shared Methods"

    Friend Const spUpdateData = "DECLARE @xNew xml; DECLARE @contactid int; SET @contactid = {0}; SET @xNew = N'{1}'; UPDATE tblFamilyInfo SET SensitiveInfo = @xNew WHERE fldFamilyInfoID = @contactid"
    ''' <summary>
    ''' Writes the whole element's XML text to SensitiveInfo for the given row. The ID and the XML
    ''' are passed as SqlParameters, so neither is spliced into the SQL text.
    ''' </summary>
    Friend Shared Sub SaveEncryptedData(ByVal DependentID As Integer, ByVal data As XElement)
        ScalarConnection.RunSql("UPDATE tblFamilyInfo SET SensitiveInfo = @xNew WHERE fldFamilyInfoID = @contactid",
                                New SqlParameter("@contactid", DependentID),
                                New SqlParameter("@xNew", data.ToString))
    End Sub
    ''' <summary>
    ''' Reads SensitiveInfo by concatenating the ID into the lookup criteria. An empty result
    ''' creates a new empty SensitiveInfo root and saves it immediately, so later reads find it.
    ''' Otherwise the stored text is parsed, and XElement.Parse throws on malformed XML.
    ''' </summary>
    Friend Shared Function GetEncryptedData(ByVal DependentID As Integer) As XElement
        Dim s As String = Utility.nz(Utility.DLookup("SensitiveInfo", "tblFamilyInfo", "fldFamilyInfoID = " & DependentID), "")
        Dim x As New XElement("SensitiveInfo")
        If s = "" Then
            SaveEncryptedData(DependentID, x)
        Else
            x = XElement.Parse(s)
        End If
        Return x
    End Function

    ''' <summary>
    ''' Finds the ID by matching the description text 'Spouse', with a database round trip on every
    ''' call and no caching. Convert.ToInt32 turns the scalar result into an Integer.
    ''' </summary>
    Private Function getSpouseRelationshipTypeID() As Integer
        Return Convert.ToInt32(Utility.nz(Utility.RunScalar("SELECT fldFamilyRelationID FROM valTblFamilyRelationships WHERE fldFamilyRelationDesc = 'Spouse'"), 0))
    End Function

#End Region

#Region "IDisposable Support"

    Private disposedValue As Boolean = False
    ''' <summary>
    ''' Only drops the reference to the row; the row itself is not disposed, and the disposing flag
    ''' is not consulted. After this, any property that goes through FamilyInfoTable throws
    ''' NullReferenceException.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            _FamilyInfoTable = Nothing
        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' Runs the cleanup, then tells the garbage collector that no finalizer call is needed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#End Region

End Class
