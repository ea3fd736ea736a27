''' <summary>
''' Wraps one tblAltContacts row, an alternate contact person of a client. Plain fields map to
''' columns, with null read as 0, "" or Utility.NullDate. Setters write only when the value
''' differs and then set HasChanged, which also stamps ModifiedBy and ModifiedDate; address, name,
''' phone and e-mail changes also set NeedsSync.
''' </summary>
Public Class AltContact
    Implements IDisposable

#Region "Constructors"

    ''' <summary>
    ''' A new record is stamped with its creator and so starts flagged as changed.
    ''' </summary>
    Public Sub New()
        Me.AltContactTable = New tblAltContact
        Me.CreatedBy = OTMy.MyNamespace.EmployeeID
        Me.CreatedDate = Date.Now
    End Sub
    Public Sub New(ByVal altTable As tblAltContact)
        Me.AltContactTable = altTable
    End Sub

#End Region

#Region "Properties"

    Public Property IsOTApiRequest As Boolean = False
    Public _otApiCreatedDate As Date = Utility.NullDate
    Public _otApiModifedDate As Date = Utility.NullDate

    Private _HasChanged As Boolean = False
    ''' <summary>
    ''' Any assignment stamps ModifiedBy with the current employee and ModifiedDate with now.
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
    Public Property NeedsSync As Boolean = False

    Public Property AltContactTable As tblAltContact

    ''' <summary>
    ''' Assigning the id does not mark the record changed.
    ''' </summary>
    Public Property AltContactID As Integer
        Get
            Return Utility.nz(AltContactTable.fldAltContactID, 0)
        End Get
        Set(ByVal value As Integer)
            AltContactTable.fldAltContactID = value
        End Set
    End Property
    Public Property ContactID As Integer
        Get
            Return Utility.nz(AltContactTable.fldContactID, 0)
        End Get
        Set(ByVal value As Integer)
            If value <> ContactID Then
                AltContactTable.fldContactID = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property FirstName As String
        Get
            Return Utility.nz(AltContactTable.fldFirstName, "")
        End Get
        Set(ByVal value As String)
            If value <> FirstName Then
                AltContactTable.fldFirstName = value
                Me.HasChanged = True
                Me.NeedsSync = True
            End If
        End Set
    End Property
    Public Property LastName As String
        Get
            Return Utility.nz(AltContactTable.fldLastName, "")
        End Get
        Set(ByVal value As String)
            If value <> LastName Then
                AltContactTable.fldLastName = value
                Me.HasChanged = True
                Me.NeedsSync = True
            End If
        End Set
    End Property
    Public Property Salutation As String
        Get
            Return Utility.nz(AltContactTable.fldAltSalutation, "")
        End Get
        Set(ByVal value As String)
            If value <> Salutation Then
                AltContactTable.fldAltSalutation = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property Title As String
        Get
            Return Utility.nz(AltContactTable.fldTitle, "")
        End Get
        Set(ByVal value As String)
            If value <> Title Then
                AltContactTable.fldTitle = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property AddressLine1 As String
        Get
            Return Utility.nz(AltContactTable.fldAddressLine1, "")
        End Get
        Set(ByVal value As String)
            If value <> AddressLine1 Then
                AltContactTable.fldAddressLine1 = value
                Me.HasChanged = True
                Me.NeedsSync = True
            End If
        End Set
    End Property
    Public Property AddressLine2 As String
        Get
            Return Utility.nz(AltContactTable.fldAddressLine2, "")
        End Get
        Set(ByVal value As String)
            If value <> AddressLine2 Then
                AltContactTable.fldAddressLine2 = value
                Me.HasChanged = True
                Me.NeedsSync = True
            End If
        End Set
    End Property
    Public Property AddressLine3 As String
        Get
            Return Utility.nz(AltContactTable.fldAddressLine3, "")
        End Get
        Set(ByVal value As String)
            If value <> AddressLine3 Then
                AltContactTable.fldAddressLine3 = value
                Me.HasChanged = True
                Me.NeedsSync = True
            End If
        End Set
    End Property
    Public Property City As String
        Get
            Return Utility.nz(AltContactTable.fldCity, "")
        End Get
        Set(ByVal value As String)
            If value <> City Then
                AltContactTable.fldCity = value
                Me.HasChanged = True
                Me.NeedsSync = True
            End If
        End Set
    End Property
    Public Property Zip As String
        Get
            Return Utility.nz(AltContactTable.fldZip, "")
        End Get
        Set(ByVal value As String)
            If value <> Zip Then
                AltContactTable.fldZip = value
                Me.HasChanged = True
                Me.NeedsSync = True
            End If
        End Set
    End Property
    Public Property Country As String
        Get
            Return Utility.nz(AltContactTable.fldCountry, "")
        End Get
        Set(ByVal value As String)
            If value <> Country Then
                AltContactTable.fldCountry = value
                Me.HasChanged = True
                Me.NeedsSync = True
            End If
        End Set
    End Property
    Public Property EmailAddress As String
        Get
            Return Utility.nz(AltContactTable.fldEmailAddress, "")
        End Get
        Set(ByVal value As String)
            If value <> EmailAddress Then
                AltContactTable.fldEmailAddress = value
                Me.HasChanged = True
                Me.NeedsSync = True
            End If
        End Set
    End Property
    Public Property HomePhone As String
        Get
            Return Utility.nz(AltContactTable.fldHomePhone, "")
        End Get
        Set(ByVal value As String)
            If value <> HomePhone Then
                AltContactTable.fldHomePhone = value
                Me.HasChanged = True
                Me.NeedsSync = True
            End If
        End Set
    End Property
    Public Property WorkPhone As String
        Get
            Return Utility.nz(AltContactTable.fldWorkPhone, "")
        End Get
        Set(ByVal value As String)
            If value <> WorkPhone Then
                AltContactTable.fldWorkPhone = value
                Me.HasChanged = True
                Me.NeedsSync = True
            End If
        End Set
    End Property
    Public Property WorkExt As String
        Get
            Return Utility.nz(AltContactTable.fldWorkExt, "")
        End Get
        Set(ByVal value As String)
            If value <> WorkExt Then
                AltContactTable.fldWorkExt = value
                Me.HasChanged = True
                Me.NeedsSync = True
            End If
        End Set
    End Property
    Public Property Mobile As String
        Get
            Return Utility.nz(AltContactTable.fldMobile, "")
        End Get
        Set(ByVal value As String)
            If value <> Mobile Then
                AltContactTable.fldMobile = value
                Me.HasChanged = True
                Me.NeedsSync = True
            End If
        End Set
    End Property
    Public Property Fax As String
        Get
            Return Utility.nz(AltContactTable.fldFax, "")
        End Get
        Set(ByVal value As String)
            If value <> Fax Then
                AltContactTable.fldFax = value
                Me.HasChanged = True
                Me.NeedsSync = True
            End If
        End Set
    End Property
    Public Property Pager As String
        Get
            Return Utility.nz(AltContactTable.fldPager, "")
        End Get
        Set(ByVal value As String)
            If value <> Pager Then
                AltContactTable.fldPager = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property Location As String
        Get
            Return Utility.nz(AltContactTable.fldLocation, "")
        End Get
        Set(ByVal value As String)
            If value <> Location Then
                AltContactTable.fldLocation = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property Profession As String
        Get
            Return Utility.nz(AltContactTable.fldProfession, "")
        End Get
        Set(ByVal value As String)
            If value <> Profession Then
                AltContactTable.fldProfession = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property Notes As String
        Get
            Return Utility.nz(AltContactTable.fldNotes, "")
        End Get
        Set(ByVal value As String)
            If value <> Notes Then
                AltContactTable.fldNotes = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property Custom1 As String
        Get
            Return Utility.nz(AltContactTable.fldCustom1, "")
        End Get
        Set(ByVal value As String)
            If value <> Custom1 Then
                AltContactTable.fldCustom1 = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property Custom2 As String
        Get
            Return Utility.nz(AltContactTable.fldCustom2, "")
        End Get
        Set(ByVal value As String)
            If value <> Custom2 Then
                AltContactTable.fldCustom2 = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property Custom3 As String
        Get
            Return Utility.nz(AltContactTable.fldCustom3, "")
        End Get
        Set(ByVal value As String)
            If value <> Custom3 Then
                AltContactTable.fldCustom3 = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property Custom4 As String
        Get
            Return Utility.nz(AltContactTable.fldCustom4, "")
        End Get
        Set(ByVal value As String)
            If value <> Custom4 Then
                AltContactTable.fldCustom4 = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property Custom5 As String
        Get
            Return Utility.nz(AltContactTable.fldCustom5, "")
        End Get
        Set(ByVal value As String)
            If value <> Custom5 Then
                AltContactTable.fldCustom5 = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' "First Last", each part trimmed, with the space always kept.
    ''' </summary>
    Public ReadOnly Property FullName As String
        Get
            Return Trim(FirstName) & " " & Trim(LastName)
        End Get
    End Property
    Public ReadOnly Property MainCompanyName As String
        Get
            Return Utility.GetCompanyName(ContactID)
        End Get
    End Property
    Public Property StateID As Integer?
        Get
            Return Utility.nz(AltContactTable.fldStateID, 0)
        End Get
        Set(ByVal value As Integer?)
            ' Null reads as 0; assigning Nothing is ignored.
            If value <> StateID Then
                AltContactTable.fldStateID = value
                Me.HasChanged = True
                Me.NeedsSync = True
            End If
        End Set
    End Property
    Public ReadOnly Property StateAbbr As String
        Get
            Return Utility.GetStateName(StateID)
        End Get
    End Property
    Public Property ProfessionID As Integer?
        Get
            Return Utility.nz(AltContactTable.ProfessionID, 0)
        End Get
        Set(ByVal value As Integer?)
            If value <> ProfessionID Then
                AltContactTable.ProfessionID = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property DateOfBirth As Date
        Get
            Return Utility.nz(AltContactTable.fldAltContactDOB, Utility.NullDate)
        End Get
        Set(ByVal value As Date)
            If value <> DateOfBirth Then
                AltContactTable.fldAltContactDOB = value
                Me.HasChanged = True
                Me.NeedsSync = True
            End If
        End Set
    End Property
    Public Property IncludeInFormLetters As Boolean
        Get
            ' A null column reads as True, so alternates are included by default.
            Return Utility.nz(AltContactTable.AllowInFormLetters, True)
        End Get
        Set(ByVal value As Boolean)
            If value <> IncludeInFormLetters Then
                AltContactTable.AllowInFormLetters = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property SortOrder As Double?
        Get
            Return Utility.nz(AltContactTable.SortOrder, 0.0)
        End Get
        Set(ByVal value As Double?)
            If value <> SortOrder Then
                AltContactTable.SortOrder = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property SyncToLacerte As Boolean
        Get
            Return Utility.nz(AltContactTable.SyncToLacerte, False)
        End Get
        Set(ByVal value As Boolean)
            If value <> SyncToLacerte Then
                AltContactTable.SyncToLacerte = value
                Me.HasChanged = True
            End If
        End Set
    End Property

    Public Property CreatedDate As Date
        Get
            Return Utility.nz(AltContactTable.CreatedDate, Utility.NullDate)
        End Get
        Set(ByVal value As Date)
            If value <> CreatedDate Then
                AltContactTable.CreatedDate = value
            End If
        End Set
    End Property
    Public Property CreatedBy As Integer
        Get
            Return Utility.nz(AltContactTable.CreatedBy, 0)
        End Get
        Set(ByVal value As Integer)
            If value <> CreatedBy Then
                AltContactTable.CreatedBy = value
                Me.HasChanged = True
            End If
        End Set
    End Property
    Public Property ModifiedDate As Date
        Get
            Return Utility.nz(AltContactTable.fldModifiedDate, Utility.NullDate)
        End Get
        Set(ByVal value As Date)
            If value <> ModifiedDate Then
                AltContactTable.fldModifiedDate = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Setting a different id sets HasChanged, which writes ModifiedBy again with the same id, so
    ''' the recursion stops there.
    ''' </summary>
    Public Property ModifiedBy As Integer
        Get
            Return Utility.nz(AltContactTable.fldModifiedBy, 0)
        End Get
        Set(ByVal value As Integer)
            If value <> ModifiedBy Then
                AltContactTable.fldModifiedBy = value
                Me.HasChanged = True
            End If
        End Set
    End Property

#End Region

#Region "IDisposable Support"

    Private disposedValue As Boolean = False
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            AltContactTable = Nothing
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
