''' <summary>
''' Loads one relationship row by ID and presents it from the side of the contact passed in. The
''' constructor opens a data context with GetSQLConnectionString(120), queries tblRelationships, and
''' fills Contact1 with the given contact. Contact2 is set to the other party through
''' GetContactByID, which opens its own short-lived context. RelationshipType is built from the
''' row's type ID, and Contact2Name and RelationshipTypeDesc read through those loaded objects.
''' </summary>
Public Class ContactRelationship
    Private _Contact1 As Contact
    Private _Contact2 As Contact
    Private _RelationType As RelationshipType
    Public Sub New(ByVal RelationID As Integer, ByVal MainContact As Contact)
        Using db As New PelriNorDataContext(GetSQLConnectionString(120))
            Dim Query = From x In db.tblRelationships Where x.fldRelationshipID = RelationID
            ' If no row has this ID, the loop never runs, so Contact1, Contact2 and the
            ' relationship type all stay Nothing.
            For Each tbl In Query
                Contact1 = MainContact
                ' Example: the row holds fldContact1 = 5 and fldContact2 = 9. For main contact 9
                ' the test fails, so Contact2 is loaded from 5. A main contact on neither side
                ' also falls to the Else branch.
                If tbl.fldContact1 = MainContact.ContactID Then
                    Contact2 = GetContactByID(tbl.fldContact2)
                Else
                    Contact2 = GetContactByID(tbl.fldContact1)
                End If
                _RelationType = New RelationshipType(tbl.fldRelationshipTypeID)
            Next
        End Using
    End Sub
    Public Property Contact1 As Contact
        Get
            Return _Contact1
        End Get
        Set(value As Contact)
            _Contact1 = value
        End Set
    End Property
    Public Property Contact2 As Contact
        Get
            Return _Contact2
        End Get
        Set(value As Contact)
            _Contact2 = value
        End Set
    End Property
    Public ReadOnly Property Contact2Name As String
        Get
            Return Contact2.FullName
        End Get
    End Property
    Public ReadOnly Property RelationshipType As RelationshipType
        Get
            Return _RelationType
        End Get
    End Property
    Public ReadOnly Property RelationshipTypeDesc As String
        Get
            Return RelationshipType.RelationDescription
        End Get
    End Property
    ''' <summary>
    ''' Returns the first contact with this ID, or Nothing when none matches.
    ''' </summary>
    Private Function GetContactByID(ByVal ContactID As Integer) As Contact
        Dim ret As Contact
        Using db As New PelriNorDataContext(GetSQLConnectionString(120))
            Dim Query = From x In db.tblContacts Where x.fldContactID = ContactID
            For Each tbl In Query
                ret = New Contact(tbl)
                Exit For
            Next
        End Using
        Return ret
    End Function
End Class
