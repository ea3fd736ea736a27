''' <summary>
''' Wraps one tblRelationship row and exposes its ID columns as integer properties, each passed
''' through nz with a zero fallback and converted with CInt. Every setter writes straight to the
''' wrapped row and sets HasChanged. The read-only properties call DLookup against tblContacts,
''' keyed on Contact2, so each read issues a fresh lookup rather than a cached value. Nothing in the
''' class sets HasChanged back to False; only its setter can. Dispose releases nothing and only
''' records that it ran.
''' </summary>
Public Class BusinessRelationship
    Implements IDisposable
    Private _HasChanged = False
    Private _RelationshipsTable As tblRelationship


    Public Sub New()
        _RelationshipsTable = New tblRelationship
        HasChanged = True
    End Sub
    ''' <summary>
    ''' Wrapping an existing row leaves HasChanged at False, while the parameterless constructor
    ''' marks its new row as changed.
    ''' </summary>
    Public Sub New(tbl As tblRelationship)
        _RelationshipsTable = tbl
    End Sub
    Public Property RelationshipsTable() As tblRelationship
        Get
            Return _RelationshipsTable
        End Get
        Set(value As tblRelationship)
            _RelationshipsTable = value
        End Set
    End Property
    Public Property HasChanged() As Boolean
        Get
            Return _HasChanged
        End Get
        Set(value As Boolean)
            _HasChanged = value
        End Set
    End Property

    Public Property RelationshipID() As Integer
        Get
            Return CInt(nz(_RelationshipsTable.fldRelationshipID, 0))
        End Get

        Set(value As Integer)
            _RelationshipsTable.fldRelationshipID = value
            HasChanged = True
        End Set
    End Property

    Public Property Contact1() As Integer
        Get
            Return CInt(nz(_RelationshipsTable.fldContact1, 0))
        End Get
        Set(value As Integer)
            _RelationshipsTable.fldContact1 = value
            HasChanged = True
        End Set
    End Property
    Public Property Contact2() As Integer
        Get
            Return CInt(nz(_RelationshipsTable.fldContact2, 0))
        End Get
        Set(value As Integer)
            _RelationshipsTable.fldContact2 = value
            HasChanged = True
        End Set
    End Property
    Public Property RelationshipTypeID() As Integer
        Get
            Return CInt(nz(_RelationshipsTable.fldRelationshipTypeID, 0))
        End Get
        Set(value As Integer)
            _RelationshipsTable.fldRelationshipTypeID = value
            HasChanged = True
        End Set
    End Property
    Public ReadOnly Property RelationshipContactName As Object
        Get
            ' Each read builds the criteria from Contact2, so Contact2 = 42 gives "fldContactID =
            ' 42"; Contact1 is not used by any lookup.
            Return nz(DLookup("fldCompanyName", "tblContacts", "fldContactID = " & Contact2), "")
        End Get

    End Property

    Public ReadOnly Property MainPhone As Object
        Get
            Return nz(DLookup("fldMainPhone", "tblContacts", "fldContactID = " & Contact2), "")
        End Get

    End Property

    Public ReadOnly Property Name() As String
        Get
            ' Two lookups are joined by one space and trimmed, so a first name "Ann" with an empty
            ' last name yields "Ann".
            Return Trim(nz(DLookup("fldFirstName", "tblContacts", "fldContactID = " & Contact2), "") & " " & nz(DLookup("fldLastName", "tblContacts", "fldContactID = " & Contact2), ""))
        End Get
    End Property
    Public ReadOnly Property CompanyName() As String
        Get
            Return Trim(nz(DLookup("fldCompanyName", "tblContacts", "fldContactID = " & Contact2), ""))
        End Get
    End Property
    Public ReadOnly Property FYE() As String
        Get
            ' The fallback "12/31/2010" is parsed by CDate and formatted "M/dd" as "12/31"; a
            ' stored March 5 gives "3/05".
            Return CDate(nz(DLookup("fldFYEnding", "tblContacts", "fldContactID = " & Contact2), "12/31/2010")).ToString("M/dd")
        End Get
    End Property
    Public ReadOnly Property EntityTypeID() As Integer
        Get
            Return CInt(nz(DLookup("fldEntityTypeID", "tblContacts", "fldContactID = " & Contact2), 0))
        End Get
    End Property

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The disposed check wraps an empty block, so only the flag changes.
        If Not disposedValue Then
        End If
        disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
