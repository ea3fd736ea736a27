''' <summary>
''' A light, read-only view of one client: the tblContacts columns in <see cref="fields"/>, read
''' from a DataRow. ContactNameManager builds these for pick lists; edits go through Contact.
''' </summary>
Public Class ContactName
    Inherits ManagedDTO

    ''' <summary>
    ''' The columns every ContactNameManager query selects.
    ''' </summary>
    Public Shared ReadOnly fields As String = "fldContactID, fldCompanyName, fldFirstName, fldLastName, fldPrintAs, fldAccountNumber, fldCompanyID, fldAddressLine1, fldAddressLine2, fldAddressLine3, fldCity, fldState, fldZipCode, fldMainPhone, fldMainExtension, fldWorkPhone, fldHomePhone, fldAssignedEmpID, fldBillingManagerID, fldBillingContactID"

    Private _row As DataRow
    Private _Dependants As List(Of ContactDependant)

    Public Sub New(ByVal row As DataRow)
        _row = row
    End Sub

    ''' <summary>
    ''' A column the query did not select reads as Nothing, so nz gives the fallback.
    ''' </summary>
    Private Function Field(ByVal column As String) As Object
        If _row Is Nothing OrElse Not _row.Table.Columns.Contains(column) Then Return Nothing
        Return _row(column)
    End Function

    Public Overrides ReadOnly Property Identity As Integer
        Get
            Return ContactID
        End Get
    End Property
    Public Overrides Property DataSource As Object
        Get
            Return _row
        End Get
        Set(value As Object)
            _row = CType(value, DataRow)
            _Dependants = Nothing
        End Set
    End Property

    Public ReadOnly Property ContactID As Integer
        Get
            Return nz(Field("fldContactID"), 0)
        End Get
    End Property
    ''' <summary>
    ''' The company (client) name.
    ''' </summary>
    Public ReadOnly Property Name As String
        Get
            Return nz(Field("fldCompanyName"), "")
        End Get
    End Property
    Public ReadOnly Property FirstName As String
        Get
            Return nz(Field("fldFirstName"), "")
        End Get
    End Property
    Public ReadOnly Property LastName As String
        Get
            Return nz(Field("fldLastName"), "")
        End Get
    End Property
    Public ReadOnly Property PrintAs As String
        Get
            Return nz(Field("fldPrintAs"), "")
        End Get
    End Property
    Public ReadOnly Property AccountNumber As String
        Get
            Return nz(Field("fldAccountNumber"), "")
        End Get
    End Property
    ''' <summary>
    ''' The office (company) the client belongs to.
    ''' </summary>
    Public ReadOnly Property CompanyID As Integer
        Get
            Return nz(Field("fldCompanyID"), 0)
        End Get
    End Property
    Public ReadOnly Property AddressLine1 As String
        Get
            Return nz(Field("fldAddressLine1"), "")
        End Get
    End Property
    Public ReadOnly Property AddressLine2 As String
        Get
            Return nz(Field("fldAddressLine2"), "")
        End Get
    End Property
    Public ReadOnly Property AddressLine3 As String
        Get
            Return nz(Field("fldAddressLine3"), "")
        End Get
    End Property
    Public ReadOnly Property City As String
        Get
            Return nz(Field("fldCity"), "")
        End Get
    End Property
    ''' <summary>
    ''' The state id (valtblStates.StateID).
    ''' </summary>
    Public ReadOnly Property State As Integer
        Get
            Return nz(Field("fldState"), 0)
        End Get
    End Property
    Public ReadOnly Property ZipCode As String
        Get
            Return nz(Field("fldZipCode"), "")
        End Get
    End Property
    Public ReadOnly Property MainPhone As String
        Get
            Return nz(Field("fldMainPhone"), "")
        End Get
    End Property
    Public ReadOnly Property MainExtension As String
        Get
            Return nz(Field("fldMainExtension"), "")
        End Get
    End Property
    Public ReadOnly Property WorkPhone As String
        Get
            Return nz(Field("fldWorkPhone"), "")
        End Get
    End Property
    Public ReadOnly Property HomePhone As String
        Get
            Return nz(Field("fldHomePhone"), "")
        End Get
    End Property
    ''' <summary>
    ''' The account manager (employee id).
    ''' </summary>
    Public ReadOnly Property AssignedEmpID As Integer
        Get
            Return nz(Field("fldAssignedEmpID"), 0)
        End Get
    End Property
    ''' <summary>
    ''' The billing manager (employee id).
    ''' </summary>
    Public ReadOnly Property BillingManager As Integer
        Get
            Return nz(Field("fldBillingManagerID"), 0)
        End Get
    End Property
    ''' <summary>
    ''' The contact this one is billed to.
    ''' </summary>
    Public ReadOnly Property BillingContactID As Integer
        Get
            Return nz(Field("fldBillingContactID"), 0)
        End Get
    End Property

    ''' <summary>
    ''' Empty until Utility.GetAltContacts(ContactName) fills it in the background.
    ''' </summary>
    Public ReadOnly Property AltContacts As New List(Of AltContact)
    ''' <summary>
    ''' Read from the database on first use.
    ''' </summary>
    Public ReadOnly Property Dependants As List(Of ContactDependant)
        Get
            If _Dependants Is Nothing AndAlso ContactID <> 0 Then
                Using db As New PelriNorDataContext(Utility.GetSQLConnectionString(120))
                    _Dependants = (From x In db.tblFamilyInfos Where x.fldContactID = ContactID
                                   Select New ContactDependant(x)).ToList
                End Using
            End If
            Return _Dependants
        End Get
    End Property

    ''' <summary>
    ''' Reads the row again with the same columns. False when the contact no longer exists.
    ''' </summary>
    Public Function Refresh() As Boolean
        Using dt = ScalarConnection.DTable(String.Format("SELECT {0} FROM tblContacts WHERE fldContactID = @p0", fields), New SqlClient.SqlParameter("@p0", ContactID))
            If dt.Rows.Count = 0 Then Return False
            DataSource = dt.Rows(0)
        End Using
        Return True
    End Function

    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            _row = Nothing
            _Dependants = Nothing
        End If
        disposedValue = True
    End Sub

End Class
