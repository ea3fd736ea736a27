' Loads read-only lists of ContactName rows from tblContacts through ScalarConnection.DTable, with
' one Load overload per kind of filter and a constructor that forwards to each. Every Load wraps
' its query in a lambda stored in client, invokes it once, clears the list and refills it with the
' result, then calls OnLoad. Most queries hide contact type 2 unless its fldOwnerID is the
' signed-in employee, and many limit users who are neither SuperAdmin nor SuperUser to their own
' company. Refresh and Delete keep the in-memory list in step and report changes through
' RaiseListRefreshed on the captured SyncContext, while AddNew and Save always throw.
Imports System.Threading
Partial Public Class ContactNameManager
    Inherits IRefreshableList(Of ContactName)

    ''' <summary>
    ''' Chooses the fldCurrent filter in Load(state): Hidden matches NULL or zero, Current matches
    ''' non-NULL non-zero, and DontCare adds no fldCurrent condition. The three-argument Load
    ''' compares fldCurrent with exactly 1 or 0 instead.
    ''' </summary>
    Public Enum ClientState
        Hidden
        Current
        DontCare
    End Enum

    Public Enum ClientService
        One
        Two
        Three
        Four
        Five
        Six
        Seven
        Eight
        Nine
        Ten
        Eleven
        Twelve
        Thirteen
        Fourteen
        Fifteen
        Sixteen
    End Enum

    ''' <summary>
    ''' Orders contacts by Name with String.CompareTo, and sorts a Nothing entry before any real
    ''' instance, so a list holding Nothing entries can still be sorted.
    ''' </summary>
    Public Class SortByName
        Implements IComparer(Of ContactName)

        Public Function Compare(ByVal x As ContactName, ByVal y As ContactName) As Integer Implements System.Collections.Generic.IComparer(Of ContactName).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    ' If x is null and y is null, they're
                    ' equal. 
                    Return 0
                Else
                    ' If x is null and y is not null, y
                    ' is greater. 
                    Return -1
                End If
            Else
                ' If x is not null...
                '
                If y Is Nothing Then
                    ' ...and y is null, x is greater.
                    Return 1
                Else
                    ' ...and y is not null, compare the names.
                    '
                    Return x.Name.CompareTo(y.Name)
                End If
            End If
        End Function
    End Class
    ''' <summary>
    ''' Same null handling as SortByName, but the non-null case defers to the CompareTo of the
    ''' AccountNumber type.
    ''' </summary>
    Public Class SortByAccountNumber
        Implements IComparer(Of ContactName)

        Public Function Compare(ByVal x As ContactName, ByVal y As ContactName) As Integer Implements System.Collections.Generic.IComparer(Of ContactName).Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    ' If x is null and y is null, they're
                    ' equal. 
                    Return 0
                Else
                    ' If x is null and y is not null, y
                    ' is greater. 
                    Return -1
                End If
            Else
                ' If x is not null...
                '
                If y Is Nothing Then
                    ' ...and y is null, x is greater.
                    Return 1
                Else
                    ' ...and y is not null, compare the
                    ' account numbers.
                    '
                    Return x.AccountNumber.CompareTo(y.AccountNumber)
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' Only read by the first constructor: AllContacts runs the parameterless Load, and NoContacts
    ''' leaves the list empty without querying.
    ''' </summary>
    Public Enum LoadType
        AllContacts
        NoContacts
    End Enum
    ''' <summary>
    ''' Selects the column the manager filter matches: AcctMgr uses fldAssignedEmpID and BillingMgr
    ''' uses fldBillingManagerID.
    ''' </summary>
    Public Enum MgrType
        AcctMgr
        BillingMgr
    End Enum

    ''' <summary>
    ''' Stays Nothing until a caller assigns SortBy; the getter supplies the default.
    ''' </summary>
    Private _SortBy As IComparer(Of ContactName)

    Public Overrides Property SortBy As IComparer(Of ContactName)
        Get
            ' When nothing has been assigned, or Nothing was assigned, each read builds a new
            ' SortByName, so callers always get a usable comparer.
            Return If(_SortBy, New SortByName())
        End Get
        Set(value As IComparer(Of ContactName))
            _SortBy = value
        End Set
    End Property

    ''' <summary>
    ''' The initializer runs as the object is constructed, so it captures the context of the
    ''' constructing thread, for example a UI thread. On a thread with no context it is Nothing and
    ''' events are raised directly.
    ''' </summary>
    Public Property SyncContext As SynchronizationContext = SynchronizationContext.Current

    ''' <summary>
    ''' The parameter named LoadType hides the enum type inside this constructor, which is why the
    ''' comparison below spells out the full LinqLayer.ContactNameManager.LoadType path.
    ''' </summary>
    Public Sub New(Optional ByVal LoadType As LoadType = LoadType.AllContacts)
        If LoadType = LinqLayer.ContactNameManager.LoadType.AllContacts Then
            Load()
        Else
            ' NoContacts skips the database entirely and empties the list; OnLoad still runs
            ' afterwards, so listeners see an empty load.
            Clear()
        End If
        OnLoad()
    End Sub

    Public Sub New(ByVal state As ClientState)
        Load(state)
    End Sub

    Public Sub New(ByVal ContactID As Integer)
        Load(ContactID)
    End Sub

    Public Sub New(ByVal ContactIDs As List(Of Integer))
        Load(ContactIDs)
    End Sub

    Public Sub New(ByVal Current As Boolean)
        Load(Current)
    End Sub

    Public Sub New(ByVal Current As Boolean, ByVal fields As List(Of String))
        Load(Current, fields)
    End Sub

    Public Sub New(ByVal Current As Boolean, ByVal CompanyID As Integer)
        Load(Current, CompanyID)
    End Sub

    Public Sub New(ByVal Current As Boolean, ByVal CompanyID As Integer, ByVal PopulateAlts As Boolean)
        Load(Current, CompanyID, PopulateAlts)
    End Sub

    ''' <summary>
    ''' Overload resolution goes by argument order: (Integer, Boolean) reaches this late-fee
    ''' constructor, while (Boolean, Integer) reaches the current-by-company one above.
    ''' </summary>
    Public Sub New(ByVal CompanyID As Integer, ByVal HasLateFee As Boolean)
        Load(CompanyID, HasLateFee)
    End Sub

    Public Sub New(ByVal cg As ContactGroup, ByVal Assigned As Boolean, ByVal contactTypeID As Integer)
        Load(cg, Assigned, contactTypeID)
    End Sub

    Public Sub New(ByVal mgrID As Integer, ByVal MgrTypeID As MgrType, ByVal Assigned As Boolean)
        Load(mgrID, MgrTypeID, Assigned)
    End Sub

    Public Sub New(ByVal Name As String)
        Load(Name)
    End Sub

    ''' <summary>
    ''' ClientState is its own type, so this overload is picked over the (Boolean, Integer, Boolean)
    ''' one only when the first argument is a ClientState value.
    ''' </summary>
    Public Sub New(ByVal Current As ClientState, ByVal CompanyID As Integer, ByVal Assigned As Boolean)
        Load(Current, CompanyID, Assigned)
    End Sub


    Public Sub Load()
        ' The query is stored in client as a delegate and then invoked. Every Load overload
        ' replaces it, so the most recent Load decides what client re-runs.
        client = Function()

                    Dim rv As New List(Of ContactName)
                    ' Only current contacts are returned, with no company restriction. @p0 is the
                    ' signed-in employee, so type-2 contacts appear only when that employee owns
                    ' them.
                    Using dt = ScalarConnection.DTable(String.Format("SELECT {0} FROM tblContacts WHERE fldCurrent <> 0 AND fldCurrent Is Not Null AND (fldContactTypeID <> 2 OR fldOwnerID = @p0) ORDER BY fldCompanyName", ContactName.fields), New SqlClient.SqlParameter("@p0", OTMy.MyNamespace.EmployeeID))
                        For Each dr As DataRow In dt.Rows
                            rv.Add(New ContactName(dr))
                        Next
                    End Using
                    Return rv
                End Function
        Clear()
        AddRange(client.Invoke)
        OnLoad()
    End Sub

    ''' <summary>
    ''' Each branch builds the same query shape with a different fldCurrent test, then appends the
    ''' company restriction for non-super users and the ORDER BY last, so that ORDER BY always
    ''' closes the statement.
    ''' </summary>
    Public Sub Load(ByVal state As ClientState)
        client = Function()
                    Dim rv As New List(Of ContactName)
                    Dim Query As String
                    Select Case state
                        Case ClientState.Hidden 'current = 0
                            ' IsNull(fldCurrent, 0) = 0 counts a NULL fldCurrent as hidden, so a
                            ' row with NULL lands here and never in the Current branch.
                            Query = String.Format("SELECT {0} FROM tblContacts WHERE IsNull(fldCurrent, 0) = 0 AND (fldContactTypeID <> 2 OR fldOwnerID = @p0)", ContactName.fields)
                            If Not OTMy.MyNamespace.SuperAdmin And Not OTMy.MyNamespace.SuperUser Then
                                Query &= " AND fldCompanyID = @p1"
                            End If
                            Query &= " ORDER BY fldCompanyName"

                            ' @p1 is always passed, including when the company clause was not
                            ' appended; the query then simply ignores it.
                            Using dt = ScalarConnection.DTable(Query, New SqlClient.SqlParameter("@p0", OTMy.MyNamespace.EmployeeID), New SqlClient.SqlParameter("@p1", OTMy.MyNamespace.CompanyID))
                                For Each dr As DataRow In dt.Rows
                                    rv.Add(New ContactName(dr))
                                Next
                            End Using
                        Case ClientState.Current
                            Query = String.Format("SELECT {0} FROM tblContacts WHERE fldCurrent <> 0 AND fldCurrent Is Not Null AND (fldContactTypeID <> 2 OR fldOwnerID = @p0)", ContactName.fields)
                            If Not OTMy.MyNamespace.SuperAdmin And Not OTMy.MyNamespace.SuperUser Then
                                Query &= " AND fldCompanyID = @p1"
                            End If
                            Query &= " ORDER BY fldCompanyName"

                            Using dt = ScalarConnection.DTable(Query, New SqlClient.SqlParameter("@p0", OTMy.MyNamespace.EmployeeID), New SqlClient.SqlParameter("@p1", OTMy.MyNamespace.CompanyID))
                                For Each dr As DataRow In dt.Rows
                                    rv.Add(New ContactName(dr))
                                Next
                            End Using
                        Case ClientState.DontCare
                            ' DontCare drops every fldCurrent test, so both current and hidden
                            ' rows come back, still under the type-2 ownership and company rules.
                            Query = String.Format("SELECT {0} FROM tblContacts WHERE (fldContactTypeID <> 2 OR fldOwnerID = @p0)", ContactName.fields)
                            If Not OTMy.MyNamespace.SuperAdmin And Not OTMy.MyNamespace.SuperUser Then
                                Query &= " AND fldCompanyID = @p1"
                            End If
                            Query &= " ORDER BY fldCompanyName"

                            Using dt = ScalarConnection.DTable(Query, New SqlClient.SqlParameter("@p0", OTMy.MyNamespace.EmployeeID), New SqlClient.SqlParameter("@p1", OTMy.MyNamespace.CompanyID))
                                For Each dr As DataRow In dt.Rows
                                    rv.Add(New ContactName(dr))
                                Next
                            End Using
                    End Select
                    Return rv
                End Function
        Clear()
        AddRange(client.Invoke)
        OnLoad()
    End Sub

    Public Sub Load(ByVal ContactID As Integer)
        client = Function()
                    Dim rv As New List(Of ContactName)
                    ' A direct lookup by fldContactID with no current, type or company filter, so
                    ' it returns zero or one row for a given ID.
                    Using dt = ScalarConnection.DTable(String.Format("SELECT {0} FROM tblContacts WHERE fldContactID = @p0", ContactName.fields), New SqlClient.SqlParameter("@p0", ContactID))
                        For Each dr As DataRow In dt.Rows
                            rv.Add(New ContactName(dr))
                        Next
                    End Using
                    Return rv
                End Function
        Clear()
        AddRange(client.Invoke)
        OnLoad()
    End Sub

    Public Sub Load(ByVal ContactIDs As List(Of Integer))
        client = Function()
                    Dim rv As New List(Of ContactName)
                    ' One query runs per group returned by SplitList(2000). SQL Server allows at
                    ' most 2100 parameters per command, and each ID here becomes its own
                    ' parameter.
                    For Each ids As List(Of Integer) In ContactIDs.SplitList(2000)
                        Dim params As New List(Of SqlClient.SqlParameter)
                        ' Parameter names come from the ID values, so a repeated ID would repeat a
                        ' name; Distinct prevents that. For example, IDs 5, 7, 5 become only @p5
                        ' and @p7.
                        For Each tid As Integer In ids.Distinct()
                            Dim p = New SqlClient.SqlParameter("@p" & tid, tid)
                            params.Add(p)
                        Next
                        ' The IN list is built from the parameter names, such as "@p5,@p7", so the
                        ' values travel as parameters. ORDER BY applies within each group only,
                        ' and rows from later groups are appended after earlier ones.
                        Using dt = ScalarConnection.DTable(String.Format("SELECT {0} FROM tblContacts WHERE fldContactID IN ({1}) ORDER BY fldCompanyName", ContactName.fields, String.Join(",", params.Select(Function(x) x.ParameterName).ToArray)), params.ToArray)
                            For Each dr As DataRow In dt.Rows
                                rv.Add(New ContactName(dr))
                            Next
                        End Using
                    Next
                    Return rv
                End Function
        Clear()
        AddRange(client.Invoke)
        OnLoad()
    End Sub

    Public Sub Load(ByVal Current As Boolean)
        client = Function()
                    Dim rv As New List(Of ContactName)
                    If Current Then
                        Dim Query = String.Format("SELECT {0} FROM tblContacts WHERE fldCurrent <> 0 AND fldCurrent Is Not Null  AND (fldContactTypeID <> 2 OR fldOwnerID = @p0)", ContactName.fields)
                        If Not OTMy.MyNamespace.SuperAdmin And Not OTMy.MyNamespace.SuperUser Then
                            Query &= " AND fldCompanyID = @p1"
                        End If
                        Query &= " ORDER BY fldCompanyName"

                        Using dt = ScalarConnection.DTable(Query, New SqlClient.SqlParameter("@p0", OTMy.MyNamespace.EmployeeID), New SqlClient.SqlParameter("@p1", OTMy.MyNamespace.CompanyID))
                            For Each dr As DataRow In dt.Rows
                                rv.Add(New ContactName(dr))
                            Next
                        End Using
                    Else
                        Dim Query = String.Format("SELECT {0} FROM tblContacts WHERE (fldContactTypeID <> 2 OR fldOwnerID = @p0) ", ContactName.fields)
                        If Not OTMy.MyNamespace.SuperAdmin And Not OTMy.MyNamespace.SuperUser Then
                            Query &= " AND fldCompanyID = @p1"
                        End If
                        Query &= " ORDER BY fldCompanyName"

                        Using dt = ScalarConnection.DTable(Query, New SqlClient.SqlParameter("@p0", OTMy.MyNamespace.EmployeeID), New SqlClient.SqlParameter("@p1", OTMy.MyNamespace.CompanyID))
                            For Each dr As DataRow In dt.Rows
                                rv.Add(New ContactName(dr))
                            Next
                        End Using
                    End If
                    Return rv
                End Function
        Clear()
        AddRange(client.Invoke)
        OnLoad()
    End Sub

    ''' <summary>
    ''' Selects caller-chosen columns instead of ContactName.fields; otherwise it follows the same
    ''' current, type-2 and company rules as Load(Current).
    ''' </summary>
    Public Sub Load(ByVal Current As Boolean, ByVal fields As List(Of String))
        client = Function()
                    Dim rv As New List(Of ContactName)
                    Dim cols As String = ""
                    ' When fields is Nothing the null-conditional yields Nothing, which the If
                    ' treats as False, so cols stays empty and the query falls back to "*".
                    If fields?.Count > 0 Then
                        ' Column names are joined with ", ", so {"fldContactID", "fldCompanyName"}
                        ' becomes "fldContactID, fldCompanyName". The names are placed into the
                        ' SQL text verbatim.
                        For Each col In fields
                            If cols = "" Then
                                cols = col
                            Else
                                cols &= ", " & col
                            End If
                        Next
                    End If

                    If Current Then
                        Dim Query = String.Format("SELECT {0} FROM tblContacts WHERE fldCurrent <> 0 AND fldCurrent Is Not Null AND (fldContactTypeID <> 2 OR fldOwnerID = @p0)", If(cols <> "", cols, "*"))
                        If Not OTMy.MyNamespace.SuperAdmin And Not OTMy.MyNamespace.SuperUser Then
                            Query &= " AND fldCompanyID = @p1"
                        End If
                        Query &= " ORDER BY fldCompanyName"

                        Using dt = ScalarConnection.DTable(Query, New SqlClient.SqlParameter("@p0", OTMy.MyNamespace.EmployeeID), New SqlClient.SqlParameter("@p1", OTMy.MyNamespace.CompanyID))
                            For Each dr As DataRow In dt.Rows
                                ' Every row still goes through the ContactName(DataRow)
                                ' constructor, whatever columns were selected.
                                rv.Add(New ContactName(dr))
                            Next
                        End Using
                    Else
                        Dim Query = String.Format("SELECT {0} FROM tblContacts WHERE (fldContactTypeID <> 2 OR fldOwnerID = @p0) ", If(cols <> "", cols, "*"))
                        If Not OTMy.MyNamespace.SuperAdmin And Not OTMy.MyNamespace.SuperUser Then
                            Query &= " AND fldCompanyID = @p1"
                        End If
                        Query &= " ORDER BY fldCompanyName"

                        Using dt = ScalarConnection.DTable(Query, New SqlClient.SqlParameter("@p0", OTMy.MyNamespace.EmployeeID), New SqlClient.SqlParameter("@p1", OTMy.MyNamespace.CompanyID))
                            For Each dr As DataRow In dt.Rows
                                rv.Add(New ContactName(dr))
                            Next
                        End Using
                    End If
                    Return rv
                End Function
        Clear()
        AddRange(client.Invoke)
        OnLoad()
    End Sub

    Public Sub Load(ByVal Current As Boolean, ByVal CompanyID As Integer)
        client = Function()
                    Dim rv As New List(Of ContactName)
                    ' A CompanyID of -1 means every company: no company clause is added, and this
                    ' overload performs no SuperAdmin or SuperUser check in either case.
                    If CompanyID = -1 Then
                        If Current Then
                            Using dt = ScalarConnection.DTable(String.Format("SELECT {0} FROM tblContacts WHERE IsNull(fldCurrent, 0) <> 0 AND (fldContactTypeID <> 2 OR fldOwnerID = @p0) ORDER BY fldCompanyName", ContactName.fields), New SqlClient.SqlParameter("@p0", OTMy.MyNamespace.EmployeeID))
                                For Each dr As DataRow In dt.Rows
                                    rv.Add(New ContactName(dr))
                                Next
                            End Using
                        Else
                            Using dt = ScalarConnection.DTable(String.Format("SELECT {0} FROM tblContacts WHERE (fldContactTypeID <> 2 OR fldOwnerID = @p0) ORDER BY fldCompanyName", ContactName.fields), New SqlClient.SqlParameter("@p0", OTMy.MyNamespace.EmployeeID))
                                For Each dr As DataRow In dt.Rows
                                    rv.Add(New ContactName(dr))
                                Next
                            End Using
                        End If
                    Else

                        If Current Then
                            ' Here @p1 is the caller's CompanyID, not the signed-in user's
                            ' company, so any company can be requested explicitly.
                            Using dt = ScalarConnection.DTable(String.Format("SELECT {0} FROM tblContacts WHERE IsNull(fldCurrent, 0) <> 0 AND fldCompanyID = @p1 AND (fldContactTypeID <> 2 OR fldOwnerID = @p0) ORDER BY fldCompanyName", ContactName.fields), New SqlClient.SqlParameter("@p0", OTMy.MyNamespace.EmployeeID), New SqlClient.SqlParameter("@p1", CompanyID))
                                For Each dr As DataRow In dt.Rows
                                    rv.Add(New ContactName(dr))
                                Next
                            End Using
                        Else
                            Using dt = ScalarConnection.DTable(String.Format("SELECT {0} FROM tblContacts WHERE fldCompanyID = @p1 AND (fldContactTypeID <> 2 OR fldOwnerID = @p0) ORDER BY fldCompanyName", ContactName.fields), New SqlClient.SqlParameter("@p0", OTMy.MyNamespace.EmployeeID), New SqlClient.SqlParameter("@p1", CompanyID))
                                For Each dr As DataRow In dt.Rows
                                    rv.Add(New ContactName(dr))
                                Next
                            End Using
                        End If
                    End If
                    Return rv
                End Function
        Clear()
        AddRange(client.Invoke)
        OnLoad()
    End Sub

    ''' <summary>
    ''' Runs the same four queries as Load(Current, CompanyID). If nothing comes back, it seeds the
    ''' company with two contacts before returning.
    ''' </summary>
    Public Sub Load(ByVal Current As Boolean, ByVal CompanyID As Integer, ByVal PopulateAlts As Boolean)
        client = Function()
                    Dim rv As New List(Of ContactName)
                    If CompanyID = -1 Then
                        If Current Then
                            Using dt = ScalarConnection.DTable(String.Format("SELECT {0} FROM tblContacts WHERE IsNull(fldCurrent, 0) <> 0 AND (fldContactTypeID <> 2 OR fldOwnerID = @p0) ORDER BY fldCompanyName", ContactName.fields), New SqlClient.SqlParameter("@p0", OTMy.MyNamespace.EmployeeID))
                                For Each dr As DataRow In dt.Rows
                                    rv.Add(New ContactName(dr))
                                Next
                            End Using
                        Else
                            Using dt = ScalarConnection.DTable(String.Format("SELECT {0} FROM tblContacts WHERE (fldContactTypeID <> 2 OR fldOwnerID = @p0) ORDER BY fldCompanyName", ContactName.fields), New SqlClient.SqlParameter("@p0", OTMy.MyNamespace.EmployeeID))
                                For Each dr As DataRow In dt.Rows
                                    rv.Add(New ContactName(dr))
                                Next
                            End Using
                        End If
                    Else
                        If Current Then
                            Using dt = ScalarConnection.DTable(String.Format("SELECT {0} FROM tblContacts WHERE IsNull(fldCurrent, 0) <> 0 AND fldCompanyID = @p1 AND (fldContactTypeID <> 2 OR fldOwnerID = @p0) ORDER BY fldCompanyName", ContactName.fields), New SqlClient.SqlParameter("@p0", OTMy.MyNamespace.EmployeeID), New SqlClient.SqlParameter("@p1", CompanyID))
                                For Each dr As DataRow In dt.Rows
                                    rv.Add(New ContactName(dr))
                                Next
                            End Using
                        Else
                            Using dt = ScalarConnection.DTable(String.Format("SELECT {0} FROM tblContacts WHERE fldCompanyID = @p1 AND (fldContactTypeID <> 2 OR fldOwnerID = @p0) ORDER BY fldCompanyName", ContactName.fields), New SqlClient.SqlParameter("@p0", OTMy.MyNamespace.EmployeeID), New SqlClient.SqlParameter("@p1", CompanyID))
                                For Each dr As DataRow In dt.Rows
                                    rv.Add(New ContactName(dr))
                                Next
                            End Using
                        End If
                    End If

                    ' Zero rows triggers seeding whatever PopulateAlts is.
                    If rv.Count = 0 Then

                        ' Two type-8 contacts, "(Unspecified)" and "Personal Appointment", are
                        ' created current for the requested CompanyID. Each is saved through its
                        ' own ContactManager.Save call before the manager is disposed.
                        Using m As New ContactManager
                            Dim unsp = m.AddNew
                            unsp.CompanyID = CompanyID
                            unsp.FullName = "(Unspecified)"
                            unsp.ContactTypeID = 8
                            unsp.Current = True
                            m.Save(unsp)
                            Dim app = m.AddNew
                            app.CompanyID = CompanyID
                            app.FullName = "Personal Appointment"
                            app.ContactTypeID = 8
                            app.Current = True
                            m.Save(app)
                        End Using
                        ' The seeded rows are picked up by re-running the stored query through
                        ' client, so the returned list comes from the database, not from the
                        ' objects built here.
                        Return client.Invoke

                    End If
                    Return rv
                End Function
        Clear()
        AddRange(client.Invoke)
        OnLoad()
    End Sub

    Public Sub Load(ByVal CompanyID As Integer, ByVal HasLateFee As Boolean)
        client = Function()
                    Dim rv As New List(Of ContactName)
                    ' A contact qualifies when its invoice total exceeds its payment total.
                    ' Invoice total is amount plus finance charge plus discount, with NULL charges
                    ' and discounts taken as 0. The INNER JOIN drops contacts with no invoices,
                    ' while the LEFT JOIN lets a contact with no payments count as paid 0. For
                    ' example, invoices of 100 + 5 + 0 against payments of 80 leave 25 > 0, so the
                    ' contact is included.
                    Dim q = "SELECT C.* FROM tblContacts C INNER JOIN (SELECT fldInvoiceContactID, SUM(fldInvoiceAmount + ISNULL(fldFinanceChargeAmount, 0) + ISNULL(fldInvoiceDiscount, 0)) AS ITotal FROM tblInvoice GROUP BY fldInvoiceContactID) I ON I.fldInvoiceContactID = C.fldContactID LEFT JOIN (SELECT fldPaymentContactID, SUM(fldPaymentAmount) AS PTotal FROM tblPayment GROUP BY fldPaymentContactID) P ON P.fldPaymentContactID = C.fldContactID WHERE I.ITotal - ISNULL(PTotal,0) > 0 AND (C.fldContactTypeID <> 2 OR C.fldOwnerID = @p0)"
                    ' Any CompanyID of -1 or below skips the company clause and returns qualifying
                    ' contacts from all companies; @p1 is still passed and is then unused by the
                    ' query.
                    If CompanyID > -1 Then
                        q &= " AND c.fldCompanyID = @p1"
                    End If
                    ' Selects C.* rather than ContactName.fields, so the full contact row reaches
                    ' the ContactName constructor.
                    q &= " ORDER BY fldCompanyName"

                    Using dt = ScalarConnection.DTable(q, New SqlClient.SqlParameter("@p0", OTMy.MyNamespace.EmployeeID), New SqlClient.SqlParameter("@p1", CompanyID))
                        For Each dr As DataRow In dt.Rows
                            rv.Add(New ContactName(dr))
                        Next
                    End Using
                    Return rv
                End Function
        Clear()
        AddRange(client.Invoke)
        OnLoad()
    End Sub

    Public Sub Load(ByVal cg As ContactGroup, ByVal Assigned As Boolean, ByVal contactTypeID As Integer)
        client = Function()
                    Dim rv As New List(Of ContactName)

                    ' Assigned = True keeps contacts in the group with the given type, and False
                    ' inserts NOT to keep the rest. fldCurrent must equal exactly 1, and this
                    ' query has no type-2 ownership filter. For non-super users the company ID
                    ' from Utility.GetEmployeeCompanyID is written into the SQL as a number rather
                    ' than passed as a parameter.
                    Using dt = ScalarConnection.DTable(String.Format("SELECT {0} FROM tblContacts WHERE fldCurrent = 1 AND fldContactID {1} IN (SELECT ContactID FROM ContactGroupContact WHERE ContactGroupID = @p0 AND ContactTypeID = @p1) {2} ORDER BY fldCompanyName", ContactName.fields, If(Assigned, "", "NOT"), If(OTMy.MyNamespace.SuperAdmin Or OTMy.MyNamespace.SuperUser, "", "AND fldCompanyID = " & Utility.GetEmployeeCompanyID(OTMy.MyNamespace.EmployeeID).ToString)), New SqlClient.SqlParameter("@p0", cg.ContactGroupID), New SqlClient.SqlParameter("@p1", contactTypeID))
                        For Each dr As DataRow In dt.Rows
                            rv.Add(New ContactName(dr))
                        Next
                    End Using
                    Return rv
                End Function
        Clear()
        AddRange(client.Invoke)
        OnLoad()
    End Sub

    Public Sub Load(ByVal mgrID As Integer, ByVal MgrTypeID As MgrType, ByVal Assigned As Boolean)
        client = Function()
                    Dim rv As New List(Of ContactName)

                    ' ISNULL(fldCurrent,1) treats a NULL fldCurrent as current, unlike the other
                    ' overloads. ISNULL on the manager column makes an unassigned NULL compare as
                    ' 0.
                    Dim q = String.Format("SELECT {0} FROM tblContacts WHERE ISNULL(fldCurrent,1) <> 0 AND ISNULL({1},0) = @p1 AND (fldContactTypeID <> 2 OR fldOwnerID = @p0)", ContactName.fields, If(MgrTypeID = MgrType.AcctMgr, "fldAssignedEmpID", "fldBillingManagerID"))
                    If Not OTMy.MyNamespace.SuperUser And Not OTMy.MyNamespace.SuperAdmin Then
                        q &= " AND fldCompanyID = @p2"
                    End If
                    q &= " ORDER BY fldCompanyName "

                    ' With Assigned = False, @p1 becomes 0, so the query returns contacts with no
                    ' manager in the chosen column, whatever mgrID is. With Assigned = True and
                    ' mgrID 12, it returns contacts whose manager is 12.
                    Using dt = ScalarConnection.DTable(q, New SqlClient.SqlParameter("@p0", OTMy.MyNamespace.EmployeeID), New SqlClient.SqlParameter("@p1", If(Assigned, mgrID, 0)), New SqlClient.SqlParameter("@p2", OTMy.MyNamespace.CompanyID))
                        For Each dr As DataRow In dt.Rows
                            rv.Add(New ContactName(dr))
                        Next
                    End Using
                    Return rv
                End Function
        Clear()
        AddRange(client.Invoke)
        OnLoad()
    End Sub

    Public Sub Load(ByVal Name As String)
        client = Function()
                    Dim rv As New List(Of ContactName)

                    ' An exact fldCompanyName match among current contacts only. There is no
                    ' type-2 or company restriction, so every matching current row is returned.
                    Using dt = ScalarConnection.DTable(String.Format("SELECT {0} FROM tblContacts WHERE ISNULL(fldCurrent, 0) <> 0 AND fldCompanyName = @p0 ORDER BY fldCompanyName", ContactName.fields), New SqlClient.SqlParameter("@p0", Name))
                        For Each dr As DataRow In dt.Rows
                            rv.Add(New ContactName(dr))
                        Next
                    End Using
                    Return rv
                End Function
        Clear()
        AddRange(client.Invoke)
        OnLoad()
    End Sub

    ''' <summary>
    ''' Assigned = True keeps contacts of CompanyID, and False keeps those of every other company.
    ''' For example, Hidden, 4, False returns contacts outside company 4 whose fldCurrent is NULL or
    ''' 0.
    ''' </summary>
    Public Sub Load(ByVal Current As ClientState, ByVal CompanyID As Integer, ByVal Assigned As Boolean)
        client = Function()
                    Dim rv As New List(Of ContactName)

                    If Assigned Then
                        ' @p2 is 1 for ClientState.Current and 0 for Hidden, and fldCurrent must
                        ' equal that value exactly. DontCare applies no fldCurrent filter at all.
                        Using dt = ScalarConnection.DTable(String.Format("SELECT {0} FROM tblContacts WHERE fldCompanyID = @p1 AND (fldContactTypeID <> 2 OR fldOwnerID = @p0){1}", ContactName.fields, If(Current = ClientState.DontCare, "", " AND ISNULL(fldCurrent,0) = @p2")) & " ORDER BY fldCompanyName", New SqlClient.SqlParameter("@p0", OTMy.MyNamespace.EmployeeID), New SqlClient.SqlParameter("@p1", CompanyID), New SqlClient.SqlParameter("@p2", If(Current = ClientState.Current, 1, 0)))
                            For Each dr As DataRow In dt.Rows
                                rv.Add(New ContactName(dr))
                            Next
                        End Using
                    Else
                        Using dt = ScalarConnection.DTable(String.Format("SELECT {0} FROM tblContacts WHERE fldCompanyID <> @p1 AND (fldContactTypeID <> 2 OR fldOwnerID = @p0){1}", ContactName.fields, If(Current = ClientState.DontCare, "", " AND ISNULL(fldCurrent,0) = @p2")) & " ORDER BY fldCompanyName", New SqlClient.SqlParameter("@p0", OTMy.MyNamespace.EmployeeID), New SqlClient.SqlParameter("@p1", CompanyID), New SqlClient.SqlParameter("@p2", If(Current = ClientState.Current, 1, 0)))
                            For Each dr As DataRow In dt.Rows
                                rv.Add(New ContactName(dr))
                            Next
                        End Using
                    End If
                    Return rv
                End Function
        Clear()
        AddRange(client.Invoke)
        OnLoad()
    End Sub

    ''' <summary>
    ''' Passes the Boolean from ContactName.Refresh straight through; this class adds no logic of
    ''' its own.
    ''' </summary>
    Protected Overrides Function Refresh(ByVal item As ContactName) As Boolean
        Return item.Refresh
    End Function

    ''' <summary>
    ''' Deletes through a ContactManager loaded for this contact's ID, using only its first match.
    ''' The contact is then removed from this list and listeners are notified even when the manager
    ''' found no row.
    ''' </summary>
    Public Overrides Sub Delete(ByVal contact As ContactName)
        Using manager As New ContactManager(contact.ContactID, ContactManager.ID_Type.ContactID, -1)
            If manager.Count > 0 Then
                manager.Delete(manager.First, False)
            End If
        End Using
        Remove(contact)
        RaiseListRefreshed(Me.GetType)
    End Sub

    ''' <summary>
    ''' SynchronizationContext.Send runs the callback on the captured context and waits for it to
    ''' finish, so listeners run on the thread that built this list while the caller blocks until
    ''' they are done.
    ''' </summary>
    Protected Overrides Sub RaiseListRefreshed(objType As Type)
        If SyncContext Is Nothing Then
            MyBase.RaiseListRefreshed(objType)
        Else
            SyncContext.Send(Sub(state) MyBase.RaiseListRefreshed(objType), Nothing)
        End If
    End Sub

    Public Overrides Sub Add(item As ContactName)
        MyBase.Add(item)
    End Sub

    ''' <summary>
    ''' When the ID is not in the list, the base Refresh handles it. When it is present, a refresh
    ''' that returns False removes the item without disposing it. RaiseListRefreshed runs in every
    ''' case.
    ''' </summary>
    Public Overrides Sub Refresh(ByVal id As Integer)
        Dim c = FirstOrDefault(id)
        If c Is Nothing Then
            MyBase.Refresh(id)
        Else
            ' The empty True branch is intentional: an item that refreshed successfully stays in
            ' place unchanged.
            If c.Refresh Then
            Else
                Remove(c)
            End If
        End If
        RaiseListRefreshed(Me.GetType)
    End Sub

    ''' <summary>
    ''' Routes by whether the ID is loaded: an unknown ID goes through Refresh(id), while a loaded
    ''' item goes to the item overload, which may dispose it.
    ''' </summary>
    Public Overrides Sub RefreshItem(itemID As Integer)
        Dim itm = FirstOrDefault(itemID)
        If itm Is Nothing Then
            Me.Refresh(itemID)
        Else
            Me.RefreshItem(itm)
        End If
    End Sub

    Public Overrides Sub RefreshItem(itm As ContactName)
        ' A False refresh takes the item out of the list if it is still there. It is then disposed
        ' whether or not it was in the list, and the event fires either way.
        If itm.Refresh Then
        Else
            If Me.Contains(itm) Then
                Me.Remove(itm)
            End If
            ' Only a removed item is disposed; one that refreshed stays in the list.
            itm.Dispose()
        End If
        RaiseListRefreshed(Me.GetType)
    End Sub

    ''' <summary>
    ''' Phones come in a fixed order: main, work, home, then each alternate contact's home, work and
    ''' mobile, then each dependant's home, work and mobile. Duplicates are kept. In VB, Nothing
    ''' &lt;&gt; "" is False, so both empty and Nothing numbers are skipped.
    ''' </summary>
    Public Function GetPhoneNumbers(ByVal c As ContactName) As List(Of String)
        Dim returnValue As New List(Of String)
        If c.MainPhone <> "" Then
            'Return main phone first
            Dim s As String
            s = c.MainPhone
            ' An extension is appended after " x": a main phone of "555-0100" with extension "12"
            ' yields "555-0100 x12". The extension is ignored when there is no main phone.
            If c.MainExtension <> "" Then
                s &= " x" & c.MainExtension
            End If
            returnValue.Add(s)
        End If
        If c.WorkPhone <> "" Then
            returnValue.Add(c.WorkPhone)
        End If
        If c.HomePhone <> "" Then
            returnValue.Add(c.HomePhone)
        End If
        ' AltContacts and Dependants are checked for Nothing first, so a contact without them
        ' still returns its own numbers.
        If c.AltContacts IsNot Nothing Then
            For Each a As AltContact In c.AltContacts
                If a.HomePhone <> "" Then
                    returnValue.Add(a.HomePhone)
                End If
                If a.WorkPhone <> "" Then
                    Dim s As String
                    s = a.WorkPhone
                    If a.WorkExt <> "" Then
                        s &= " x" & a.WorkExt
                    End If
                    returnValue.Add(s)
                End If
                If a.Mobile <> "" Then
                    returnValue.Add(a.Mobile)
                End If
            Next
        End If

        If c.Dependants IsNot Nothing Then
            For Each d In c.Dependants
                If d.HomePhone <> "" Then
                    returnValue.Add(d.HomePhone)
                End If
                If d.WorkPhone <> "" Then
                    Dim s As String
                    s = d.WorkPhone
                    If d.WorkPhoneExt <> "" Then
                        s &= " x" & d.WorkPhoneExt
                    End If
                    returnValue.Add(s)
                End If
                If d.MobileNumber <> "" Then
                    returnValue.Add(d.MobileNumber)
                End If
            Next
        End If
        Return returnValue
    End Function

    Public Function GetContactNames(ByVal c As ContactName) As List(Of String)
        Dim returnValue As New List(Of String)
        ' A name is added if either part is present. Trim removes the joining space when one side
        ' is empty: an empty first name with last name "Smith" gives " Smith", then "Smith".
        If c.FirstName <> "" Or c.LastName <> "" Then
            Dim s As String
            s = c.FirstName & " " & c.LastName
            returnValue.Add(Trim(s))
        End If
        If c.AltContacts IsNot Nothing Then
            For Each a As AltContact In c.AltContacts
                If a.FirstName <> "" Or a.LastName <> "" Then
                    Dim s As String
                    s = a.FirstName & " " & a.LastName
                    returnValue.Add(Trim(s))
                End If
            Next
        End If

        If c.Dependants IsNot Nothing Then
            For Each d In c.Dependants
                If d.FirstName <> "" Or d.LastName <> "" Then
                    Dim s As String
                    s = d.FirstName & " " & d.LastName
                    returnValue.Add(Trim(s))
                End If
            Next
        End If

        Return returnValue
    End Function

    ''' <summary>
    ''' Passing True to Obsolete makes calls through this type a compile error. The throw still
    ''' covers calls made through a base-class reference.
    ''' </summary>
    <Obsolete("You cannot add/edit/delete clients using this object", True)>
    Public Overrides Function AddNew() As ContactName
        Throw New InvalidOperationException("Cannot add clients via this object")
    End Function

    <Obsolete("You cannot add/edit/delete clients using this object", True)>
    Public Overrides Sub Save()
        Throw New InvalidOperationException("Cannot modify clients via this object")
    End Sub

    <Obsolete("You cannot add/edit/delete clients using this object", True)>
    Public Overrides Sub Save(itm As ContactName)
        Throw New InvalidOperationException("Cannot modify clients via this object")
    End Sub

End Class
