Imports System.Data.SqlClient

''' <summary>
''' A lightweight project record filled in by GetProjects. Most text properties query the database
''' again on every read from the stored IDs; only HasTimeCards keeps its result.
''' </summary>
Public Class ProjectLite

#Region "Properties"
    Private _ID As Integer
    Public Property ID() As Integer
        Get
            Return _ID
        End Get
        Set(value As Integer)
            _ID = value
        End Set
    End Property

    Private _Year As Integer
    Public Property Year() As Integer
        Get
            Return _Year

        End Get
        Set(value As Integer)
            _Year = value
        End Set
    End Property
    Private _DescriptionID As Integer
    Public Property DescriptionID() As Integer
        Get
            Return _DescriptionID
        End Get
        Set(value As Integer)
            _DescriptionID = value
        End Set
    End Property
    Private _ProjectMgrID As Integer
    Public Property ProjectMgrID() As Integer
        Get
            Return _ProjectMgrID
        End Get
        Set(value As Integer)
            _ProjectMgrID = value
        End Set
    End Property
    Private _ProjectLeadID As Integer
    Public Property ProjectLeadID() As Integer
        Get
            Return _ProjectLeadID
        End Get
        Set(value As Integer)
            _ProjectLeadID = value
        End Set
    End Property
    Private _CurrentStatusID As Integer
    Public Property CurrentStatusID() As Integer
        Get
            Return _CurrentStatusID
        End Get
        Set(value As Integer)
            _CurrentStatusID = value
        End Set
    End Property
    Private _CurrentStatusRepID As Integer
    Public Property CurrentStatusRepID() As Integer
        Get
            Return _CurrentStatusRepID
        End Get
        Set(value As Integer)
            _CurrentStatusRepID = value
        End Set
    End Property
    Private _StatusLocationID As Integer
    Public Property StatusLocationID() As Integer
        Get
            Return _StatusLocationID
        End Get
        Set(value As Integer)
            _StatusLocationID = value
        End Set
    End Property
    Private _ContactID As Integer
    Public Property ContactID() As Integer
        Get
            Return _ContactID
        End Get
        Set(value As Integer)
            _ContactID = value
        End Set
    End Property
    Private _DueDate As Nullable(Of Date)
    Public Property DueDate() As Nullable(Of Date)
        Get
            Return _DueDate
        End Get
        Set(value As Nullable(Of Date))
            _DueDate = value
        End Set
    End Property
    Private _ManageSelected As Boolean
    Public Property ManageSelected() As Boolean
        Get
            Return _ManageSelected
        End Get
        Set(value As Boolean)
            _ManageSelected = value
        End Set
    End Property
    ''' <summary>
    ''' Year.ToString is never empty for an Integer, so the text always starts with the year. For
    ''' example, Year 7, description "Audit" and alias "East" give "7 - Audit - East", and a zero
    ''' year still prints as "0 - Audit". Trim turns a Nothing alias into "", so no alias part is
    ''' added.
    ''' </summary>
    Public ReadOnly Property DisplayAs() As String
        Get
            Dim yearText = Trim(Year.ToString)
            Dim [alias] = Trim(ProjectAlias)
            Dim desc = Trim(GetProjectDescriptionByDescID(DescriptionID))
            Dim display = ""
            If yearText <> "" Then display = String.Format("{0} - {1}", yearText, desc)
            If [alias] <> "" Then display &= " - " & [alias]
            Return display
        End Get
    End Property
    Private _AccountMgrID As Integer
    Public Property AccountMgrID() As Integer
        Get
            Return _AccountMgrID
        End Get
        Set(value As Integer)
            _AccountMgrID = value
        End Set
    End Property
    Private _BillingMgrID As Integer
    Public Property BillingMgrID() As Integer
        Get
            Return _BillingMgrID
        End Get
        Set(value As Integer)
            _BillingMgrID = value
        End Set
    End Property
    Private _Completed As Boolean
    Public Property Completed() As Boolean
        Get
            Return _Completed
        End Get
        Set(value As Boolean)
            _Completed = value
        End Set
    End Property
    Private _CompletedDate As Nullable(Of Date)
    Public Property CompletedDate() As Nullable(Of Date)
        Get
            Return _CompletedDate
        End Get
        Set(value As Nullable(Of Date))
            _CompletedDate = value
        End Set
    End Property
    Private _Project1stExtension As Nullable(Of Date)
    Public Property Project1stExtension() As Nullable(Of Date)
        Get
            Return _Project1stExtension
        End Get
        Set(value As Nullable(Of Date))
            _Project1stExtension = value
        End Set
    End Property
    Private _Project2ndExtension As Nullable(Of Date)
    Public Property Project2ndExtension() As Nullable(Of Date)
        Get
            Return _Project2ndExtension
        End Get
        Set(value As Nullable(Of Date))
            _Project2ndExtension = value
        End Set
    End Property
    Private _ProjectAlias As String
    Public Property ProjectAlias() As String
        Get
            Return _ProjectAlias
        End Get
        Set(value As String)
            _ProjectAlias = value
        End Set
    End Property
    ''' <summary>
    ''' The getter looks up the name from ContactID on each read. The setter discards its value, so
    ''' assignments, including those from data binding, change nothing.
    ''' </summary>
    Public Property CompanyName() As String
        Get
            Return GetCompanyName(ContactID)
        End Get
        Set(value As String)
        End Set
    End Property
    Public Overridable ReadOnly Property ProjectDescNoYear() As String
        Get
            Return Trim(GetProjectDescriptionByDescID(DescriptionID))
        End Get
    End Property
    ''' <summary>
    ''' The account and billing manager names come from DataStoreRepository, while the project
    ''' manager and lead names below use GetStaffFirstInitialLastName.
    ''' </summary>
    Public ReadOnly Property BillingManagerFirstInitialLastName() As String
        Get
            Return DataStoreRepository.GetEmployeeFirstInitialLastName(BillingMgrID)
        End Get
    End Property
    Public ReadOnly Property AccountManagerFirstInitialLastName() As String
        Get
            Return DataStoreRepository.GetEmployeeFirstInitialLastName(AccountMgrID)
        End Get
    End Property
    Public Overridable ReadOnly Property ProjectManagerFirstInitialLastName() As String
        Get
            Return GetStaffFirstInitialLastName(ProjectMgrID)
        End Get
    End Property
    Public Overridable ReadOnly Property ProjectLeadFirstInitialLastName() As String
        Get
            Return GetStaffFirstInitialLastName(ProjectLeadID)
        End Get
    End Property
    ''' <summary>
    ''' Completed projects give "Complete". Otherwise the result depends on whether a current status
    ''' is set and whether matching assignable status rows exist for this project.
    ''' </summary>
    Public ReadOnly Property StatusDescription() As String
        Get
            If Completed Then
                Return "Complete"
            ElseIf Not Completed Then
                If CurrentStatusID <> 0 Then
                    ' Counts this project's assignable status rows for the current status
                    ' description that have a begin date set.
                    Dim sql = String.Format("SELECT COUNT(fldProjectStatusID) FROM tblProjectStatusRelation R INNER JOIN tblProjectStatus S ON S.fldStatusID = R.fldProjectStatusID WHERE fldProjectID = {0} AND fldStatusDescriptionID = {1} AND ISNULL(fldStatusBeginDate, '12/31/2400') <> '12/31/2400' AND CanAssign = 1", ID, CurrentStatusID)
                    Dim status = ""
                    Dim count As Integer = 0
                    Try
                        ' A failed count query is swallowed and leaves count at 0, which leads to
                        ' "No Current Status" for status IDs above 1.
                        count = ScalarConnection.RunScalar(sql, New SqlParameter() {})
                    Catch ex As Exception
                    End Try
                    ' A status ID of 1 or below gives "Unprocessed" whatever the count. For
                    ' example, status 3 with a count of 2 reads the description of status 3, while
                    ' status 3 with a count of 0 gives "No Current Status".
                    If CurrentStatusID > 1 Then
                        If count > 0 Then
                            sql = String.Format("SELECT fldProjectStatusDesc FROM valtblProjectStatuses WHERE fldProjectStatusDescID = {0}", CurrentStatusID)
                            status = ScalarConnection.RunScalar(sql, New SqlParameter() {})
                        Else
                            status = "No Current Status"
                        End If
                    Else
                        status = "Unprocessed"
                    End If
                    Return status
                ElseIf nz(DLookup("Count(fldID)", "tblProjectStatusRelation R INNER JOIN tblProjectStatus S ON S.fldStatusID = R.fldProjectStatusID", "CanAssign = 1 AND fldProjectID = " & ID), 0) > 0 Then
                    Return "No Current Status"
                Else
                    Return "Unprocessed"
                End If
            Else
                Return "Complete"
            End If
        End Get
    End Property
    ''' <summary>
    ''' Staff are reported only while a current status is set; the name comes from
    ''' CurrentStatusRepID.
    ''' </summary>
    Public ReadOnly Property AssignedStaff() As String
        Get
            If CurrentStatusID <> 0 Then
                Return GetStaffFirstInitialLastName(CurrentStatusRepID)
            Else
                Return ""
            End If
        End Get
    End Property
    ''' <summary>
    ''' The "d" format gives the short date pattern of the current culture; with no completed date
    ''' the text is empty.
    ''' </summary>
    Public ReadOnly Property CompletedDateString() As String
        Get
            If Not CompletedDate.HasValue Then
                Return ""
            Else
                Return CompletedDate.Value.ToString("d")
            End If
        End Get
    End Property
    ''' <summary>
    ''' Completed projects show their completed date text, which is empty when there is no date.
    ''' </summary>
    Public ReadOnly Property StatusLocation() As String
        Get
            If Not Completed Then
                If CurrentStatusID <> 0 Then
                    ' Picks the earliest open, assignable status with a begin date, ordered by
                    ' begin date, then end date, then status ID. The text is the employee name,
                    ' then the location if one exists, then the end date in style 101 if one
                    ' exists. CAST AS CHAR pads the value, which the Trim below removes.
                    Dim sql = String.Format("SELECT TOP 1 CASE ISNULL(L.fldLocationDesc,'') WHEN '' THEN  CASE ISNULL(S.fldStatusEndDate,'') WHEN '' THEN E.FirstInitialLastName Else E.FirstInitialLastName + ' - ' + CAST(CONVERT(VARCHAR(10), S.fldStatusEndDate, 101) AS CHAR) End Else CASE ISNULL(S.fldStatusEndDate,'') WHEN '' THEN E.FirstInitialLastName + ' - ' + ISNULL(L.fldLocationDesc,'') ELSE E.FirstInitialLastName + ' - ' + ISNULL(L.fldLocationDesc,'') + ' - ' + CAST(CONVERT(VARCHAR(10), S.fldStatusEndDate, 101) AS CHAR) End End FROM tblProjectStatusRelation R INNER JOIN tblProjectStatus S ON S.fldStatusID = R.fldProjectStatusID INNER JOIN valTblProjectStatuses PS ON PS.fldProjectStatusDescID = S.fldStatusDescriptionID LEFT JOIN valTblLocation L ON L.fldLocationID = S.fldStatusLocationID INNER JOIN tblEmployees E ON E.fldEmployeeID = S.fldStatusEmployeeID WHERE ISNULL(fldStatusCompleted, 0) = 0 AND CanAssign = 1 AND fldProjectID = {0} AND ISNULL(fldStatusBeginDate, '12/31/2400') <> '12/31/2400' ORDER BY ISNULL(fldStatusBeginDate, '12/31/2400'), fldStatusEndDate, fldStatusID", ID)
                    Dim location = ""
                    Try
                        location = ScalarConnection.RunScalar(sql, New SqlParameter() {})
                    Catch ex As Exception
                        ' The message box is shown only when DisableUI is off, but
                        ' HandleExceptionXML always receives the error, and the property then
                        ' returns "".
                        If Not DisableUI Then
                            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Error in Status Location")
                        End If
                        HandleExceptionXML(ex)
                    End Try
                    Return Trim(location)
                Else
                    Return ""
                End If
            Else
                Return CompletedDateString
            End If
        End Get
    End Property
    ''' <summary>
    ''' Private auto-properties act as a per-instance cache for the time card check.
    ''' </summary>
    Private Property _hasTimeCards As Boolean = False
    Private Property _checkedTC As Boolean = False
    ''' <summary>
    ''' The database is queried only on the first read. Time cards added later do not change the
    ''' answer until a new instance is created.
    ''' </summary>
    Public ReadOnly Property HasTimeCards() As Boolean
        Get
            If Not _checkedTC Then
                Dim criteria = String.Format("fldTimeCardProjectID = {0}", ID)
                _hasTimeCards = DLookup("Count(fldTimeCardID)", "tblTimeCard", criteria) > 0
                _checkedTC = True
            End If
            Return _hasTimeCards
        End Get
    End Property
#End Region

#Region "Constructor"
    Public Sub New()
    End Sub

#End Region

#Region "Methods"
    ''' <summary>
    ''' where is inserted into the SQL text as given; the default "1 = 1" matches every row. Super
    ''' users and super admins get projects across all companies, and everyone else only those whose
    ''' contact belongs to their company. callback, when given, receives each row's display text
    ''' before that row is added.
    ''' </summary>
    Public Shared Function GetProjects(ByVal callback As Action(Of String), Optional ByVal where As String = "1 = 1") As List(Of ProjectLite)
        Dim ret As New List(Of ProjectLite)
        Dim projTable As DataTable = Nothing
        ' The first record of the manager built for the current employee decides the scope. The
        ' Using block disposes the manager once the query has run.
        Using em As New EmployeeManager(GetEmployeeID)
            If em(0).SuperUser Or em(0).SuperAdmin Then
                ' The DueDate column prefers the second extension date when that flag is set,
                ' falling back to the first extension date and then the original date. For
                ' example, with the second flag set, no second date and a first date present, the
                ' first extension date is used.
                projTable = nz(DTable(String.Format("SELECT fldProjectID, fldProjectYear, fldProjectDescriptionID, fldProjectEmployeeID, 
				StaffInChargeID, fldProjectCurrentStatusID, fldCurrentStatusRepID, fldCurrentStatusLocationID, fldProjectContactID, fldProjectCompleteDate, 
				fldProjectCompleted, fldProject2ndExtentionDueDate, fldProject1stExtentionDueDate, fldProjectAlias, 
				CASE 
					WHEN fldProject2ndExtention = 1 THEN COALESCE(fldProject2ndExtentionDueDate, fldProject1stExtentionDueDate, fldProjectDueDate)
					WHEN fldProject1stExtention = 1 THEN COALESCE(fldProject1stExtentionDueDate, fldProjectDueDate)
					ELSE fldProjectDueDate
				END AS 'DueDate', 
				c.fldAssignedEmpID AS 'AccountManagerID', c.fldBillingManagerID AS 'BillingManagerID' FROM tblProject p left join tblContacts c on c.fldContactID = p.fldProjectContactID WHERE {0} Order By c.fldCompanyName, p.fldProjectCompleted, p.fldProjectDueDate", where)), Nothing)

            Else

                ' where is joined with AND, so callers with OR conditions must parenthesize them
                ' or they escape the company filter. Filtering on the left-joined contact row also
                ' drops projects that have no contact.
                projTable = nz(DTable(String.Format("SELECT fldProjectID, fldProjectYear, fldProjectDescriptionID, fldProjectEmployeeID, 
				StaffInChargeID, fldProjectCurrentStatusID, fldCurrentStatusRepID, fldCurrentStatusLocationID, fldProjectContactID, fldProjectCompleteDate, 
				fldProjectCompleted, fldProject2ndExtentionDueDate, fldProject1stExtentionDueDate, fldProjectAlias, 
				CASE 
					WHEN fldProject2ndExtention = 1 THEN COALESCE(fldProject2ndExtentionDueDate, fldProject1stExtentionDueDate, fldProjectDueDate)
					WHEN fldProject1stExtention = 1 THEN COALESCE(fldProject1stExtentionDueDate, fldProjectDueDate)
					ELSE fldProjectDueDate
				END AS 'DueDate', 
				c.fldAssignedEmpID AS 'AccountManagerID', c.fldBillingManagerID AS 'BillingManagerID' FROM tblProject p left join tblContacts c on c.fldContactID = p.fldProjectContactID WHERE c.fldCompanyID = {0} and {1} Order By c.fldCompanyName, p.fldProjectCompleted, p.fldProjectDueDate", em(0).CompanyID, where)), Nothing)
            End If
        End Using
        ' When the query yields Nothing, the list is returned empty, but FixCanAssign still runs.
        If projTable IsNot Nothing Then
            For Each dr As DataRow In projTable.Rows
                Dim _ID As Integer = nz(dr("fldProjectID"), 0)
                Dim _Year As Integer = nz(dr("fldProjectYear"), 0)
                Dim _DescriptionID As Integer = nz(dr("fldProjectDescriptionID"), 0)
                Dim _ProjectMgrID As Integer = nz(dr("fldProjectEmployeeID"), 0)
                Dim _ProjectLeadID As Integer = nz(dr("StaffInChargeID"), 0)
                Dim _CurrentStatusID As Integer = nz(dr("fldProjectCurrentStatusID"), 0)
                Dim _CurrentStatusRepID As Integer = nz(dr("fldCurrentStatusRepID"), 0)
                Dim _StatusLocationID As Integer = nz(dr("fldCurrentStatusLocationID"), 0)
                Dim _ContactID As Integer = nz(dr("fldProjectContactID"), 0)
                Dim _Completed As Boolean = nz(dr("fldProjectCompleted"), 0)
                Dim _DueDate As Nullable(Of Date) = nz(dr("DueDate"), NullDate)
                Dim _AccountMgrID As Integer = nz(dr("AccountManagerID"), 0)
                Dim _BillingMgrID As Integer = nz(dr("BillingManagerID"), 0)
                Dim _Project1stExtension As Nullable(Of Date) = nz(dr("fldProject1stExtentionDueDate"), NullDate)
                Dim _Project2ndExtension As Nullable(Of Date) = nz(dr("fldProject2ndExtentionDueDate"), NullDate)
                Dim _ProjectAlias As String = nz(dr("fldProjectAlias"), "")
                Dim _CompletedDate As Nullable(Of Date) = nz(dr("fldProjectCompleteDate"), NullDate)
                Dim [alias] = Trim(_ProjectAlias)
                Dim desc = Trim(GetProjectDescriptionByDescID(_DescriptionID))
                Dim display = ""
                ' Unlike DisplayAs, the year part is skipped when the year is zero. For example,
                ' year 0 with alias "East" gives " - East".
                If _Year <> 0 Then display = String.Format("{0} - {1}", _Year, desc)
                If [alias] <> "" Then display &= " - " & [alias]

                If Not callback Is Nothing Then callback(display)

                ' Only IDs and raw values are stored; the name and status texts are worked out
                ' later from these IDs when their properties are read.
                ret.Add(New ProjectLite() With {.ID = _ID, .Year = _Year, .DescriptionID = _DescriptionID, .ProjectMgrID = _ProjectMgrID, .ProjectLeadID = _ProjectLeadID, .CurrentStatusID = _CurrentStatusID,
                            .CurrentStatusRepID = _CurrentStatusRepID, .StatusLocationID = _StatusLocationID, .ContactID = _ContactID, .DueDate = _DueDate, .AccountMgrID = _AccountMgrID,
                            .BillingMgrID = _BillingMgrID, .Completed = _Completed, .Project1stExtension = _Project1stExtension, .Project2ndExtension = _Project2ndExtension, .ProjectAlias = _ProjectAlias})
            Next
        End If
        ' Runs on every call, after the list is built and the employee manager has been disposed,
        ' even when no rows were read.
        ProjectManager.FixCanAssign()
        Return ret
    End Function


#End Region

End Class
