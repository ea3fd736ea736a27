''' <summary>
''' Builds one row for the deleted-contacts log and inserts it through the class's own data context.
''' The constructor fills the contact and employee IDs, their names looked up from tblContacts and
''' tblEmployees, the current time, and the computer and login IDs. Save then queues the row for
''' insert and submits it. The name properties fall back to a lookup by ID whenever they are empty,
''' so the IDs must be set before the names. Dispose releases the data context, so Save has to come
''' first.
''' </summary>
Public Class DeletedContactsLog
    Implements IDisposable

    ''' <summary>
    ''' Each instance owns its data context and disposes it in Dispose. The row is attached to the
    ''' context only in Save.
    ''' </summary>
    Dim db As New PelriNorDataContext(Utility.GetSQLConnectionString(120))
    Private _DeletedContactsLogTable As tblDeletedContactsLog
    Private _HasChanged As Boolean = False
    Public Property HasChanged() As Boolean
        Get
            Return _HasChanged
        End Get
        Set(ByVal value As Boolean)
            _HasChanged = value
        End Set
    End Property

    ''' <summary>
    ''' Every other property reads or writes through this row, so it must be set before they are
    ''' used; the constructor sets it first.
    ''' </summary>
    Public Property DeletedContactLogTable() As tblDeletedContactsLog
        Get
            Return _DeletedContactsLogTable
        End Get
        Set(ByVal value As tblDeletedContactsLog)
            _DeletedContactsLogTable = value
            HasChanged = True
        End Set
    End Property

    Public Property LogID() As Integer
        Get
            Return nz(DeletedContactLogTable.LogID, 0)
        End Get
        Set(ByVal value As Integer)
            DeletedContactLogTable.LogID = value
            HasChanged = True
        End Set
    End Property

    Public Property ContactID() As Integer
        Get
            Return nz(DeletedContactLogTable.ContactID, 0)
        End Get
        Set(ByVal value As Integer)
            DeletedContactLogTable.ContactID = value
            HasChanged = True
        End Set
    End Property

    Public Property ContactName() As String
        Get
            If nz(DeletedContactLogTable.ContactName, "") = "" Then
                ' An empty name is looked up from tblContacts by ContactID and written back to the
                ' row, so reading this property can change the row.
                DeletedContactLogTable.ContactName = DLookup("fldCompanyName", "tblContacts", "fldContactID = " & ContactID)
            End If
            Return DeletedContactLogTable.ContactName
        End Get
        Set(ByVal value As String)
            ' An empty value is replaced by the looked-up company name, so this setter never
            ' stores an empty name while a match exists.
            If nz(value, "") = "" Then
                value = DLookup("fldCompanyName", "tblContacts", "fldContactID = " & ContactID)
            End If
            DeletedContactLogTable.ContactName = value
            HasChanged = True
        End Set
    End Property

    Public Property DeletedByID() As Integer
        Get
            Return nz(DeletedContactLogTable.DeletedByID, 0)
        End Get
        Set(ByVal value As Integer)
            DeletedContactLogTable.DeletedByID = value
            HasChanged = True
        End Set
    End Property

    Public Property DeletedBy() As String
        Get
            If nz(DeletedContactLogTable.DeletedBy, "") = "" Then
                DeletedContactLogTable.DeletedBy = DLookup("FullName", "tblEmployees", "fldEmployeeID = " & DeletedByID)
            End If
            Return DeletedContactLogTable.DeletedBy
        End Get
        Set(ByVal value As String)
            If nz(value, "") = "" Then
                value = DLookup("FullName", "tblEmployees", "fldEmployeeID = " & DeletedByID)
            End If
            DeletedContactLogTable.DeletedBy = value
            HasChanged = True
        End Set
    End Property

    Public Property DeletedDate() As Date
        Get
            ' A missing date is filled with the current time on first read and kept on the row, so
            ' later reads return the same instant.
            If Not DeletedContactLogTable.DeletedDate.HasValue Then
                DeletedContactLogTable.DeletedDate = Date.Now
            End If
            Return DeletedContactLogTable.DeletedDate.Value
        End Get
        Set(ByVal value As Date)
            ' This setter and the computer and login setters leave HasChanged as it is, unlike the
            ' other setters here.
            DeletedContactLogTable.DeletedDate = value
        End Set
    End Property

    Public Property fldComputerID As Integer
        Get
            Return nz(DeletedContactLogTable.fldComputerID, 0)
        End Get
        Set(ByVal value As Integer)
            DeletedContactLogTable.fldComputerID = value
        End Set
    End Property

    Public ReadOnly Property ComputerName() As String
        Get
            ' Computed by a lookup on each read; the name is not kept on the row.
            Return nz(Utility.DLookup("fldComputerName", "valTblComputerNames", "fldComputerID = " & fldComputerID), "")
        End Get
    End Property

    Public Property fldComputerLoginID() As Integer
        Get
            Return nz(DeletedContactLogTable.fldComputerLoginNameID, 0)
        End Get
        Set(ByVal value As Integer)
            DeletedContactLogTable.fldComputerLoginNameID = value
        End Set
    End Property

    Public ReadOnly Property ComputerLoginName() As String
        Get
            Return nz(Utility.DLookup("fldLoginName", "valTblComputerLogins", "fldLoginID = " & fldComputerLoginID), "")
        End Get
    End Property

    Public Sub Save()
        ' Always queues the row as a new insert, then submits through the shared SubmitChanges
        ' helper.
        db.tblDeletedContactsLogs.InsertOnSubmit(DeletedContactLogTable)
        SubmitChanges(db)
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean = False ' To detect redundant calls

    Sub New(ByVal cID As Integer, ByVal eID As Integer)
        DeletedContactLogTable = New tblDeletedContactsLog
        ' The ID is set before the name, and DeletedByID before DeletedBy, so the setters'
        ' fallback lookups run against the right IDs.
        Me.ContactID = cID
        ' The query substitutes a marker text when the company name is null. If the lookup still
        ' returns empty, the ContactName setter looks the name up again.
        Me.ContactName = Utility.DLookup("isnull(fldCompanyName, 'NULL CompanyName')", "tblContacts", "fldContactID = " & cID)
        Me.DeletedByID = eID
        Me.DeletedBy = Utility.DLookup("FullName", "tblEmployees", "fldEmployeeID = " & eID)
        Me.DeletedDate = Date.Now
        Me.fldComputerID = ComputerNameID
        Me.fldComputerLoginID = ComputerLoginNameID
    End Sub

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                db.Dispose()
            End If
            ' The row reference is dropped even when disposing is False. After this, any property
            ' that reads the row throws NullReferenceException.
            DeletedContactLogTable = Nothing
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
