' Wraps one tblContactCreateQueue row as an editable object. Its properties read the row's columns
' with defaults and write back only on a real change, setting HasChanged so that
' ContactCreateManager knows which entries to submit. Identity exposes fldCreateID, which stays 0
' until the row is saved; the manager uses it to choose between insert and delete. When
' EntityTypeID is 2, CompanyName and PrintAs compose names from the primary and spouse name
' columns. Type descriptions come from entity-type and contact-type managers that each instance
' holds.
Imports System.Data.Linq

Public Class ContactCreate
    Inherits ManagedDTO


    Private _ContactCreateTable As tblContactCreateQueue
    ''' <summary>
    ''' Only the parameterless constructor sets this to True; instances that wrap an existing row
    ''' start with it False.
    ''' </summary>
    Private _isnew As Boolean = False
    ''' <summary>
    ''' These initializers run for every instance, so each ContactCreate constructs its own
    ''' managers, including a contact-type manager told to load everything.
    ''' </summary>
    Private _entityTypeManager As New EntityTypeManager
    Private _contactTypeManager As New ContactTypeManager(Load_Type.LoadAll)

#Region "Constructors"
    Public Sub New()
        MyBase.New()
        _isnew = True
        _ContactCreateTable = New tblContactCreateQueue
    End Sub

    ''' <summary>
    ''' Wraps a row supplied by the caller without marking it changed or new.
    ''' </summary>
    Public Sub New(crTable As tblContactCreateQueue)
        MyBase.New()
        ContactCreateTable = crTable
    End Sub

#End Region

#Region "Properties"
    Public Property IsNew As Boolean
        Get
            Return _isnew
        End Get
        Set(value As Boolean)
            _isnew = value
        End Set
    End Property
    Public Property ContactCreateTable As tblContactCreateQueue
        Get
            Return _ContactCreateTable
        End Get
        Set(acct As tblContactCreateQueue)
            _ContactCreateTable = acct
        End Set
    End Property
    Public Overrides ReadOnly Property Identity As Integer
        Get
            ' A null fldCreateID reads as 0, which ContactCreateManager.Save takes to mean the row
            ' has not yet been inserted.
            Return CInt(nz(ContactCreateTable.fldCreateID, 0))
        End Get
    End Property

    Public Overrides Property DataSource As Object
        Get
            Return _ContactCreateTable
        End Get
        Set(value As Object)
            _ContactCreateTable = DirectCast(value, tblContactCreateQueue)
        End Set
    End Property
    Public Property CompanyName As String
        Get
            ' With both spouse names present and a spouse last name equal to the last name, the
            ' result is "Smith, John and Jane". A different spouse surname is added, giving
            ' "Smith, John and Jane Doe".
            If EntityTypeID = 2 Then
                Dim hhName As String = String.Format("{0}, {1}", ContactCreateTable.fldLastName, ContactCreateTable.fldFirstName)

                If (Not String.IsNullOrWhiteSpace(SpouseFirstName)) AndAlso (Not String.IsNullOrWhiteSpace(SpouseLastName)) Then
                    If ContactCreateTable.fldSpouseLastName <> ContactCreateTable.fldLastName Then
                        Return String.Format("{0}, {1} and {2} {3}", ContactCreateTable.fldLastName, ContactCreateTable.fldFirstName, ContactCreateTable.fldSpouseFirstName, ContactCreateTable.fldSpouseLastName)

                    Else
                        Return String.Format("{0}, {1} and {2}", ContactCreateTable.fldLastName, ContactCreateTable.fldFirstName, ContactCreateTable.fldSpouseFirstName)
                    End If
                Else
                    ' Without a full spouse name, the stored company name wins; it falls back to
                    ' "Last, First" only when the company name is null.
                    Return CStr(nz(ContactCreateTable.fldCompanyName, hhName))
                End If
            Else
                Return CStr(nz(ContactCreateTable.fldCompanyName, String.Empty))
            End If
        End Get
        Set(value As String)
            ' The comparison is made against the composed getter, so for entity type 2 a value
            ' equal to the generated name is neither written nor flagged as a change.
            If CompanyName <> value Then
                HasChanged = True
                ContactCreateTable.fldCompanyName = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Applies CompanyName's rules with the first name first, joined by an ampersand, for example
    ''' "John &amp; Jane Smith" when the surname is shared. It has no setter and ignores
    ''' fldCompanyName for type 2.
    ''' </summary>
    Public ReadOnly Property PrintAs As String
        Get
            If EntityTypeID = 2 Then
                If (Not String.IsNullOrWhiteSpace(SpouseFirstName)) AndAlso (Not String.IsNullOrWhiteSpace(SpouseLastName)) Then
                    If ContactCreateTable.fldSpouseLastName <> ContactCreateTable.fldLastName Then
                        Return String.Format("{0} {1} & {2} {3}", ContactCreateTable.fldFirstName, ContactCreateTable.fldLastName, ContactCreateTable.fldSpouseFirstName, ContactCreateTable.fldSpouseLastName)
                    Else
                        Return String.Format("{0} & {1} {2}", ContactCreateTable.fldFirstName, ContactCreateTable.fldSpouseFirstName, ContactCreateTable.fldLastName)
                    End If
                Else
                    Return String.Format("{0} {1}", ContactCreateTable.fldFirstName, ContactCreateTable.fldLastName)
                End If
            Else
                Return CStr(nz(ContactCreateTable.fldCompanyName, String.Empty))
            End If
        End Get
    End Property
    Public Property EmailAddress As String
        Get
            Return CStr(nz(ContactCreateTable.fldEmailAddress, String.Empty))
        End Get
        Set(value As String)
            ' Like the other setters, this compares against the getter's defaulted value, so
            ' assigning an empty string to a null column counts as no change.
            If EmailAddress <> value Then
                HasChanged = True
                ContactCreateTable.fldEmailAddress = value
            End If
        End Set
    End Property
    Public Property FirstName As String
        Get
            Return CStr(nz(ContactCreateTable.fldFirstName, String.Empty))

        End Get
        Set(value As String)
            If FirstName <> value Then
                HasChanged = True
                ContactCreateTable.fldFirstName = value
            End If
        End Set
    End Property
    Public Property LastName As String
        Get
            Return CStr(nz(ContactCreateTable.fldLastName, String.Empty))
        End Get
        Set(value As String)
            If LastName <> value Then
                HasChanged = True
                ContactCreateTable.fldLastName = value
            End If
        End Set
    End Property
    Public Property WorkPhone As String
        Get
            Return CStr(nz(ContactCreateTable.fldWorkPhone, String.Empty))
        End Get
        Set(value As String)
            If WorkPhone <> value Then
                HasChanged = True
                ContactCreateTable.fldWorkPhone = value
            End If
        End Set
    End Property
    Public Property SpouseFirstName As String
        Get
            Return CStr(nz(ContactCreateTable.fldSpouseFirstName, String.Empty))
        End Get
        Set(value As String)
            If SpouseFirstName <> value Then
                HasChanged = True
                ContactCreateTable.fldSpouseFirstName = value
            End If
        End Set
    End Property
    Public Property SpouseLastName As String
        Get
            Return CStr(nz(ContactCreateTable.fldSpouseLastName, String.Empty))
        End Get
        Set(value As String)
            If SpouseLastName <> value Then
                HasChanged = True
                ContactCreateTable.fldSpouseLastName = value
            End If
        End Set
    End Property
    Public Property EntityTypeID As Integer
        Get
            Return CInt(nz(ContactCreateTable.fldEntityTypeID, 0))
        End Get
        Set(ByVal value As Integer)
            If EntityTypeID <> value Then
                HasChanged = True
                ContactCreateTable.fldEntityTypeID = value
            End If
        End Set
    End Property
    Public ReadOnly Property EntityTypeString As String
        Get
            ' Reads the Description of whatever the entity-type manager returns for the current
            ' ID, so it follows changes to EntityTypeID at once.
            Return _entityTypeManager.FirstOrDefault(EntityTypeID).Description
        End Get
    End Property
    Public Property ContactTypeID As Integer
        Get
            Return CInt(nz(ContactCreateTable.fldContactTypeID, 0))
        End Get
        Set(ByVal value As Integer)
            If ContactTypeID <> value Then
                HasChanged = True
                ContactCreateTable.fldContactTypeID = value
            End If
        End Set
    End Property
    Public ReadOnly Property ContactTypeString As String
        Get
            Return _contactTypeManager.FirstOrDefault(ContactTypeID).Description
        End Get
    End Property

#End Region

#Region "IDisposable Support"
    ''' <summary>
    ''' Only drops the references to the row and the managers. disposedValue is set even when
    ''' disposing is False, so a later call does nothing.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
                ContactCreateTable = Nothing
                _ContactCreateTable = Nothing
                _entityTypeManager = Nothing
                _contactTypeManager = Nothing

            End If
        End If
        disposedValue = True
    End Sub
#End Region

End Class
