' Wraps one ProjectBudget record and exposes its columns as typed properties, recording edits in
' HasChanged so callers can tell whether the record needs saving. Setting EmployeeID, WorkCodeID
' or Hours calls RefreshAmounts. Once both IDs are positive, RefreshAmounts re-runs the rate
' setters, which look the rates up and then write Cost and Dollars as Hours times rate. The begin
' and end dates fall back to assignment and project dates read through ScalarConnection whenever
' the record holds no date of its own.
Imports System.Data.SqlClient
Public Class BudgetInfo
    ''' <summary>
    ''' Declared without a type, so it is an Object holding False until a constructor or setter
    ''' assigns it.
    ''' </summary>
    Private _HasChanged = False
    Private _BudgetInfoTable As ProjectBudget
    Property BudgetInfoTable As ProjectBudget
        Get
            Return _BudgetInfoTable
        End Get
        Set(value As ProjectBudget)
            _BudgetInfoTable = value
        End Set
    End Property
    Property HasChanged As Boolean
        Get
            Return _HasChanged
        End Get
        Set(value As Boolean)
            _HasChanged = value
        End Set
    End Property
    ''' <summary>
    ''' A new record starts flagged as changed, so it counts as unsaved even if no property is set.
    ''' </summary>
    Public Sub New()
        IsActual = False
        _BudgetInfoTable = New ProjectBudget()
        _HasChanged = True
    End Sub
    ''' <summary>
    ''' Wrapping an existing record leaves HasChanged False until some setter flags it.
    ''' </summary>
    Public Sub New(tbl As ProjectBudget)
        IsActual = False
        _BudgetInfoTable = tbl
    End Sub
    Property ID As Integer
        Get
            Return nz(BudgetInfoTable.ProjectBudgetID, 0)
        End Get
        Set(value As Integer)
            BudgetInfoTable.ProjectBudgetID = value
        End Set
    End Property
    Property ProjectID As Integer
        Get
            Return nz(BudgetInfoTable.ProjectID, 0)
        End Get
        Set(value As Integer)
            BudgetInfoTable.ProjectID = value
        End Set
    End Property
    Property AssignmentID As Integer?
        Get
            Return nz(BudgetInfoTable.AssignmentID, 0)
        End Get
        Set(value As Integer?)
            _HasChanged = True
            ' The value must not be Nothing, because reading .Value on an empty Integer? throws.
            BudgetInfoTable.AssignmentID = value.Value
        End Set
    End Property
    ReadOnly Property AssignmentDesc As String
        Get
            Return GetAssignmentDesc(AssignmentID)
        End Get
    End Property
    Property EmployeeID As Integer?
        Get
            Return nz(BudgetInfoTable.EmployeeID, 0)
        End Get
        Set(value As Integer?)
            _HasChanged = True
            ' Changing the employee can change both rates, so the amounts are recomputed straight
            ' away.
            BudgetInfoTable.EmployeeID = value.Value
            RefreshAmounts()
        End Set
    End Property
    ReadOnly Property EmployeeName As String
        Get
            Return nz(GetStaffFullName(EmployeeID), "")
        End Get
    End Property
    Property WorkCodeID As Integer?
        Get
            Return nz(BudgetInfoTable.WorkCodeID, 0)
        End Get
        Set(value As Integer?)
            _HasChanged = True
            BudgetInfoTable.WorkCodeID = value.Value
            RefreshAmounts()
        End Set
    End Property
    ReadOnly Property WorkCodeDesc As String
        Get
            Return nz(GetWorkCodeDescription(WorkCodeID), "")
        End Get
    End Property
    Property Hours As Double
        Get
            Return nz(BudgetInfoTable.BudgetHours, 0)
        End Get
        Set(value As Double)
            _HasChanged = True
            BudgetInfoTable.BudgetHours = value
            RefreshAmounts()
        End Set
    End Property
    ''' <summary>
    ''' Unlike Cost, this setter lets an actual item keep the amount it is given even when the
    ''' employee and work code are known.
    ''' </summary>
    Property Dollars As Double
        Get
            Return nz(BudgetInfoTable.BudgetFee, 0)
        End Get
        Set(value As Double)
            _HasChanged = True
            If IsActual Then
                BudgetInfoTable.BudgetFee = value
            ElseIf WorkCodeID > 0 AndAlso EmployeeID > 0 Then
                BudgetInfoTable.BudgetFee = Hours * BillingRate
            Else
                BudgetInfoTable.BudgetFee = value
            End If
        End Set
    End Property
    Property Cost As Double
        Get
            Return nz(BudgetInfoTable.BudgetCost, 0)
        End Get
        Set(value As Double)
            _HasChanged = True
            ' The same override as Dollars, but applied whether or not the item is actual. A
            ' caller cannot store a cost that differs from Hours times StaffRate once both IDs are
            ' positive.
            If WorkCodeID > 0 AndAlso EmployeeID > 0 Then
                BudgetInfoTable.BudgetCost = Hours * StaffRate
            Else
                BudgetInfoTable.BudgetCost = value
            End If
        End Set
    End Property
    Property StaffRate As Double
        Get
            Return nz(BudgetInfoTable.StaffRate, 0)
        End Get
        Set(value As Double)
            ' The passed value is used only when the employee or work code is missing; otherwise
            ' the rate comes from FindStaffRate for this work code, employee and project.
            If WorkCodeID > 0 AndAlso EmployeeID > 0 Then
                BudgetInfoTable.StaffRate = FindStaffRate(WorkCodeID.Value, EmployeeID.Value, ProjectID)
            Else
                BudgetInfoTable.StaffRate = value
            End If
            ' Writing Cost here is what sets HasChanged for a rate change, since this setter does
            ' not flag it directly.
            Cost = Hours * BudgetInfoTable.StaffRate
        End Set
    End Property
    Property StaffRateString As String
        Get
            ' Formats as currency with two decimals in the current culture, which the setter
            ' parses back after StripNumber.
            Return StaffRate.ToString("c2")
        End Get
        Set(value As String)
            ' An empty or Nothing string clears the rate to 0, and that still flows through the
            ' StaffRate setter and so recomputes Cost.
            If nz(value, "") = "" Then
                StaffRate = 0
            Else
                StaffRate = Convert.ToDouble(StripNumber(value, False))
            End If
        End Set
    End Property
    Property BillingRate As Double
        Get
            Return nz(BudgetInfoTable.BillingRate, 0)
        End Get
        Set(value As Double)
            If WorkCodeID > 0 AndAlso EmployeeID > 0 Then
                Dim cID = 0
                ' The project's contact ID is read from tblProject so the billing rate lookup can
                ' include it; a missing contact is passed as 0.
                cID = nz(DLookup("fldProjectContactID", "tblProject", "fldProjectID = " & ProjectID), 0)

                BudgetInfoTable.BillingRate = FindBillingRate(WorkCodeID.Value, EmployeeID.Value, cID, ProjectID)
            Else
                BudgetInfoTable.BillingRate = value
            End If
            ' Recomputes the fee through the Dollars setter, so the IsActual rule there decides
            ' whether this product is actually stored.
            Dollars = Hours * BudgetInfoTable.BillingRate
        End Set
    End Property
    Property BillingRateString As String
        Get
            Return BillingRate.ToString("c2")
        End Get
        Set(value As String)
            If nz(value, "") = "" Then
                BillingRate = 0
            Else
                BillingRate = Convert.ToDouble(StripNumber(value, False))
            End If
        End Set
    End Property
    <Obsolete("Use IsActual to determine whether this is a budget item or an actual item wrapper.")>
    Property BudgetType As Integer
        Get
            Return nz(BudgetInfoTable.BudgetType, 0)
        End Get
        Set(value As Integer)
            _HasChanged = True
            BudgetInfoTable.BudgetType = value
        End Set
    End Property
    Property DueDate As Date
        Get
            Return nz(BudgetInfoTable.DueDate, New Date(1, 1, 1))
        End Get
        Set(value As Date)
            If value <> DueDate Then
                BudgetInfoTable.DueDate = value
                _HasChanged = True
            End If
        End Set
    End Property
    Property BeginDate As Date?
        Get
            ' A stored begin date always wins. The fallbacks run in order: this assignment's
            ' earliest begin date, then the project's first assignment date, then the project
            ' received date, and finally EndDate. Each fallback runs its own database query.
            If BudgetInfoTable.BeginDate IsNot Nothing Then
                Return BudgetInfoTable.BeginDate
            ElseIf AssignmentBeginDate <> NullDate Then
                Return AssignmentBeginDate
            ElseIf ProjectFirstAssignmentDate <> NullDate Then
                Return ProjectFirstAssignmentDate
            ElseIf ProjectReceivedDate <> NullDate Then
                Return ProjectReceivedDate
            ElseIf AssignmentBeginDate <> NullDate Then
                Return AssignmentBeginDate
            ElseIf ProjectFirstAssignmentDate <> NullDate Then
                Return ProjectFirstAssignmentDate
            ElseIf ProjectReceivedDate <> NullDate Then
                Return ProjectReceivedDate
            Else
                Return EndDate
            End If
        End Get
        Set(value As Date?)
            ' Compared with the value after fallbacks, so assigning the date the fallback already
            ' yields stores nothing and leaves HasChanged alone. A Nothing value makes the
            ' comparison Nothing, which If treats as False, so Nothing is never written.
            If value <> BeginDate Then
                BudgetInfoTable.BeginDate = value
                _HasChanged = True
            End If
        End Set
    End Property
    Property EndDate As Date?
        Get
            ' Fallback order: completion date of the last finished matching assignment, then
            ' project completed date, then promised date, then due date.
            If BudgetInfoTable.EndDate IsNot Nothing Then
                Return BudgetInfoTable.EndDate
            ElseIf LastAssignmentCompletedDate <> NullDate Then
                Return LastAssignmentCompletedDate
            ElseIf ProjectCompletedDate <> NullDate Then
                Return ProjectCompletedDate
            ElseIf ProjectPromisedDate <> NullDate Then
                Return ProjectPromisedDate
            Else
                Return ProjectDueDate
            End If
        End Get
        Set(value As Date?)
            If value <> EndDate Then
                BudgetInfoTable.EndDate = value
                _HasChanged = True
            End If
        End Set
    End Property
    ReadOnly Property ProjectAssignmentID As Integer
        Get
            Dim rtn = 0
            ' The count query guards the lookup, so the result is 0 when no status row matches
            ' this employee, assignment and project.
            If CInt(ScalarConnection.RunScalar(String.Format("SELECT COUNT(fldStatusID) FROM tblProjectStatus S INNER JOIN tblProjectStatusRelation R ON R.fldProjectStatusID = S.fldStatusID WHERE ISNULL(fldStatusEmployeeID, 0) = {0} AND ISNULL(fldStatusDescriptionID, 0) = {1} AND R.fldProjectID = {2}", EmployeeID, AssignmentID, ProjectID))) > 0 Then
                rtn = ScalarConnection.RunScalar(String.Format("SELECT fldStatusID FROM tblProjectStatus S INNER JOIN tblProjectStatusRelation R ON R.fldProjectStatusID = S.fldStatusID WHERE ISNULL(fldStatusEmployeeID, 0) = {0} AND ISNULL(fldStatusDescriptionID, 0) = {1} AND R.fldProjectID = {2}", EmployeeID, AssignmentID, ProjectID))
            End If
            Return rtn
        End Get
    End Property
    Private ReadOnly Property AssignmentBeginDate As Date
        Get
            ' Rows without a begin date are sorted as 12/31/2200, which puts them after any dated
            ' row. Ties are broken by begin time and then status ID.
            Return nz(ScalarConnection.RunScalar(String.Format("SELECT fldStatusBeginDate FROM tblProjectStatus S INNER JOIN tblProjectStatusRelation R ON R.fldProjectStatusID = S.fldStatusID WHERE ISNULL(fldStatusEmployeeID, 0) = {0} AND ISNULL(fldStatusDescriptionID, 0) = {1} AND R.fldProjectID = {2} ORDER BY ISNULL(fldStatusBeginDate, '12/31/2200'), fldStatusBeginTime, fldStatusID", EmployeeID, AssignmentID, ProjectID)), NullDate)
        End Get
    End Property
    Private ReadOnly Property ProjectFirstAssignmentDate As Date
        Get
            Return nz(ScalarConnection.RunScalar(String.Format("SELECT fldStatusBeginDate FROM tblProjectStatus S INNER JOIN tblProjectStatusRelation R ON R.fldProjectStatusID = S.fldStatusID WHERE R.fldProjectID = {0} ORDER BY ISNULL(fldStatusBeginDate, '12/31/2200'), fldStatusBeginTime, fldStatusID", ProjectID)), NullDate)
        End Get
    End Property
    Private ReadOnly Property ProjectReceivedDate As Date?
        Get
            Return nz(ScalarConnection.RunScalar(String.Format("SELECT fldProjectReceivedDate FROM tblProject WHERE fldProjectID = {0}", ProjectID)), NullDate)
        End Get
    End Property
    Private ReadOnly Property LastAssignmentCompletedDate As Date?
        Get
            Dim rtn = NullDate
            ' A date is read only when every matching status row is completed. For example, with
            ' two matching rows of which one is still open, the count is 1, NullDate is returned,
            ' and EndDate moves on to the project completed date.
            If CInt(ScalarConnection.RunScalar(String.Format("SELECT COUNT(fldStatusID) FROM tblProjectStatus S INNER JOIN tblProjectStatusRelation R ON R.fldProjectStatusID = S.fldStatusID WHERE R.fldProjectID = {0} AND ISNULL(fldStatusEmployeeID, 0) = {1} AND ISNULL(fldStatusDescriptionID, 0) = {2} AND ISNULL(fldStatusCompleted, 0) = 0", ProjectID, EmployeeID, AssignmentID))) = 0 Then
                ' Descending order puts the latest end date among the completed rows first.
                rtn = nz(ScalarConnection.RunScalar(String.Format("SELECT fldStatusEndDate FROM tblProjectStatus S INNER JOIN tblProjectStatusRelation R ON R.fldProjectStatusID = S.fldStatusID WHERE R.fldProjectID = {0} AND ISNULL(fldStatusEmployeeID, 0) = {1} AND ISNULL(fldStatusDescriptionID, 0) = {2} AND ISNULL(fldStatusCompleted, 0) = 1 ORDER BY fldStatusEndDate DESC", ProjectID, EmployeeID, AssignmentID)), NullDate)
            End If
            Return rtn
        End Get
    End Property
    Private ReadOnly Property ProjectCompletedDate As Date?
        Get
            Return GetProjectCompletedDate(ProjectID)
        End Get
    End Property
    Private ReadOnly Property ProjectPromisedDate As Date?
        Get
            Return GetProjectPromisedDate(ProjectID)
        End Get
    End Property
    Private ReadOnly Property ProjectDueDate As Date
        Get
            Return GetProjectDueDate(ProjectID)
        End Get
    End Property
    Private _IsActual As Boolean
    ''' <summary>
    ''' Both constructors set this to False, so a wrapper is a budget item unless the caller marks
    ''' it as actual.
    ''' </summary>
    Public Property IsActual As Boolean
        Get
            Return (_IsActual)
        End Get
        Set(value As Boolean)
            _IsActual = value
        End Set
    End Property
    ''' <summary>
    ''' Called by the EmployeeID, WorkCodeID and Hours setters so that the stored amounts follow the
    ''' current hours and rates.
    ''' </summary>
    Public Sub RefreshAmounts()
        If EmployeeID > 0 AndAlso WorkCodeID > 0 Then
            Dim cID As Integer = nz(DLookup("fldProjectContactID", "tblProject", "fldProjectID = " & ProjectID), 0)
            ' Assigning each rate to itself runs its setter, which fetches a fresh rate from the
            ' lookups because both IDs are positive here. The setter then rewrites Cost or
            ' Dollars.
            StaffRate = StaffRate
            BillingRate = BillingRate
        End If
        ' Runs even when the IDs are not both set, so the amounts still follow the stored rates.
        ' For example, with Hours changed from 10 to 12 and a billing rate of 95, Dollars becomes
        ' 1140 unless IsActual keeps the value passed in.
        Dollars = Hours * BillingRate
        Cost = Hours * StaffRate
    End Sub
End Class
