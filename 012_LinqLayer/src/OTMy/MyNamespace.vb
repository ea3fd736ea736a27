' Caches the current employee's ID, company ID and role flags in module fields, loading them
' through Utility and lookups on tblEmployees. The EmployeeID getter checks for a new employee at
' most once a minute; a new ID resets the cached company and reloads the flags. The role
' properties call EnsureEmployeeIsSet so the first read loads them.
Namespace OTMy
Module MyNamespace

    Private _BudgetUpdate As Boolean?
    Private _empID As Integer = 0
    Private _coID As Integer = -1
    Private _sUser As Boolean = False
    Private _sAdmin As Boolean = False
    Private _Admin As Boolean = False
    Private lastChecked As DateTime = #01/01/1970#

    Friend Property EmployeeID As Integer
        Get
            Dim updateSecurity As Boolean = False
            If _empID = 0 Then
                _empID = Utility.GetEmployeeID()
                updateSecurity = True
                lastChecked = DateTime.Now
            ElseIf lastChecked < DateTime.Now.AddMinutes(-1) Then
                Dim tempEmpID = Utility.GetEmployeeID()
                If tempEmpID <> _empID Then
                    ' Setting the company ID back to -1 makes CompanyID look it up again for the
                    ' new employee.
                    _coID = -1
                    _empID = tempEmpID
                    updateSecurity = True
                End If
                lastChecked = DateTime.Now
            End If
            If updateSecurity Then
                _sUser = nz(DLookup("fldSuperUser", "tblEmployees", "fldEmployeeID = " & _empID), False)
                _sAdmin = nz(DLookup("fldSuperAdmin", "tblEmployees", "fldEmployeeID = " & _empID), False)
                _Admin = nz(DLookup("fldAdmin", "tblEmployees", "fldEmployeeID = " & _empID), False)
            End If

            Return _empID
        End Get

        Set(value As Integer)
            ' Stores the ID, saves it through RegistrySettings, restarts the one-minute window and
            ' reloads the three role flags at once.
            _empID = value
            RegistrySettings.EmployeeID = value
            lastChecked = DateTime.Now
            _sUser = nz(DLookup("fldSuperUser", "tblEmployees", "fldEmployeeID = " & _empID), False)
            _sAdmin = nz(DLookup("fldSuperAdmin", "tblEmployees", "fldEmployeeID = " & _empID), False)
            _Admin = nz(DLookup("fldAdmin", "tblEmployees", "fldEmployeeID = " & _empID), False)
        End Set
    End Property

    Friend ReadOnly Property BudgetUpdate As Boolean
        Get
            ' Loaded on the first read and not reset anywhere in this module, so it keeps the
            ' value looked up for the employee current at that time.
            If _BudgetUpdate Is Nothing Then _BudgetUpdate = nz(DLookup("BudgetUpdate", "tblEmployees", "fldEmployeeID = " & EmployeeID), False)
            Return _BudgetUpdate
        End Get
    End Property

    Friend ReadOnly Property CompanyID As Integer
        Get
            If _coID = -1 Then
                _coID = Utility.GetEmployeeCompanyID(EmployeeID)
            End If
            Return _coID
        End Get
    End Property

    Friend ReadOnly Property SuperUser As Boolean
        Get
            EnsureEmployeeIsSet()
            Return _sUser
        End Get
    End Property
    Friend ReadOnly Property SuperAdmin As Boolean
        Get
            EnsureEmployeeIsSet()
            Return _sAdmin
        End Get
    End Property

    Friend ReadOnly Property Admin As Boolean
        Get
            EnsureEmployeeIsSet()
            Return _Admin
        End Get
    End Property

    Friend ReadOnly Property IsAnyAdmin As Boolean
        Get
            ' True when the employee holds any one of the three roles.
            Return Admin OrElse SuperAdmin OrElse SuperUser
        End Get
    End Property

    Public ReadOnly Property ActivityListManager As Boolean
        Get
            Return Utility.UserRights("fldActivityListManager")
        End Get
    End Property

    ''' <summary>
    ''' Reads EmployeeID only for its side effect of loading the role flags when no employee ID has
    ''' been cached yet; the result is discarded.
    ''' </summary>
    Private Sub EnsureEmployeeIsSet()
        If _empID = 0 Then
            Dim temp = EmployeeID
        End If
    End Sub

End Module
End Namespace
