' Wraps one tblTimeCard row as a change-tracked timecard. Each column is a property, and its
' setter keeps the dependent billing fields consistent. Setting the contact, employee, work code
' or project recalculates the invoice code, billable flag, billable rate and staff rate through
' lookups against company, contact and work-code tables. Setting start, end, actual or total time
' keeps those values and the billable time in step. Setters call each other, and the nested calls
' stop only because each setter returns early when the new value equals the stored one. Column
' setters mark HasChanged when they write, and the events report overlaps, zero totals and
' project-time changes.
Imports qbAPI = QuickBooks_Desktop_API.QuickBooks_Desktop.Classes
Imports QuickBooks_Desktop_API.QuickBooks_Desktop
Imports LinqLayer.DataExtensions

Public Class TimeCard
    Inherits ManagedDTO
    Implements IQbRefItem

    ''' <summary>
    ''' Raised by CheckForConflicts when another card of the same employee on the same date spans
    ''' this card's start or end.
    ''' </summary>
    Public Event ConflictDetected(ByRef tc As TimeCard)
    ''' <summary>
    ''' Raised by the TotalTime setter when a real change leaves the rounded total at 0.
    ''' </summary>
    Public Event ZeroTimeDetected(ByRef tc As TimeCard)
    ''' <summary>
    ''' Raised when the project changes, or when total or actual time changes while a project is
    ''' set. In the time setters it fires before the new value is stored, so a handler still reads
    ''' the old time.
    ''' </summary>
    Public Event ProjectTimeNeedsUpdated As EventHandler
#Region "Private Vars"
    ''' <summary>
    ''' True only for cards built with the parameterless constructor; exposed through IsNew.
    ''' </summary>
    Private _isnew As Boolean = False
    ''' <summary>
    ''' While true, a contact change keeps the current project instead of clearing it (see the
    ''' ContactID setter).
    ''' </summary>
    Private _TimeCardCreate As Boolean = False
    Private _TimeCardTable As tblTimeCard
    Private _NeedsProjectUpdate = False
    ''' <summary>
    ''' Holds the project the card had before its first project change; the ProjectID setter fills
    ''' it only while it is 0.
    ''' </summary>
    Private _OldProjectID As Integer = 0
    Private ManualBillable = False
    Private _Expenses As ExpenseLineItemManager
    Private _Mileage As MileageLineItemManager
    ''' <summary>
    ''' Cached billable expense plus mileage sum for ExpenseMileageAmount; -1 means it has not been
    ''' computed yet.
    ''' </summary>
    Private _expAmount As Double = -1
    ''' <summary>
    ''' Cache lifetime in milliseconds, so both expense sums are reused for up to 5 seconds.
    ''' </summary>
    Private _expTTL As Integer = 5000
    ''' <summary>
    ''' A timestamp far in the past, so the first read of each sum always recomputes.
    ''' </summary>
    Private _expChecked As DateTime = #1/1/1970#
    Private _expAmount2 As Double = -1
    Private _expChecked2 As DateTime = #1/1/1970#
    ''' <summary>
    ''' Previous project and assignment values used by the rollback methods; each setter saves the
    ''' old value here before overwriting it.
    ''' </summary>
    Dim lastProjectValue As Integer = 0
    Dim lastAssignmentValue As Integer = 0
    Public _otApiCreatedDate As DateTime = NullDate
    Public _otApiModifedDate As DateTime = NullDate
    Private _IsOTApiRequest As Boolean

    Public Property IsOTApiRequest As Boolean
        Get
            Return _IsOTApiRequest
        End Get
        Set(value As Boolean)
            _IsOTApiRequest = value
        End Set
    End Property

    Private _projReq As Boolean = False
    ''' <summary>
    ''' Decides whether this card's contact must have a project. It returns False with no contact.
    ''' Otherwise it follows the fldProjectRequire flag for OTMy.CompanyID. When
    ''' RequireProjectOnlyIfExists is also set, the requirement holds only if the contact has at
    ''' least one project, counting only uncompleted ones unless completed projects are shown. The
    ''' result is kept in _projReq and recomputed when _reqchecked is more than a minute old.
    ''' </summary>
    Private ReadOnly Property RequireProjects As Object
        Get
            If ContactID = 0 Then Return False
            If _reqchecked.AddMinutes(1) < Date.Now Then
                If nz(DLookup("fldProjectRequire", "tblMyCompanyInfo", "fldCompanyID = " & OTMy.CompanyID), False) Then
                    If nz(DLookup("RequireProjectOnlyIfExists", "tblMyCompanyInfo2", "fldCompanyID = " & OTMy.CompanyID), False) Then
                        Dim pc As Integer = 0
                        If Not nz(DLookup("fldTimeCardShowCompletedProjects", "tblMyCompanyInfo", "fldCompanyID = " & OTMy.CompanyID), False) Then
                            ' IsNull(fldProjectCompleted,0) = 0 counts projects with no completion
                            ' value as open.
                            pc = DCount("fldProjectID", "tblProject", String.Format("fldProjectContactID = {0} AND IsNull(fldProjectCompleted,0) = 0", ContactID))
                        Else
                            pc = DCount("fldProjectID", "tblProject", String.Format("fldProjectContactID = {0}", ContactID))
                        End If
                        If pc > 0 Then
                            _projReq = True
                        Else
                            _projReq = False
                        End If
                    Else
                        _projReq = True
                    End If
                Else
                    _projReq = False
                End If
            End If
            Return _projReq
        End Get
    End Property
    Private _reqchecked As Date = NullDate


#End Region
#Region "Public constructor"
    Private _invoiceNumber As String
    Private _acctMgrId As Integer = 0
    Private _billMgrId As Integer = 0
    ''' <summary>
    ''' Starts a new card for the employee returned by GetEmployeeID, dated today, with invoice code
    ''' 4 and creation stamps. HasChanged is set so the card counts as changed even if nothing else
    ''' is edited.
    ''' </summary>
    Public Sub New()
        _isnew = True
        Me.TimeCardTable = New tblTimeCard
        Me.HasChanged = True
        Dim eid As Integer = GetEmployeeID()
        TimeCardTable.fldTimeCardEmployeeID = eid
        ' The field already holds eid, so the EmployeeID setter sees no change and skips its
        ' billing and staff rate lookups.
        Me.EmployeeID = eid
        TimeCardTable.fldTimeCardDate = Date.Now.Date
        ' 4 is the invoice code this class uses for a card that is not invoiced, and the code
        ' BillCode reports as "U".
        TimeCardTable.fldTimeCardInvoiceCodeID = 4
        TimeCardTable.fldCreatedDate = Date.Now
        TimeCardTable.fldCreatedBy = eid
    End Sub
#End Region
#Region "Public property declarations"
    ''' <summary>
    ''' Exposes the row to the base class; assigning an object that is not a tblTimeCard throws
    ''' InvalidCastException from CType.
    ''' </summary>
    Public Overrides Property DataSource() As Object
        Get
            Return TimeCardTable
        End Get
        Set(ByVal value As Object)
            TimeCardTable = CType(value, tblTimeCard)
        End Set
    End Property
    Public Overrides ReadOnly Property Identity() As Integer
        Get
            Return TimeCardID
        End Get
    End Property
    Public ReadOnly Property IsNew() As Boolean
        Get
            Return _isnew
        End Get
    End Property
    Public Property TimeCardCreate As Boolean
        Get
            Return _TimeCardCreate
        End Get
        Set(value As Boolean)
            _TimeCardCreate = value
        End Set
    End Property
    ''' <summary>
    ''' Simple constructor creating a new timecard
    ''' </summary>
    Public Sub New(ByVal tcTable As tblTimeCard)
        TimeCardTable = tcTable
        If Not tcTable.fldTimeCardInvoiceCodeID.HasValue Then
            tcTable.fldTimeCardInvoiceCodeID = 4
            Me.HasChanged = True
        End If
        lastProjectValue = nz(Me.ProjectID, 0)
        lastAssignmentValue = nz(Me.ProjectStatusID, 0)
        Me.OldAssignmentID = nz(Me.ProjectStatusID, 0)
    End Sub
    Public Property OldProjectID As Integer
        Get
            Return _OldProjectID
        End Get
        Set(ByVal value As Integer)
            _OldProjectID = value
        End Set
    End Property
    ''' <summary>
    ''' Property for connecting to the database
    ''' </summary>
    Public Property TimeCardTable() As tblTimeCard
        Get
            Return _TimeCardTable
        End Get
        Set(ByVal value As tblTimeCard)
            _TimeCardTable = value
        End Set
    End Property
    ''' <summary>
    ''' Assigning this flag, to either value, also marks the card changed.
    ''' </summary>
    Public Property NeedsProjectUpdate As Boolean
        Get
            Return _NeedsProjectUpdate
        End Get
        Set(value As Boolean)
            _NeedsProjectUpdate = value
            HasChanged = True
        End Set
    End Property
    ''' <summary>
    ''' Get or set the TimecardID
    ''' </summary>
    Public Property TimeCardID() As Integer
        Get
            ' Reads 0 for a row that has no id yet; ExpenseItems, MileageItems and the expense
            ' sums treat 0 as an unsaved card.
            Return nz(_TimeCardTable.fldTimeCardID, 0)
        End Get
        Set(ByVal value As Integer)
            _TimeCardTable.fldTimeCardID = value
            Me.HasChanged = True
        End Set
    End Property
    ''' <summary>
    ''' Property get or set the reference ID
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Sybomyn for contact id</remarks>
    Public Property ReferenceID As Integer
        Get
            ' Alias for ContactID; assignments go through the ContactID setter's guards and
            ' recalculation.
            Return nz(ContactID, 0)
        End Get
        Set(value As Integer)
            ContactID = value
        End Set
    End Property
    ''' <summary>
    ''' Connect to the data through the classes and get or set the contact id for this instance
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ContactID() As Integer?
        Get
            ' Reads 0 rather than Nothing when the column is empty, so callers can test with > 0
            ' directly.
            Return nz(_TimeCardTable.fldTimeCardContactID, 0)
        End Get
        Set(ByVal value As Integer?)
            ' Nothing is treated as 0, and an invoiced card ignores contact changes entirely.
            If Not value.HasValue Then value = 0
            If Not Invoiced Then
                ' A card that already has a contact cannot be cleared back to none; such an
                ' assignment is dropped silently.
                If ContactID > 0 AndAlso value = 0 Then Exit Property
                If ContactID <> value Then
                    ' Unless TimeCardCreate is set, a new contact clears the project. ProjectID =
                    ' 0 goes through its setter, so the invoice code and NeedsProjectUpdate are
                    ' recalculated as well.
                    If TimeCardCreate = False Then
                        If ProjectID > 0 Then ProjectID = 0
                    End If
                    If _TimeCardTable.fldTimeCardContactID <> value Then
                        If TimeCardCreate = False Then ProjectID = 0
                        ' The status resets whenever the stored contact differs from the new one.
                        StatusID = 0
                    End If
                    ' Both settings are read for the new contact's company: whether projects are
                    ' required and whether completed projects are shown.
                    Dim rp As Boolean = nz(DLookup("fldProjectRequire", "tblMyCompanyInfo", "fldCompanyID = " & GetContactCompanyID(value)), False)
                    Dim sc As Boolean = nz(DLookup("fldTimeCardShowCompletedProjects", "tblMyCompanyInfo", "fldCompanyID= " & GetContactCompanyID(value)), False)
                    If rp Then
                        ' With projects required and AutoPopulateProjects on, a contact whose
                        ' ProjectManager (built with the show-completed setting) holds exactly one
                        ' project gets that project assigned. A contact with two projects leaves
                        ' ProjectID unchanged.
                        Using pm As New ProjectManager(value.Value, sc)
                            If pm.Count = 1 And nz(DLookup("AutoPopulateProjects", "tblMyCompanyInfo2", "fldCompanyID = " & GetContactCompanyID(value)), False) Then
                                '' Auto populate the project if only one project exists.
                                ProjectID = pm(0).ProjectID

                            End If
                        End Using
                    End If
                    ' The contact is stored only after the project work above, so the ProjectID
                    ' setter's invoice code was based on the old contact. The next lines recompute
                    ' code, rate and billable flag against the new contact.
                    _TimeCardTable.fldTimeCardContactID = value
                    ' Cleared so AcctMgrID and BillMgrID reload for the new contact.
                    _acctMgrId = 0
                    _billMgrId = 0
                    InvoiceCodeID = GetDefaultBillingCode(4, ContactID, WorkCodeID, ProjectID)
                    ' CalculateBillableRate keeps a nonzero current rate and looks up a new one
                    ' only when the rate is 0.
                    BillableRate = CalculateBillableRate()
                    Billable = WorkCodeIsBillable
                    HasChanged = True
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Computed on every read, unlike CompanyID, which caches its first result.
    ''' </summary>
    Public ReadOnly Property ContactCompanyID As Integer
        Get
            Return GetContactCompanyID(ContactID)
        End Get
    End Property
    Public Property InvoiceID() As Integer
        Get
            Return nz(_TimeCardTable.fldTimeCardInvoiceID, 0)
        End Get
        Set(ByVal value As Integer)
            ' A real change clears the cached InvoiceNumber. Setting 0 returns the card to the
            ' uninvoiced state: code 4 and all markups and overrides zeroed. Any nonzero invoice
            ' marks the card invoiced with code 1, which also sets BillCodeSelected.
            If InvoiceID <> value Then
                _invoiceNumber = ""
                _TimeCardTable.fldTimeCardInvoiceID = value
                HasChanged = True
                If value = 0 Then
                    Invoiced = False
                    InvoiceCodeID = 4
                    ' MarkUpDollars = 0 zeroes the override columns through its setter only when
                    ' markup dollars were nonzero; the explicit override resets below cover the
                    ' other case.
                    MarkUpDollars = 0
                    MarkUpHrs = 0
                    OverRideDollars = 0
                    OverRideHrs = 0
                Else
                    Invoiced = True
                    InvoiceCodeID = 1
                End If
            End If
        End Set
    End Property
    Public ReadOnly Property InvoiceNumber As String
        Get
            If InvoiceID <> 0 Then
                ' Looked up once per invoice id and cached until InvoiceID changes.
                If _invoiceNumber = "" Then _invoiceNumber = DLookup("fldInvoiceNumber", "tblInvoice", "fldInvoiceID = " & InvoiceID)
                Return _invoiceNumber
            Else
                Return ""
            End If
        End Get
    End Property
    ''' <summary>
    ''' Property to get or set the value of the employeeid on this record.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property EmployeeID() As Integer
        Get
            Return nz(_TimeCardTable.fldTimeCardEmployeeID, 0)
        End Get
        Set(ByVal value As Integer)
            ' Zero and the current id are ignored. The field is written first, so
            ' WorkCodeIsBillable and the rate lookups see the new employee. The billable rate
            ' becomes 0 when the work code is not billable for that employee.
            If Not value = 0 AndAlso Not value = EmployeeID Then
                _TimeCardTable.fldTimeCardEmployeeID = value
                Billable = WorkCodeIsBillable
                If Billable Then
                    BillableRate = FindBillingRate(WorkCodeID, value, ContactID, ProjectID)
                Else
                    BillableRate = 0
                End If
                StaffRate = FindStaffRate(WorkCodeID, value, ContactID, ProjectID)
                HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Property to get or set the value for this instance of Timecard's projectid 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ProjectID() As Integer?
        Get
            Return nz(_TimeCardTable.fldTimeCardProjectID, 0)
        End Get
        Set(ByVal value As Integer?)
            If Not value.HasValue Then value = 0
            If value <> ProjectID Then
                ' The previous project is saved for RollBackProjectChange. OldProjectID keeps the
                ' project held before the first change until something resets it to 0.
                lastProjectValue = nz(ProjectID, 0)
                If OldProjectID = 0 Then OldProjectID = nz(_TimeCardTable.fldTimeCardProjectID, 0)
                _TimeCardTable.fldTimeCardProjectID = value
                ' The default billing code takes the project as an input, so it is re-derived with
                ' the new value already stored.
                InvoiceCodeID = GetDefaultBillingCode(4, ContactID, WorkCodeID, ProjectID)

                RaiseEvent ProjectTimeNeedsUpdated(Me, EventArgs.Empty)
                ' Billability is rechecked only when the card is currently billable with a rate; a
                ' non-billable card stays non-billable after a project change.
                If Billable And BillableRate > 0 Then Billable = WorkCodeIsBillable

                HasChanged = True
                ' True only when moving to a real project; moving to 0 clears the flag.
                NeedsProjectUpdate = (value > 0)
            End If

        End Set
    End Property
    ''' <summary>
    ''' Property to get or set the workcodeid for this instance of the timecard
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property WorkCodeID() As Integer?
        Get
            Return nz(_TimeCardTable.fldTimeCardWorkCodeID, 0)
        End Get
        Set(ByVal value As Integer?)
            If Not value.HasValue Then value = 0

            ' Invoiced cards accept a new work code only when CanEditWorkCode is true, and an
            ' existing code can never be cleared to 0.
            If Not Invoiced OrElse CanEditWorkCode Then
                If WorkCodeID > 0 AndAlso value = 0 Then Exit Property
                If WorkCodeID <> value.Value Then
                    Dim tmpCode As Integer = WorkCodeID
                    _TimeCardTable.fldTimeCardWorkCodeID = value
                    ' The field is written first, so WorkCodeIsBillable and FindBillingRate read
                    ' the new code.
                    Billable = WorkCodeIsBillable
                    If Billable Then
                        BillableRate = FindBillingRate(value, EmployeeID, ContactID, ProjectID)
                    Else
                        BillableRate = 0

                    End If
                    InvoiceCodeID = GetDefaultBillingCode(4, ContactID, WorkCodeID, ProjectID)
                    ' When the employee has fldTimeCardInsertLongWorkCodeDescription set, the note
                    ' follows the work code. An empty note, or one still equal to the previous
                    ' code's non-empty long description, is replaced with the new code's long
                    ' description. A note the user has changed stays as it is.
                    If nz(DLookup("fldTimeCardInsertLongWorkCodeDescription", "tblEmployees", "fldEmployeeID = " & EmployeeID), False) Then
                        ' need to fill note with default text if neccessary
                        If Note = GetWorkCodeLongDescription(tmpCode) AndAlso GetWorkCodeLongDescription(tmpCode) <> "" Then
                            Note = GetWorkCodeLongDescription(value)
                        ElseIf Note = "" Then
                            Note = GetWorkCodeLongDescription(value)
                        End If
                    End If
                    HasChanged = True
                    NeedsProjectUpdate = (ProjectID > 0)
                End If
            End If

        End Set
    End Property
    ''' <summary>
    ''' Property to get or set the start time for this instance
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property StartTime() As DateTime?
        Get
            Return nz(_TimeCardTable.fldTimeCardStartTime, NullDate)
        End Get
        Set(ByVal value As DateTime?)
            ' Invoiced cards ignore this. When both ends are set and their span differs from
            ' ActualTime, ActualTime is set to the span, which also updates TotalTime and
            ' BillableTime. Each real change ends with a conflict check.
            If Not Invoiced Then
                If StartTime <> value Then
                    _TimeCardTable.fldTimeCardStartTime = value
                    ' Example: start 9:00 and end 10:30 give a span of 1.5 h. ActualTime becomes
                    ' 1.5, and its setter finds the whole-minute span already 1.5, so it leaves
                    ' EndTime alone and the chain stops.
                    If (StartTime <> NullDate AndAlso EndTime <> NullDate) AndAlso ActualTime <> EndTime.Value.Subtract(StartTime.Value).TotalHours Then
                        ActualTime = EndTime.Value.Subtract(StartTime.Value).TotalHours
                    End If
                    HasChanged = True
                    CheckForConflicts()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Property to Get or Set the end time for this instance
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property EndTime() As DateTime?
        Get
            Return nz(_TimeCardTable.fldTimeCardEndTime, NullDate)
        End Get
        Set(ByVal value As DateTime?)

            ' Mirrors the StartTime setter: invoiced cards ignore it, the span is synced into
            ' ActualTime, and each real change runs the conflict check.
            If Not Invoiced Then
                If EndTime <> value Then
                    _TimeCardTable.fldTimeCardEndTime = value
                    If (StartTime <> NullDate AndAlso EndTime <> NullDate) AndAlso ActualTime <> EndTime.Value.Subtract(StartTime.Value).TotalHours Then
                        ActualTime = EndTime.Value.Subtract(StartTime.Value).TotalHours

                    End If
                    HasChanged = True
                    CheckForConflicts()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' TotalTime
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TotalTime() As Double
        Get
            Return nz(_TimeCardTable.fldTimeCardTotalTime, 0)
        End Get
        Set(ByVal value As Double)
            If Not Invoiced Then
                Dim actualT As Double = value
                Dim rr As Integer = 0
                ' The company's RoundActualTime setting picks the rounding. 0 means none, 1 and 2
                ' go to Round_Up, and 3 to 6 round up to the next 5, 10, 15 or 30 minutes.
                Select Case nz(DLookup("RoundActualTime", "tblMyCompanyInfo2", "fldCompanyID = " & GetContactCompanyID(ContactID)), 0)
                    Case 0
                    Case 1
                        value = Round_Up(value, 1)
                    Case 2
                        value = Round_Up(value, 2)
                    Case 3
                        rr = 5
                    Case 4
                        rr = 10
                    Case 5
                        rr = 15
                    Case 6
                        rr = 30
                End Select
                If rr > 0 Then
                    ' Ceiling to a multiple of rr/60 hours. With 15 minutes, 1.1 h gives 1.1 /
                    ' 0.25 = 4.4, then 5, then 1.25 h; an exact 1.25 stays 1.25.
                    value = Math.Ceiling(value / (rr / 60)) * (rr / 60)
                End If
                ' If the rounded value equals the stored total, nothing else is updated, including
                ' the unrounded actual time.
                If value = Me.TotalTime Then Exit Property
                If ProjectID > 0 Then
                    RaiseEvent ProjectTimeNeedsUpdated(Me, EventArgs.Empty)
                End If
                _TimeCardTable.fldTimeCardTotalTime = value
                HasChanged = True
                If value = 0 Then
                    RaiseEvent ZeroTimeDetected(Me)

                End If
                ' The unrounded input is kept as actual time while the rounded value becomes the
                ' total. With 15-minute rounding, an input of 1.1 stores 1.1 actual and 1.25
                ' total.
                _TimeCardTable.TimeCardActualTime = actualT
                ' The stored start and end are then moved so their span matches the actual time.
                UpdateStartEndTimes()
                ' Billable time copies the unrounded ActualTime; the BillableTime setter then
                ' applies its own RoundBillableTime rule.
                If Billable Then
                    BillableTime = ActualTime
                Else
                    BillableTime = 0
                End If
                NeedsProjectUpdate = (ProjectID > 0)

            End If
        End Set
    End Property
    ''' <summary>
    ''' Property to get or set the actual time that should be billed before markups and adjustments
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ActualTime() As Double
        Get
            ' Falls back to TotalTime when the actual column is empty or 0, so a row without an
            ' actual value reports its total.
            Dim at As Double = nz(_TimeCardTable.TimeCardActualTime, 0)
            If Not _TimeCardTable.TimeCardActualTime.HasValue Or at = 0 Then
                at = TotalTime
            End If
            Return at
        End Get
        Set(ByVal value As Double)

            If Not Invoiced Then
                If ActualTime <> value Then
                    If nz(ProjectID, 0) > 0 Then
                        RaiseEvent ProjectTimeNeedsUpdated(Me, EventArgs.Empty)
                    End If
                    _TimeCardTable.TimeCardActualTime = value
                    ' Start and end are truncated to whole minutes before comparing, and if their
                    ' span differs the end moves to start plus the new value. Example: 9:00 to
                    ' 10:00 set to 1.5 gives a span of 1, which differs, so the end becomes 10:30;
                    ' the nested EndTime setter finds ActualTime already 1.5 and does not recurse.
                    If StartTime.HasValue And StartTime.Value <> NullDate And EndTime.HasValue And EndTime.Value <> NullDate Then
                        Dim st = New Date(StartTime.Value.Year, StartTime.Value.Month, StartTime.Value.Day, StartTime.Value.Hour, StartTime.Value.Minute, 0)
                        Dim et = New Date(EndTime.Value.Year, EndTime.Value.Month, EndTime.Value.Day, EndTime.Value.Hour, EndTime.Value.Minute, 0)
                        Dim etime = DateDiff(DateInterval.Minute, st, et) / 60
                        If value <> etime Then
                            EndTime = StartTime.Value.AddHours(value)
                        End If
                    End If
                    HasChanged = True
                    If Billable Then BillableTime = value
                    ' TotalTime is set last, so its rounding, zero-time event and start/end update
                    ' all see the new actual time.
                    TotalTime = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Property to get or set the timecard date
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TimeCardDate() As DateTime
        Get
            Return nz(_TimeCardTable.fldTimeCardDate, NullDate)
        End Get
        Set(ByVal value As DateTime)

            ' Values not after NullDate are ignored, and only the date part is stored.
            If value > NullDate Then
                If Not TimeCardDate = value Then
                    _TimeCardTable.fldTimeCardDate = value.Date
                    HasChanged = True
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Property to get or set the note 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Note() As String
        Get
            Return nz(_TimeCardTable.fldTimeCardNote, "")
        End Get
        Set(ByVal value As String)
            If value <> Note Then
                _TimeCardTable.fldTimeCardNote = value
                HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Property to get or set the hours that should be billed
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property BillableTime() As Double
        Get
            Return nz(_TimeCardTable.fldTimeCardBillableTime, 0)
        End Get
        Set(ByVal value As Double)
            Dim rr As Integer = 0
            ' Uses the company's RoundBillableTime setting with the same codes and arithmetic as
            ' TotalTime's rounding. With 30-minute rounding, 1.1 h gives 1.1 / 0.5 = 2.2, then 3,
            ' then 1.5 h.
            Select Case nz(DLookup("RoundBillableTime", "tblMyCompanyInfo2", "fldCompanyID = " & GetContactCompanyID(ContactID)), 0)
                Case 0
                Case 1
                    value = Round_Up(value, 1)
                Case 2
                    value = Round_Up(value, 2)
                Case 3
                    rr = 5
                Case 4
                    rr = 10
                Case 5
                    rr = 15
                Case 6
                    rr = 30
            End Select
            If rr > 0 Then
                value = Math.Ceiling(value / (rr / 60)) * (rr / 60)
            End If
            If value <> BillableTime Then
                _TimeCardTable.fldTimeCardBillableTime = value
                HasChanged = True
                NeedsProjectUpdate = (ProjectID > 0)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Property to get or set whether this object is billable to the client
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Billable() As Boolean
        Get

            Return nz(_TimeCardTable.fldTimeCardBillable, False)
        End Get
        Set(ByVal value As Boolean)
            If Not Billable = value Then
                _TimeCardTable.fldTimeCardBillable = value
                ' Turning billing on keeps the current rate, rounded to cents, when it matches the
                ' looked-up rate. Otherwise CalculateBillableRate keeps a nonzero rate or looks
                ' one up when it is 0. Billable time then becomes the total.
                If Billable Then
                    '' Process a billable row
                    Dim br As Double = Math.Round(BillableRate, 2)
                    If Math.Round(BillableRate, 2) <> Math.Round(FindBillingRate(WorkCodeID, EmployeeID, ContactID, ProjectID), 2) Then
                        br = CalculateBillableRate()

                    End If
                    ' Assigning the rate can re-enter this setter from BillableRate, but the flag
                    ' is already stored as true, so the nested call returns at once.
                    BillableRate = br
                    CalculateBillableTime()
                Else
                    ' Turning billing off zeroes billable time directly and the rate through its
                    ' setter.
                    _TimeCardTable.fldTimeCardBillableTime = 0
                    If BillableRate <> 0 Then
                        BillableRate = 0
                    End If
                    CalculateBillableTime()
                End If
                HasChanged = True

            End If
        End Set
    End Property
    ''' <summary>
    ''' Property to get or set the billable rate
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property BillableRate() As Double
        Get
            Return nz(_TimeCardTable.fldTimeCardBillableRate, 0)
        End Get
        Set(ByVal value As Double)
            ' The rate drives the flag. A rate of 0 makes the card non-billable and zeroes
            ' billable time. Any nonzero rate makes it billable and, if billable time is 0, fills
            ' it from TotalTime.
            If nz(value, 0) <> BillableRate Then
                ' Stored before Billable is changed, so the nested Billable setter sees the new
                ' rate and its own rate assignment changes nothing.
                _TimeCardTable.fldTimeCardBillableRate = value
                If BillableRate = 0 Then
                    Billable = False
                    '' Process a non-billable row
                    If BillableTime <> 0 Then
                        BillableTime = 0
                    End If
                Else
                    Billable = True
                    '' Process a billable row

                    If BillableTime = 0 AndAlso BillableTime <> TotalTime Then
                        BillableTime = TotalTime

                    End If

                End If
                HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Property to get or set the PayPeriod
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PayPeriod() As DateTime
        Get
            Return nz(_TimeCardTable.fldTimeCardPayPeriod, NullDate)
        End Get
        Set(ByVal value As DateTime)
            If value <> PayPeriod Then
                _TimeCardTable.fldTimeCardPayPeriod = value
                HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Invoice codes (InvoiceCodeID) whose cards never reach an invoice: the codes 2 and 3 that the
    ''' billing loads of TimeCardManager leave out.
    ''' </summary>
    Public Enum InvoiceCode
        NEVER = 2
        RETAINER = 3
    End Enum

    Public Property InvoiceCodeID As Integer
        Get
            Return nz(_TimeCardTable.fldTimeCardInvoiceCodeID, 0)
        End Get
        Set(value As Integer)
            ' Selecting code 1 also sets BillCodeSelected, which writes 1 again through this
            ' setter and to the field; both are no-ops once the field holds 1.
            If Not value = InvoiceCodeID Then
                _TimeCardTable.fldTimeCardInvoiceCodeID = value
                If value = 1 Then BillCodeSelected = True
                HasChanged = True
            End If
        End Set
    End Property
    Public Property Invoiced() As Boolean
        Get
            ' When true, the contact, start, end, total and actual time setters and UpdateBillable
            ' change nothing, and WorkCodeID needs CanEditWorkCode.
            Return nz(_TimeCardTable.fldTimeCardInvoiced, False)
        End Get
        Set(ByVal value As Boolean)

            If Not Invoiced = value Then
                _TimeCardTable.fldTimeCardInvoiced = value

                HasChanged = True
            End If
        End Set
    End Property
    Public Property MarkUpHrs As Double
        Get
            Return nz(_TimeCardTable.fldTimeCardMarkUpHrs, 0)
        End Get
        Set(ByVal value As Double)
            ' A markup replaces any override: override dollars and hours are zeroed and the
            ' override date stamped. Markup dollars are then derived from hours at the current
            ' rate, rounded to cents away from zero; 0.5 h at 125.25 gives 62.625, stored as
            ' 62.63.
            If MarkUpHrs <> value Then
                _TimeCardTable.OverrideDollars = 0
                _TimeCardTable.OverrideHrs = 0
                _TimeCardTable.fldTimeCardMarkUpHrs = value
                _TimeCardTable.fldOverRideDate = Date.Now
                _TimeCardTable.fldTimeCardMarkUpDollars = Math.Round(MarkUpHrs * BillableRate, 2, MidpointRounding.AwayFromZero)
                HasChanged = True
            End If
        End Set
    End Property
    Public Property MarkUpDollars As Double
        Get
            Return Math.Round(nz(_TimeCardTable.fldTimeCardMarkUpDollars, 0), 2)
        End Get
        Set(ByVal value As Double)
            ' Dollars are rounded to cents first and drive the hours: 50.00 at a rate of 200 gives
            ' 0.25 h, and a rate of 0 gives 0 h instead of dividing by zero.
            value = Math.Round(value, 2)

            If Not MarkUpDollars = value Then
                _TimeCardTable.OverrideDollars = 0
                _TimeCardTable.OverrideHrs = 0
                _TimeCardTable.fldTimeCardMarkUpDollars = value
                _TimeCardTable.fldOverRideDate = Date.Now
                If BillableRate = 0 Then
                    TimeCardTable.fldTimeCardMarkUpHrs = 0
                Else
                    TimeCardTable.fldTimeCardMarkUpHrs = MarkUpDollars / BillableRate
                End If
                HasChanged = True
            End If
        End Set
    End Property
    Public Property Expense As Boolean
        Get
            Return nz(_TimeCardTable.fldTimeCardExpense, False)
        End Get
        Set(ByVal value As Boolean)
            If Not Expense = value Then
                _TimeCardTable.fldTimeCardExpense = value

                HasChanged = True
            End If
        End Set
    End Property
    Public Property Mileage As Boolean
        Get
            ' Reads the mileage table on every access: true when the fldTCMileageTotal lookup for
            ' a billable mileage row of this card exceeds 0.
            Return nz(DLookup("fldTCMileageTotal", "tblTimeCardMileage", "IsNull(fldTCMileageBillable,0) <> 0 AND fldTCMileageTimeCardID = " & TimeCardID), 0) > 0
        End Get
        Set(ByVal value As Boolean)
            If Not Mileage = value Then
                _TimeCardTable.fldTimeCardMileage = value

                HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Property to get or set the status at this object
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property StatusID() As Integer?
        Get
            Return nz(_TimeCardTable.fldStatusID, 0)
        End Get
        Set(ByVal value As Integer?)
            If Not StatusID = value Then

                _TimeCardTable.fldStatusID = value

                HasChanged = True
            End If
        End Set
    End Property
    Public Property ProjectStatusID() As Integer?
        Get
            Return nz(_TimeCardTable.fldProjectStatusID, 0)
        End Get
        Set(ByVal value As Integer?)
            ' The old value is saved for RollBackAssignmentChange. For a non-null status, its
            ' description id is looked up. If that description defines a default work code and the
            ' card has none yet, the work code is set to it through the full WorkCodeID setter.
            If Not ProjectStatusID = value Then
                lastAssignmentValue = nz(ProjectStatusID, 0)
                _TimeCardTable.fldProjectStatusID = value


                HasChanged = True
                Dim sid As Integer

                If value.HasValue Then
                    sid = nz(DLookup("fldStatusDescriptionID", "tblProjectStatus", "fldStatusID = " & value.Value), 0)

                    If nz(DLookup("fldDefaultStatusWorkCodeID", "valTblProjectStatuses", "fldProjectStatusDescID = " & sid), 0) > 0 AndAlso WorkCodeID = 0 Then
                        WorkCodeID = nz(DLookup("fldDefaultStatusWorkCodeID", "valTblProjectStatuses", "fldProjectStatusDescID = " & sid), 0)
                    End If
                End If

            End If
        End Set
    End Property
    ''' <summary>
    ''' Property to get or set the list of items that were used to create this instance
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TimeCardSource() As Integer
        Get
            Return nz(_TimeCardTable.fldTimeCardSource, 0)
        End Get
        Set(ByVal value As Integer)
            If Not TimeCardSource = value Then
                _TimeCardTable.fldTimeCardSource = value

                HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Property to get or set the id of the item from the TimeCardSource list
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TimeCardSourceID() As Integer
        Get
            Return nz(_TimeCardTable.fldTimeCardSourceID, 0)
        End Get
        Set(ByVal value As Integer)
            If Not TimeCardSourceID = value Then
                _TimeCardTable.fldTimeCardSourceID = value

                HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Property to get the staff cost
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property StaffCost() As Double
        Get
            Return nz(_TimeCardTable.fldTimeCardStaffCost, 0)
        End Get
        Set(ByVal value As Double)
            If Not StaffCost = value Then
                _TimeCardTable.fldTimeCardStaffCost = value

                HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Property to get or set the date this instance of a timecard was created 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CreatedDate() As DateTime
        Get
            Return nz(_TimeCardTable.fldCreatedDate, NullDate)
        End Get
        Set(ByVal value As DateTime)
            _TimeCardTable.fldCreatedDate = value

            HasChanged = True
        End Set
    End Property
    ''' <summary>
    ''' Property to get or set the id of the employee who created this instance of timecard
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CreatedBy() As Integer
        Get
            Return nz(_TimeCardTable.fldCreatedBy, 0)
        End Get
        Set(ByVal value As Integer)
            If Not CreatedBy = value Then
                _TimeCardTable.fldCreatedBy = value

                HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Property to get or set the date this instance was last modified
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ModifiedDate() As DateTime
        Get
            Return nz(_TimeCardTable.fldModifiedDate, NullDate)
        End Get
        Set(ByVal value As DateTime)
            If value <> ModifiedDate Then
                _TimeCardTable.fldModifiedDate = value

                HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Property to get or set the instance's modifier
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ModifiedBy() As Integer
        Get
            Return nz(_TimeCardTable.fldModifiedBy, 0)
        End Get
        Set(ByVal value As Integer)
            If Not value = ModifiedBy Then
                _TimeCardTable.fldModifiedBy = value

                HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Property to get or set the staff rate for the employee stored
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property StaffRate() As Double
        Get
            ' When the column is empty, the employee's burden from GetEmployeeBurden is reported.
            ' The setter writes whenever the column is empty, even if the value equals that
            ' fallback.
            Return nz(_TimeCardTable.fldTimeCardStaffRate, GetEmployeeBurden(EmployeeID))
        End Get
        Set(ByVal value As Double)
            If Not _TimeCardTable.fldTimeCardStaffRate.HasValue OrElse _TimeCardTable.fldTimeCardStaffRate <> value Then
                _TimeCardTable.fldTimeCardStaffRate = value
                HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Property to get or set the eventstatusid of the tc
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property EventStatusID() As Integer
        Get
            Return nz(_TimeCardTable.fldEventStatusID, 0)
        End Get
        Set(ByVal value As Integer)
            If Not EventStatusID = value Then
                _TimeCardTable.fldEventStatusID = value

                HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Property to lookup if an item is taxable or not
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsTaxable As Boolean
        Get
            Return nz(DLookup("fldIsTaxable", "valtblWorkCodes", "fldWorkCodeID = " & WorkCodeID), False)
        End Get
    End Property
    ''' <summary>
    ''' Property to get or set a readable date string
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DateString() As String
        Get
            Return TimeCardDate.ToShortDateString
        End Get
        Set(ByVal value As String)
            ' Text that Date.Parse rejects is ignored and the date stays unchanged; a parsed value
            ' still passes the TimeCardDate setter's NullDate check.
            Try
                TimeCardDate = Date.Parse(value)
            Catch ex As Exception

            End Try
        End Set
    End Property
    ''' <summary>
    ''' Property to get or set a readable start time
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property StartTimeString As String
        Get
            ' Empty for an unset start, otherwise the time in the current culture's short format.
            Dim t As Date = nz(_TimeCardTable.fldTimeCardStartTime, NullDate)
            If t = NullDate Then Return ""
            Return t.ToShortTimeString
        End Get
        Set(ByVal value As String)
            Try
                ' An empty string clears the start time, and a string that ValidateTime rejects
                ' changes nothing.
                If value = "" Then StartTime = Nothing : Exit Property

                Dim t As Date = NullDate
                If ValidateTime(value, t) Then
                    StartTime = t
                    ' With both ends set, TotalTime is also recomputed from the whole-minute span
                    ' rounded to two places: 9:00 to 10:20 gives 80 / 60 = 1.333, stored as 1.33 h
                    ' before TotalTime's own rounding rule applies.
                    If EndTime <> NullDate Then
                        TotalTime = Math.Round(DateDiff(DateInterval.Minute, Me.StartTime.Value, Me.EndTime.Value) / 60, 2)
                    End If
                End If
            Catch ex As Exception
                ' Errors are shown in a message box unless DisableUI is set, and are always passed
                ' to HandleExceptionXML.
                If Not DisableUI Then MsgBox(ex.Message)
                HandleExceptionXML(ex)
            End Try

        End Set
    End Property
    ''' <summary>
    ''' Property to get or set a readable end time
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property EndTimeString As String
        Get
            Dim t As Date = nz(_TimeCardTable.fldTimeCardEndTime, NullDate)
            If t = NullDate Then Return ""
            Return t.ToShortTimeString
        End Get
        Set(ByVal value As String)
            Try
                If value = "" Then EndTime = Nothing : Exit Property

                Dim t As Date = NullDate
                If ValidateTime(value, t) Then
                    EndTime = t
                    If StartTime <> NullDate Then
                        ' If the parsed end is before the start, a morning end is first moved 12
                        ' hours later, so 3:00 against a 1:00 PM start becomes 3:00 PM. If that is
                        ' still before the start, or the end was already afternoon, start and end
                        ' are swapped.
                        If EndTime < StartTime Then
                            If EndTime.Value.Hour < 12 Then

                                EndTime = EndTime.Value.AddHours(12)
                                If EndTime < StartTime Then
                                    Dim sst = StartTime
                                    StartTime = EndTime
                                    EndTime = sst
                                End If
                            Else
                                Dim est = StartTime
                                StartTime = EndTime
                                EndTime = est

                            End If

                        End If

                        ' After any reordering, actual time is resynced to the final span.
                        If (StartTime <> NullDate AndAlso EndTime <> NullDate) AndAlso ActualTime <> EndTime.Value.Subtract(StartTime.Value).TotalHours Then
                            ActualTime = EndTime.Value.Subtract(StartTime.Value).TotalHours

                        End If
                    End If
                End If
            Catch ex As Exception
                If Not DisableUI Then MsgBox(ex.Message)
                HandleExceptionXML(ex)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Property to get the amount that can be billed to the client
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property BillableAmount As Double
        Get
            ' Rate times billable time, rounded to cents away from zero, plus markup dollars: 1.25
            ' h at 150 with a 20.00 markup gives 187.50 + 20.00 = 207.50. Non-billable cards
            ' report 0, markup included.
            If Not Billable Then Return 0
            Return Math.Round(BillableRate * BillableTime, 2, MidpointRounding.AwayFromZero) + MarkUpDollars
        End Get
    End Property
    Public ReadOnly Property BillableAmountWithoutMarkupDollars As Double
        Get

            If Not Billable Then Return 0
            Return Math.Round(BillableRate * BillableTime, 2, MidpointRounding.AwayFromZero)
        End Get
    End Property
    Public ReadOnly Property BillableAmountPlusOverRide As Double
        Get
            ' Override dollars are added outside the Billable check, so a non-billable card still
            ' reports its override here.
            Return Math.Round(BillableAmount + OverRideDollars, 2, MidpointRounding.AwayFromZero)
        End Get
    End Property
    Public ReadOnly Property ExpenseOrMileage As String
        Get
            ' Builds "E", "M" or "E\M" from the expense flag and the mileage lookup.
            Dim tmp As String = ""
            If Expense Then tmp = tmp & "E"
            If Mileage Then
                If Expense Then tmp = tmp & "\"
                tmp = tmp & "M"
            End If
            Return tmp
        End Get
    End Property
#End Region
    ''' <summary>
    ''' Property to get or set the company name for this instance's contact
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ContactNameString() As String
        Get
            Return GetCompanyName(ContactID)
        End Get
        Set(ByVal value As String)
            ' GetContactID's result is applied only when positive, so an unknown name leaves the
            ' contact unchanged.
            Dim r As String = GetContactID(value)
            If r > 0 Then ContactID = r
        End Set
    End Property
    ''' <summary>
    ''' Property to get the accountnumber for this instance's contact
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property AccountNumberString() As String
        Get
            ' A contact of 0 yields an empty account number without calling DataStoreRepository.
            If ContactID.HasValue Then
                If ContactID.Value > 0 Then Return DataStoreRepository.GetAccountNumber(ContactID.Value)
            End If
            Return ""
        End Get
    End Property
    ''' <summary>
    ''' Property to get the projects displayas from the project manager for this instance of the timecard
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ProjectDescription() As String
        Get
            Return nz(GetProjectDisplayAs(ProjectID), String.Empty)
        End Get
    End Property
    ''' <summary>
    ''' Property to get the workcode description for this instance from the valtblWorkCode table
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property WorkCodeDescription() As String
        Get
            Return GetWorkCodeDescription(WorkCodeID)
        End Get
    End Property
    ''' <summary>
    ''' Property to get the workcodenumeric of this instance.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property WorkCodeNumericString() As String
        Get
            Return GetWorkCodeNumeric(WorkCodeID)
        End Get
    End Property
    ''' <summary>
    ''' Property to get the workcode group for this instance.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property WorkCodeGroupDescription() As String
        Get
            ' Cards whose work code has no group get "ZZZZZZZZZZ", which places them after named
            ' groups in WorkCodeGroupDescriptionSort.
            Dim wgID As Integer = nz(DLookup("fldWorkCodeGroupID", "tblWorkCodeGroupRelationships", "fldWorkCodeID = " & WorkCodeID), 0)
            If wgID > 0 Then
                Return GetWorkCodeGroupDescription(wgID)
            Else
                Return "ZZZZZZZZZZ"

            End If
        End Get
    End Property
    ''' <summary>
    ''' Property to get a sortable work code group/code description
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property WorkCodeGroupDescriptionSort() As String
        Get
            Return WorkCodeGroupDescription & WorkCodeDescription
        End Get
    End Property
    ''' <summary>
    ''' Property returning the string name for the employee.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property EmployeeNameString() As String
        Get
            Return GetStaffFullName(EmployeeID)
        End Get
    End Property
    ''' <summary>
    ''' Property returning the string of initials for this instance of the employee
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property EmployeeInitials() As String
        Get
            Return GetStaffInitials(EmployeeID)
        End Get
    End Property
    ''' <summary>
    ''' Property returning the sum of various billable times.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property BillableTimeWithMarkups() As Double
        Get
            Return BillableTime + MarkUpHrs
        End Get
    End Property
    ''' <summary>
    ''' Property to reference the expenselineitem manager for this instance
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ExpenseItems() As ExpenseLineItemManager
        Get
            ' Created lazily on the first read and then reused. An unsaved card (TimeCardID 0)
            ' gets Nothing, so callers must handle that.
            If _Expenses Is Nothing Then
                If Not TimeCardID = 0 Then _Expenses = New ExpenseLineItemManager(Me) : Return _Expenses Else Return Nothing
            End If
            Return _Expenses
        End Get
        Set(ByVal value As ExpenseLineItemManager)
            _Expenses = value
        End Set
    End Property
    ''' <summary>
    ''' Property to reference the mileagelineitem manager for this instance
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MileageItems() As MileageLineItemManager
        Get
            If _Mileage Is Nothing Then
                ' Same lazy rule as ExpenseItems, but this manager is keyed by TimeCardID with the
                ' TimeCard id type rather than by the card object.
                If Not TimeCardID = 0 Then _Mileage = New MileageLineItemManager(TimeCardID, MileageLineItemManager.ItemIDType.TimeCard) : Return _Mileage Else Return Nothing
            End If
            Return _Mileage
        End Get
        Set(ByVal value As MileageLineItemManager)
            _Mileage = value
        End Set
    End Property
#Region "Used in reporting"
    ''' <summary>
    ''' Get or set the BillCode for this instance of the timecard. now references the invoice codes table.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Used in reporting</remarks>
    Public Property BillCode() As Char
        Get
            ' Maps invoice codes 1 to 7 to single letters, and any other code reads as "U". The
            ' setter maps the letters back and sends an unknown letter to code 4.
            Select Case InvoiceCodeID
                Case 1
                    Return "B"
                Case 2
                    Return "X"
                Case 3
                    Return "N"
                Case 4
                    Return "U"
                Case 5
                    Return "F"
                Case 6
                    Return "P"
                Case 7
                    Return "R"
                Case Else
                    Return "U"
            End Select
        End Get
        Set(ByVal value As Char)
            Select Case value
                Case "B"
                    InvoiceCodeID = 1
                Case "X"
                    InvoiceCodeID = 2
                Case "N"
                    InvoiceCodeID = 3
                Case "U"
                    InvoiceCodeID = 4
                Case "F"
                    InvoiceCodeID = 5
                Case "P"
                    InvoiceCodeID = 6
                Case "R"
                    InvoiceCodeID = 7
                Case Else
                    InvoiceCodeID = 4
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Property returning the string description of the project status for this instance
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property AssignmentDescription() As String
        Get
            ' Joins the assignment's status row to its description, or returns "" when no
            ' assignment is set.
            If ProjectStatusID > 0 Then
                Return DLookup("IsNull(vps.fldProjectStatusDesc, '')", "tblProjectStatus ps INNER JOIN valtblProjectStatuses vps ON ps.fldStatusDescriptionID = vps.fldProjectStatusDescID", "ps.fldStatusID = " & ProjectStatusID)
            Else
                Return ""
            End If
        End Get
    End Property
    ''' <summary>
    ''' Used to export payroll Exportmanger
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LineItemID As Integer
        Get
            Return nz(TimeCardTable.LineItemID, 0)
        End Get
        Set(value As Integer)
            If LineItemID <> value Then
                TimeCardTable.LineItemID = value
                HasChanged = True
            End If
        End Set
    End Property

#End Region
    ''' <summary>
    ''' Property to get the sum of all the billable expenses and mileage items in the tc
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ExpenseMileageAmount() As Double
        Get
            ' Unsaved cards return 0. Otherwise the sum is recomputed when older than _expTTL:
            ' billable expense amounts plus their markup, plus billable mileage amounts. The
            ' result is rounded to cents away from zero.
            If TimeCardID = 0 Then Return 0
            If _expAmount < 0 OrElse _expChecked.AddMilliseconds(_expTTL) < Date.Now Then
                _expAmount = (ExpenseItems.Where(Function(x) x.Billable).Sum(Function(x) CDbl(x.Amount) + x.MarkupAmount) +
                    MileageItems.Where(Function(x) x.Billable).Sum(Function(x) x.Amount))
                _expChecked = Date.Now
            End If
            Return Math.Round(_expAmount, 2, MidpointRounding.AwayFromZero)
        End Get
    End Property
    ''' <summary>
    ''' Property to get the sum of the billable or reimbursable expenses and mileage items in the tc
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Markup billiable or reimbursable, replicating how it worked in timecardeditor for a subid</remarks>
    Public ReadOnly Property ExpenseMileageAmount2() As Double
        Get
            ' Same cache scheme with its own timestamp, but it includes items that are billable or
            ' reimbursable and returns the sum unrounded.
            If TimeCardID = 0 Then Return 0
            If _expAmount2 < 0 OrElse _expChecked2.AddMilliseconds(_expTTL) < Date.Now Then
                _expAmount2 = (ExpenseItems.Where(Function(x) x.Billable Or x.Reimburse).Sum(Function(x) CDbl(x.Amount) + x.MarkupAmount) +
                    MileageItems.Where(Function(x) x.Billable Or x.Reimbursable).Sum(Function(x) x.Amount))
                _expChecked2 = Date.Now
            End If
            Return _expAmount2
        End Get
    End Property
    ''' <summary>
    ''' Property to get the estimated cost of this timecard
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ExpenseMileageEstimage()
        Get
            ' Recomputes the billable sum on every read with no cache, and returns 0 when either
            ' manager is Nothing, which includes unsaved cards.
            If ExpenseItems IsNot Nothing AndAlso MileageItems IsNot Nothing Then
                Return ExpenseItems.Where(Function(x) x.Billable).Sum(Function(x) CDbl(x.Amount) + x.MarkupAmount) +
                MileageItems.Where(Function(x) x.Billable).Sum(Function(x) x.Amount)
            Else
                Return 0
            End If
        End Get
    End Property
    ''' <summary>
    ''' Property to get the amount of non-billable time on this timecard.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property NonBillableTime() As Double
        Get
            ' Can be negative when billable rounding goes up further than total rounding; for
            ' example, a total of 1.1 with billable time rounded to 1.25 gives -0.15.
            Return TotalTime - BillableTime
        End Get
    End Property
    ''' <summary>
    ''' Property to get or set the billcode for this instance of the timecard. Now by invoicecodeid and references invoicecodes
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>fldTimeCardInvoiceCodeID</remarks>
    Public Property BillCodeSelected() As Boolean
        Get
            Return InvoiceCodeID = 1
        End Get
        Set(ByVal value As Boolean)
            ' True forces invoice code 1. False replaces the code with GetDefaultBillingCode for
            ' the current contact, work code and project. The field is written both through
            ' InvoiceCodeID and directly.
            If InvoiceCodeID = 1 Or InvoiceCodeID = 4 Then
                If value Then
                    InvoiceCodeID = 1
                    _TimeCardTable.fldTimeCardInvoiceCodeID = 1
                Else
                    InvoiceCodeID = GetDefaultBillingCode(4, ContactID, WorkCodeID, ProjectID)
                    _TimeCardTable.fldTimeCardInvoiceCodeID = GetDefaultBillingCode(4, ContactID, WorkCodeID, ProjectID)
                End If
            Else
                If value Then
                    InvoiceCodeID = 1
                    _TimeCardTable.fldTimeCardInvoiceCodeID = 1
                Else
                    InvoiceCodeID = GetDefaultBillingCode(4, ContactID, WorkCodeID, ProjectID)
                    _TimeCardTable.fldTimeCardInvoiceCodeID = GetDefaultBillingCode(4, ContactID, WorkCodeID, ProjectID)
                End If
            End If

        End Set
    End Property
    ''' <summary>
    ''' Property to get the total taxable amount for this instance of timecard
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Item is taxable, check applysalestaxbeforediscount, then the item is not. Else it is taxable.</remarks>
    Public ReadOnly Property TaxableAmount() As Double
        Get
            ' Starts from the billable amount plus override. The apportioned discount is
            ' subtracted unless the company applies sales tax before the discount, in which case
            ' the full amount is taxable. Example: 207.50 with a 7.50 discount gives 200.00.
            Dim v As Double = BillableAmountPlusOverRide
            If Not nz(DLookup("ApplySalesTaxBeforeDiscount", "tblMyCompanyInfo2", "fldCompanyID = " & GetContactCompanyID(ContactID)), False) Then
                v -= ApportionedDiscountAmount
            End If
            Return v
        End Get
    End Property
    ''' <summary>
    ''' Property to get or set the apportioned discount amount
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ApportionedDiscountAmount() As Double
        Get
            Return nz(_TimeCardTable.ApportionedDiscount, 0)
        End Get
        Set(ByVal value As Double)
            If nz(_TimeCardTable.ApportionedDiscount, 0) <> value Then
                _TimeCardTable.ApportionedDiscount = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property OverRideHrs As Double
        Get
            Return nz(TimeCardTable.OverrideHrs, 0)
        End Get
        Set(value As Double)
            If value <> OverRideHrs Then
                TimeCardTable.OverrideHrs = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property OverRideDollars As Double
        Get
            Return Math.Round(nz(TimeCardTable.OverrideDollars, 0), 2)
        End Get
        Set(value As Double)
            value = Math.Round(value, 2)
            ' Dollars rounded to cents drive the override hours at the current rate, with 0 h when
            ' the rate is 0. Unlike the markup setters, this leaves the markups untouched.
            If value <> OverRideDollars Then
                TimeCardTable.OverrideDollars = value
                If BillableRate = 0 Then
                    TimeCardTable.OverrideHrs = 0
                Else
                    TimeCardTable.OverrideHrs = OverRideDollars / BillableRate
                End If
                HasChanged = True

            End If
        End Set
    End Property
    Public ReadOnly Property AcctMgrID() As Integer
        Get
            ' Cached after the first nonzero lookup and cleared by the ContactID setter. A contact
            ' with no account manager returns 0 and is looked up again on every read; BillMgrID
            ' below follows the same rule.
            If _acctMgrId = 0 Then _acctMgrId = nz(DLookup("fldAssignedEmpID", "tblContacts", "fldContactID = " & ContactID), 0)
            Return _acctMgrId
        End Get
    End Property
    Public ReadOnly Property BillMgrID() As Integer
        Get
            If _billMgrId = 0 Then _billMgrId = nz(DLookup("fldBillingManagerID", "tblContacts", "fldContactID = " & ContactID), 0)
            Return _billMgrId
        End Get
    End Property
    Private _companyID As Integer = -1
    Public ReadOnly Property CompanyID As Integer
        Get
            ' -1 marks the cache as empty; the first read stores the contact's company id, and
            ' later contact changes do not refresh it.
            If _companyID = -1 Then _companyID = GetContactCompanyID(ContactID)
            Return _companyID
        End Get
    End Property

    ''' <summary>
    ''' The transaction id, number and edit sequence are stored on the row; RefString exposes
    ''' qbTxnID for IQbRefItem.
    ''' </summary>
    Public Property qbTxnID As String
        Get
            Return nz(TimeCardTable.qbTxnID, "")
        End Get
        Set(value As String)
            If qbTxnID <> value Then
                HasChanged = True
                TimeCardTable.qbTxnID = value
            End If
        End Set
    End Property
    Public Property qbTxnNumber As Integer
        Get
            Return nz(TimeCardTable.qbTxnNumber, 0)
        End Get
        Set(value As Integer)
            If qbTxnNumber <> value Then
                HasChanged = True
                TimeCardTable.qbTxnNumber = value
            End If
        End Set
    End Property
    Public Property qbEditSequence As String
        Get
            Return nz(TimeCardTable.qbEditSequence, "")
        End Get
        Set(value As String)
            If qbEditSequence <> value Then
                HasChanged = True
                TimeCardTable.qbEditSequence = value
            End If
        End Set
    End Property
    Public ReadOnly Property TimecardLocked As Boolean
        Get
            Return IsDateLockedForWIPAndInvoice(TimeCardDate, False)
        End Get
    End Property

    Public ReadOnly Property WorkCodeIsBillable As Boolean
        Get
            ' A work code is billable when its fldChargeClient flag is set or missing. Otherwise
            ' it still counts as billable if the employee has a billing rate above 0 for that
            ' code.
            Dim t As Boolean = nz(DLookup("fldChargeClient", "valtblWorkCodes", "fldWorkCodeID = " & WorkCodeID), True)
            If Not t Then
                t = nz(DLookup("COUNT(fldBillingRateID)", "tblEmployeeBillingRates", String.Format("fldBillingRateWorkCodeID = {0} AND fldBillingRateEmployeeID = {1} AND fldBillingRateAmount > 0", WorkCodeID, EmployeeID)), 0) > 0
            End If
            Return t
        End Get
    End Property

    Private _CanEditWorkCode As Boolean = False
    Public Property CanEditWorkCode As Boolean
        Get
            Return _CanEditWorkCode
        End Get
        Set(value As Boolean)
            _CanEditWorkCode = value
        End Set
    End Property

    Public Property OldAssignmentID As Integer


    ''' <summary>
    ''' Rollbacks assign through the setters, so the invoice code, billing and NeedsProjectUpdate
    ''' side effects run again. The setter saves the current value as the new last value, so a
    ''' second call swaps back.
    ''' </summary>
    Public Sub RollBackProjectChange()
        ProjectID = lastProjectValue
    End Sub
    Public Sub RollBackAssignmentChange()
        ProjectStatusID = lastAssignmentValue
    End Sub
#Region "Private methods"
    ''' <summary>
    ''' Private method to calulate the biling time for the instance
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalculateBillableTime()
        ' Keeps billable time equal to the total for billable cards and 0 otherwise; the
        ' BillableTime setter's rounding still applies.
        If Billable Then
            '' Process a billable row

            If BillableTime <> TotalTime Then
                BillableTime = TotalTime
            End If
        Else
            '' Process a non-billable row
            If BillableTime <> 0 Then
                BillableTime = 0
            End If
        End If
    End Sub


    ''' <summary>
    ''' Private method to calulate the billable rate for the instance
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CalculateBillableRate() As Double
        ' Returns 0 unless employee, contact and work code are all set. An existing nonzero rate
        ' wins over the lookup, so a manually entered rate survives contact changes and billing
        ' toggles.
        Dim doit As Boolean = (EmployeeID > 0) AndAlso ContactID > 0 AndAlso WorkCodeID > 0


        If doit Then
            Dim br As Double = BillableRate
            If br = 0 Then
                br = FindBillingRate(WorkCodeID, EmployeeID, ContactID, ProjectID)
            End If
            Return br
        Else
            Return 0
        End If


    End Function
    ''' <summary>
    ''' Private method to check for time conflicts
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CheckForConflicts()
        Dim HasConflicts As Boolean = False
        ' Skipped while the start's text equals the fixed null-date string. Otherwise it counts
        ' other cards of the same employee and date whose span strictly contains this card's start
        ' or end. An existing 9:00–11:00 card conflicts with a start of 10:00, but not with a card
        ' from 11:00 to 12:00, because touching ends don't count.
        If StartTime.Value.ToString <> "1/1/1970 12:00:00 AM" Then
            HasConflicts = nz(DLookup("COUNT(fldTimeCardID)", "tblTimeCard", _
                                                String.Format("(fldTimeCardEmployeeID = {0} AND fldTimeCardID <> {1} AND fldTimeCardDate = '{2}') AND ((fldTimeCardStartTime < '{3}' AND fldTimeCardEndTime > '{3}') OR (fldTimeCardStartTime < '{4}' AND fldTimeCardEndTime > '{4}'))", _
                                                    EmployeeID, TimeCardID, ToSQLShortDateFormat(TimeCardDate), ToSQLLongDateFormat(StartTime.Value), ToSQLLongDateFormat(EndTime.Value))), 0) > 0
        End If
        If HasConflicts Then
            RaiseEvent ConflictDetected(Me)
        End If

    End Sub

#End Region
#Region "Public methods"
    ''' <summary>
    ''' Public method to update the billable rate
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UpdateBillable()
        ' Re-derives billability and rate from the current work code, employee, contact and
        ' project, replacing any manual rate; invoiced cards are left alone.
        If Not Invoiced Then
            Billable = WorkCodeIsBillable
            If Billable Then
                BillableRate = FindBillingRate(WorkCodeID, EmployeeID, ContactID, ProjectID)
            Else
                BillableRate = 0
            End If

        End If
    End Sub

    Public Sub UpdateStartEndTimes()
        ' With a start set, the end becomes start plus ActualTime; with only an end, the start
        ' becomes end minus ActualTime. Start 9:00 with 1.1 h actual gives an end of 10:06. Fields
        ' are written directly, so no conflict check, span sync or HasChanged happens here.
        If StartTime <> NullDate Then
            TimeCardTable.fldTimeCardEndTime = CDate(ToSQLLongDateFormat(StartTime.Value.AddHours(ActualTime)))

        ElseIf EndTime <> NullDate Then
            If StartTime = NullDate Then

                TimeCardTable.fldTimeCardStartTime = CDate(ToSQLLongDateFormat(EndTime.Value.AddHours(ActualTime * -1)))
            Else
                TimeCardTable.fldTimeCardEndTime = CDate(ToSQLLongDateFormat(StartTime.Value.AddHours(ActualTime)))

            End If
        End If

    End Sub
#End Region
#Region "IQbRef"

    Public ReadOnly Property RefString As String Implements IQbRefItem.RefString
        Get
            Return qbTxnID
        End Get
    End Property
#End Region
    ''' <summary>
    ''' Readable description of the timecard.
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function ToString() As String Implements IQbRefItem.ToString
        ' Short date, employee name, and total with a thousands separator and two decimals, e.g.
        ' ending in " : 7.25 hrs".
        Return $"{TimeCardDate.ToShortDateString} - {EmployeeNameString} : {TotalTime:#,##0.00} hrs"
    End Function
#Region "IDisposible"

    ' IDisposable
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Runs once. It disposes the line-item managers only if they were created, then drops them
        ' and the row. disposedValue is set even when disposing is false.
        If Not Me.disposedValue Then

            If _Expenses IsNot Nothing Then _Expenses.Dispose()
            If _Mileage IsNot Nothing Then _Mileage.Dispose()
            _Expenses = Nothing
            _Mileage = Nothing
            _TimeCardTable = Nothing

        End If
        Me.disposedValue = True
    End Sub
#End Region
End Class
