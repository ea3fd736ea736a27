''' <summary>
''' Holds one contact's name, address, phone, email, birth date and state, along with ids, custom
''' fields and audit data. Setters for the tracked fields compare the new value with the stored one,
''' and only a real change sets both HasChanged and NeedsSync. Plain auto-properties such as
''' Address3, Country, Notes and the ids change no flag. ContactType and the two audit strings are
''' computed on each read from other properties, and the audit strings use NullDate and
''' GetStaffInitials. Dispose only records that it ran.
''' </summary>
Public Class MoreContacts
    Implements IDisposable

    ''' <summary>
    ''' Tracked string values start as empty strings, so the first real assignment differs from ""
    ''' and raises both flags.
    ''' </summary>
    Private Property _Address1 As String = ""
    Private Property _Address2 As String = ""
    Private Property _City As String = ""
    ''' <summary>
    ''' _DOB starts at the default Date, so setting DOB to that same default on a new object leaves
    ''' both flags False.
    ''' </summary>
    Private Property _DOB As Date
    Private Property _Email As String = ""
    Private Property _Fax As String = ""
    Private Property _FirstName As String = ""
    Private Property _LastName As String = ""
    Private Property _HomePhone As String = ""
    Private Property _MobilePhone As String = ""
    Private Property _Pager As String = ""
    Private Property _StateID As Integer? = 0
    Private Property _Title As String = ""
    Private Property _WorkPhone As String = ""
    Private Property _Zip As String = ""
    Private Property _Salutation As String = ""
    ''' <summary>
    ''' NeedsSync starts False, and no tracked setter clears it or HasChanged; only a caller can
    ''' reset either flag.
    ''' </summary>
    Private Property _NeedsSync As Boolean = False

    Public Property Address1 As String
        Get
            Return _Address1
        End Get
        Set(value As String)
            ' VB string <> treats Nothing and "" as equal. On a new object, assigning Nothing
            ' keeps the stored "" and sets no flag, while assigning "1 Main St" sets both flags.
            ' Assigning the current value again sets no flag.
            If _Address1 <> value Then
                _Address1 = value
                HasChanged = True
                NeedsSync = True
            End If
        End Set
    End Property

    Public Property Address2 As String
        Get
            Return _Address2
        End Get
        Set(value As String)
            If _Address2 <> value Then
                _Address2 = value
                HasChanged = True
                NeedsSync = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Address3 is an auto-property, so changing it leaves HasChanged and NeedsSync untouched. The
    ''' same holds for CompanyID, Country, Custom1–5, Notes, SSN, WorkExt and the other
    ''' auto-properties.
    ''' </summary>
    Public Property Address3 As String

    Public Property City As String
        Get
            Return _City
        End Get
        Set(value As String)
            If _City <> value Then
                _City = value
                HasChanged = True
                NeedsSync = True
            End If
        End Set
    End Property

    Public Property CompanyID As Integer
    Public Property ContactID As Integer

    Public ReadOnly Property ContactType As String
        Get
            Dim tmp As String = Nothing
            ' Only ids 1, 2 and 3 get a label, so ContactTypeID 2 gives "Alternate Contact", while
            ' 0 or 4 returns Nothing.
            Select Case ContactTypeID
                Case 1
                    tmp = "Main Contact"
                Case 2
                    tmp = "Alternate Contact"
                Case 3
                    tmp = "Dependent"
            End Select
            Return tmp
        End Get
    End Property

    Public Property ContactTypeID As Integer
    Public Property Country As String
    Public Property CreatedBy As Integer
    Public Property CreatedDate As Date
    Public Property Custom1 As String
    Public Property Custom2 As String
    Public Property Custom3 As String
    Public Property Custom4 As String
    Public Property Custom5 As String

    Public Property DOB As Date
        Get
            Return _DOB
        End Get
        Set(value As Date)
            ' Date <> compares the full value including time, so a DOB with the same day but a
            ' different time counts as a change.
            If _DOB <> value Then
                _DOB = value
                HasChanged = True
                NeedsSync = True
            End If
        End Set
    End Property

    Public Property Email As String
        Get
            Return _Email
        End Get
        Set(value As String)
            If _Email <> value Then
                _Email = value
                HasChanged = True
                NeedsSync = True
            End If
        End Set
    End Property

    Public Property Fax As String
        Get
            Return _Fax
        End Get
        Set(value As String)
            If _Fax <> value Then
                _Fax = value
                HasChanged = True
                NeedsSync = True
            End If
        End Set
    End Property

    Public Property FirstName As String
        Get
            Return _FirstName
        End Get
        Set(value As String)
            If _FirstName <> value Then
                _FirstName = value
                HasChanged = True
                NeedsSync = True
            End If
        End Set
    End Property

    Public Property FullName As String
    ''' <summary>
    ''' The tracked setters write HasChanged, but it has its own public setter, so callers can clear
    ''' it after saving without affecting NeedsSync.
    ''' </summary>
    Public Property HasChanged As Boolean

    Public Property HomePhone As String
        Get
            Return _HomePhone
        End Get
        Set(value As String)
            If _HomePhone <> value Then
                _HomePhone = value
                HasChanged = True
                NeedsSync = True
            End If
        End Set
    End Property

    Public Property ID As Integer
    Public Property IncludeInFormLetters As Boolean

    Public Property LastName As String
        Get
            Return _LastName
        End Get
        Set(value As String)
            If _LastName <> value Then
                _LastName = value
                HasChanged = True
                NeedsSync = True
            End If
        End Set
    End Property

    Public Property Location As String

    Public Property MobilePhone As String
        Get
            Return _MobilePhone
        End Get
        Set(value As String)
            If _MobilePhone <> value Then
                _MobilePhone = value
                HasChanged = True
                NeedsSync = True
            End If
        End Set
    End Property

    Public Property ModifiedBy As Integer
    Public Property ModifiedDate As Date
    Public Property Notes As String

    Public Property Pager As String
        Get
            Return _Pager
        End Get
        Set(value As String)
            If _Pager <> value Then
                _Pager = value
                HasChanged = True
                NeedsSync = True
            End If
        End Set
    End Property

    Public Property Profession As String
    Public Property ProfessionID As Integer?
    Public Property RelationshipTypeID As Integer?

    Public Property Salutation As String
        Get
            Return _Salutation
        End Get
        Set(value As String)
            If _Salutation <> value Then
                _Salutation = value
                HasChanged = True
                NeedsSync = True
            End If
        End Set
    End Property

    Public Property SortOrder As Double
    Public Property SSN As String

    ''' <summary>
    ''' The backing field starts at 0 and holds Nothing once a caller clears the state.
    ''' </summary>
    Public Property StateID As Integer?
        Get
            Return _StateID
        End Get
        Set(value As Integer?)
            ' Nullable.Equals treats two Nothing values as equal and Nothing against a value as
            ' different, so clearing the state is recorded.
            If Not Nullable.Equals(_StateID, value) Then
                ' On a new object, setting StateID to 0 matches the starting 0 and sets no flag,
                ' but setting it to Nothing differs from 0 and sets both flags.
                _StateID = value
                HasChanged = True
                NeedsSync = True
            End If
        End Set
    End Property

    Public Property Title As String
        Get
            Return _Title
        End Get
        Set(value As String)
            If _Title <> value Then
                _Title = value
                HasChanged = True
                NeedsSync = True
            End If
        End Set
    End Property

    Public Property WorkExt As String

    Public Property WorkPhone As String
        Get
            Return _WorkPhone
        End Get
        Set(value As String)
            If _WorkPhone <> value Then
                _WorkPhone = value
                HasChanged = True
                NeedsSync = True
            End If
        End Set
    End Property

    Public Property Zip As String
        Get
            Return _Zip
        End Get
        Set(value As String)
            If _Zip <> value Then
                _Zip = value
                HasChanged = True
                NeedsSync = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' This setter stores the value as given and never touches HasChanged. That lets a caller clear
    ''' NeedsSync on its own, while the tracked setters can only turn it True.
    ''' </summary>
    Public Property NeedsSync As Boolean
        Get
            Return _NeedsSync
        End Get
        Set(value As Boolean)
            _NeedsSync = value
        End Set
    End Property

    Public Property SyncToLacerte As Boolean

    Public ReadOnly Property CreatedByString As String
        Get
            Dim tmp As String = "Created   "
            ' The date is added only when CreatedDate differs from NullDate, in the current
            ' culture's short date format followed by four spaces. When CreatedDate is NullDate
            ' and CreatedBy is 0, the result is just "Created   ".
            If Me.CreatedDate <> NullDate Then tmp = tmp & Me.CreatedDate.ToShortDateString & "    "
            ' Initials are looked up only for positive staff ids, so 0 or a negative CreatedBy
            ' leaves the text ending after the date.
            If Me.CreatedBy > 0 Then tmp = tmp & GetStaffInitials(Me.CreatedBy)
            Return tmp
        End Get
    End Property
    Public ReadOnly Property ModifiedByString As String
        Get
            Dim tmp As String = "Modified   "
            ' This follows the same rules as CreatedByString, but uses ModifiedDate and ModifiedBy
            ' with a "Modified   " prefix.
            If Me.ModifiedDate <> NullDate Then tmp = tmp & Me.ModifiedDate.ToShortDateString & "    "
            If Me.ModifiedBy > 0 Then tmp = tmp & GetStaffInitials(Me.ModifiedBy)
            Return tmp
        End Get
    End Property

#Region " Domain "

    Private disposedValue As Boolean    ' To detect redundant calls

    ''' <summary>
    ''' This sets disposedValue whether disposing is True or False; no other state is released or
    ''' reset.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' This tells the runtime not to run a finalizer for this instance, so a finalizer in a
        ' derived type would not run after Dispose.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
