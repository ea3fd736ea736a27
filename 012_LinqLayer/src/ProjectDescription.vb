' Wraps one valTblProjectDescription row and exposes its columns as typed properties, so callers
' read and write the row through this object rather than through the columns. Most getters pass
' the column and a second value to nz, and several of those second values come from the company
' settings cache for OTMy.CompanyID rather than a constant. Setters write straight into the same
' row, and some cascade: assigning False to UseAssignmentGroups, AllowMultipleAssignments,
' CreateAssignmentGroups or AutoFillStatusEnd also clears the options that depend on it, and those
' clears chain further down. The expense list is kept in two places: a cached
' ExpenseDefinitionItemManager and XML text in the row. Edits made in place to the cached list
' reach the row only when SetProjectExpensesXML runs. Column properties dereference the row, so
' they fail with a null reference after Dispose or a DataSource assignment of Nothing has cleared
' it.
Partial Public Class ProjectDescription
    Inherits ManagedDTO
    ''' <summary>
    ''' Set to True only by the parameterless constructor; the constructor that takes an existing
    ''' row leaves it False.
    ''' </summary>
    Private _IsNew As Boolean = False
    ''' <summary>
    ''' The single row every column property reads and writes; the DataSource setter replaces it and
    ''' Dispose clears it.
    ''' </summary>
    Private _ProjectDescriptionTable As valTblProjectDescription
    ''' <summary>
    ''' Holds the raw column text from just before the latest Description assignment, so it can be
    ''' Nothing, and it is not touched when the row is replaced.
    ''' </summary>
    Private _oldDescription As String
    ''' <summary>
    ''' Stays Nothing until ProjectExpenses is first read or assigned, then is reused on later reads
    ''' instead of parsing ExpenseXML again.
    ''' </summary>
    Private _projExpenses As ExpenseDefinitionItemManager
    Public Property IsNew() As Boolean
        Get
            Return _IsNew
        End Get
        Set(value As Boolean)
            _IsNew = value
        End Set
    End Property

    Public Property oldDescription() As String
        Get
            Return _oldDescription
        End Get
        Set(value As String)
            _oldDescription = value
        End Set
    End Property
    Public Property ProjectDescriptionTable() As valTblProjectDescription
        Get
            Return _ProjectDescriptionTable
        End Get
        Set(value As valTblProjectDescription)
            _ProjectDescriptionTable = value
        End Set
    End Property

    ''' <summary>
    ''' Forwards to DescriptionID, so a row whose key column is empty still yields an integer
    ''' identity.
    ''' </summary>
    Public Overrides ReadOnly Property Identity As Integer
        Get
            Return DescriptionID
        End Get
    End Property
    Public Overrides Property DataSource As Object
        Get
            Return ProjectDescriptionTable

        End Get
        Set(value As Object)

            ' CType throws InvalidCastException for an object of another type; Nothing passes the
            ' cast and leaves the row empty, after which column properties cannot be used.
            ProjectDescriptionTable = CType(value, valTblProjectDescription)

        End Set
    End Property

    Public Property DescriptionID() As Integer
        Get
            Return nz(ProjectDescriptionTable.fldProjectDescID, 0)
        End Get
        Set(ByVal value As Integer)
            ProjectDescriptionTable.fldProjectDescID = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return nz(ProjectDescriptionTable.fldProjectDescription, "")
        End Get
        Set(ByVal value As String)
            ' The previous value is captured before the overwrite and taken from the raw column,
            ' not the Description getter. Assigning "Audit" and then "Review" leaves
            ' oldDescription as "Audit".
            oldDescription = ProjectDescriptionTable.fldProjectDescription
            ProjectDescriptionTable.fldProjectDescription = value
        End Set
    End Property
    Public Property DecriptionType() As Integer
        Get
            Return nz(ProjectDescriptionTable.fldProjectDescType, 0)
        End Get
        Set(ByVal value As Integer)
            ProjectDescriptionTable.fldProjectDescType = value
        End Set
    End Property
    Public Property Current() As Boolean
        Get
            Return nz(ProjectDescriptionTable.fldCurrent, False)
        End Get
        Set(ByVal value As Boolean)
            ProjectDescriptionTable.fldCurrent = value
        End Set
    End Property
    Public Property fldKey() As String
        Get
            Return nz(ProjectDescriptionTable.fldKey, "")
        End Get
        Set(ByVal value As String)
            ProjectDescriptionTable.fldKey = value
        End Set
    End Property
    ''' <summary>
    ''' The getter supplies 0 as the second argument to nz, while the setter stores the nullable
    ''' value as given, including Nothing.
    ''' </summary>
    Public Property DefaultAssignmentID() As Integer?
        Get
            Return nz(ProjectDescriptionTable.fldProjectDefaultStatusID, 0)
        End Get
        Set(ByVal value As Integer?)
            ProjectDescriptionTable.fldProjectDefaultStatusID = value
        End Set
    End Property
    Public Property DefaultWorkCodeID() As Integer?
        Get
            Return nz(ProjectDescriptionTable.fldDefaultWorkCodeID, 0)
        End Get
        Set(ByVal value As Integer?)
            ProjectDescriptionTable.fldDefaultWorkCodeID = value
        End Set
    End Property


    Public Property BillingDescription() As String
        Get
            Return nz(ProjectDescriptionTable.fldBillingDesc, "")
        End Get
        Set(ByVal value As String)
            ProjectDescriptionTable.fldBillingDesc = value
        End Set
    End Property
    Public Property UseProjectBilling() As Boolean
        Get
            Return nz(ProjectDescriptionTable.fldUseProjectBilling, False)
        End Get
        Set(ByVal value As Boolean)
            ProjectDescriptionTable.fldUseProjectBilling = value
        End Set
    End Property
    Public ReadOnly Property HasData() As Boolean
        Get

            ' The filter is built by concatenating DescriptionID into the criteria string; for an
            ' ID of 42 it reads "fldProjectDescriptionID = 42". DLookup is called again on every
            ' read, because nothing is cached here.
            Return nz(DLookup("COUNT(fldProjectID)", "tblProject", "fldProjectDescriptionID = " & DescriptionID), 0) > 0
        End Get
    End Property

    Public Property DefaultProjectPriority() As Integer?
        Get
            ' The second argument here is 1 rather than 0, unlike the other integer columns. The
            ' backing field is the same object as ProjectDescriptionTable.
            Return nz(_ProjectDescriptionTable.DefaultProjectPriority, 1)
        End Get
        Set(ByVal value As Integer?)
            _ProjectDescriptionTable.DefaultProjectPriority = value
        End Set
    End Property
    Public Property SortOrder() As Double?
        Get
            ' The nullable column is returned unchanged, so callers must handle Nothing.
            Return _ProjectDescriptionTable.SortOrder
        End Get
        Set(ByVal value As Double?)
            _ProjectDescriptionTable.SortOrder = value
        End Set
    End Property

    Public Property UseProjectBudgets() As Boolean
        Get
            Return nz(_ProjectDescriptionTable.UseProjectBudgets, False)
        End Get
        Set(ByVal value As Boolean)
            _ProjectDescriptionTable.UseProjectBudgets = value

        End Set
    End Property
    Public Property isTaxProject() As Boolean
        Get
            Return nz(ProjectDescriptionTable.bolTaxProject, False)
        End Get
        Set(ByVal value As Boolean)
            ProjectDescriptionTable.bolTaxProject = value

        End Set
    End Property
    Public Property UseFYE() As Boolean
        Get
            Return nz(ProjectDescriptionTable.fldUseFYE, False)
        End Get
        Set(ByVal value As Boolean)
            ProjectDescriptionTable.fldUseFYE = value

        End Set
    End Property

    Public Property SkipDaysOff() As Integer
        Get
            Return nz(ProjectDescriptionTable.fldSkipDaysOff, 0)
        End Get
        Set(ByVal value As Integer)
            ProjectDescriptionTable.fldSkipDaysOff = value
        End Set
    End Property
    Public Property TaxYearFlag() As Boolean
        Get
            Return nz(ProjectDescriptionTable.fldTaxYearFlag, False)
        End Get
        Set(ByVal value As Boolean)
            ProjectDescriptionTable.fldTaxYearFlag = value
        End Set
    End Property
    Public Property UseOffsets() As Boolean
        Get
            Return nz(ProjectDescriptionTable.fldUseOffsets, False)
        End Get
        Set(ByVal value As Boolean)
            ProjectDescriptionTable.fldUseOffsets = value
        End Set
    End Property
    Public Property DueDateCount() As Integer
        Get
            Return nz(ProjectDescriptionTable.fldProjectDescDueDateCount, 0)
        End Get
        Set(ByVal value As Integer)
            ProjectDescriptionTable.fldProjectDescDueDateCount = value
        End Set
    End Property

    Public Property FirstDueDateMonths() As Double?
        Get
            Return ProjectDescriptionTable.fldProjectDescFirstDueDateMonths
        End Get
        Set(ByVal value As Double?)
            ProjectDescriptionTable.fldProjectDescFirstDueDateMonths = value
        End Set
    End Property

    Public Property FirstDueDateMonthsString() As String
        Get
            ' Nullable ToString gives an empty string when no value is stored, which matches the
            ' setter's clearing case.
            Return FirstDueDateMonths.ToString
        End Get
        Set(ByVal value As String)
            ' In Visual Basic, Nothing compares equal to "", so assigning either one clears the
            ' column.
            If value = "" Then
                FirstDueDateMonths = Nothing
                Exit Property
            End If

            Dim parsedMonths As Double = 0
            ' Text that does not parse is ignored and the previous value is kept. "2.5" stores
            ' 2.5, while "abc" or "  " leaves the column unchanged. Parsing follows the current
            ' culture's number format.
            If Double.TryParse(value, parsedMonths) Then
                Me.FirstDueDateMonths = parsedMonths
            End If
        End Set

    End Property

    Public Property FirstDueDateDays() As Integer?
        Get
            Return ProjectDescriptionTable.fldProjectDescFirstDueDateDays
        End Get
        Set(ByVal value As Integer?)
            ProjectDescriptionTable.fldProjectDescFirstDueDateDays = value
        End Set
    End Property

    Public Property FirstDueDateDaysString() As String
        Get
            Return FirstDueDateDays.ToString
        End Get
        Set(ByVal value As String)
            If value = "" Then
                FirstDueDateDays = Nothing
                Exit Property
            End If

            Dim parsedDays As Integer = 0
            ' Uses the same empty and unparsable rules as the months text, but Integer.TryParse
            ' rejects fractions, so "2.5" leaves the days unchanged.
            If Integer.TryParse(value, parsedDays) Then
                Me.FirstDueDateDays = parsedDays
            End If
        End Set

    End Property
    Public Property SecondDueDateMonths() As Double?
        Get
            Return ProjectDescriptionTable.fldProjectDescSecondDueDateMonths
        End Get
        Set(ByVal value As Double?)
            ProjectDescriptionTable.fldProjectDescSecondDueDateMonths = value
        End Set
    End Property
    Public Property SecoundDueDateMonthsString() As String
        Get
            ' This is the text form of SecondDueDateMonths; it follows the same rules as
            ' FirstDueDateMonthsString.
            Return SecondDueDateMonths.ToString
        End Get
        Set(ByVal value As String)
            If value = "" Then
                SecondDueDateMonths = Nothing
                Exit Property
            End If

            Dim parsedMonths As Double = 0
            If Double.TryParse(value, parsedMonths) Then
                Me.SecondDueDateMonths = parsedMonths
            End If
        End Set

    End Property
    Public Property SecondDueDateDays() As Integer?
        Get
            Return ProjectDescriptionTable.fldProjectDescSecondDueDateDays
        End Get
        Set(ByVal value As Integer?)
            ProjectDescriptionTable.fldProjectDescSecondDueDateDays = value
        End Set
    End Property

    Public Property SecondDueDateDaysString() As String
        Get
            Return SecondDueDateDays.ToString
        End Get
        Set(ByVal value As String)
            If value = "" Then
                SecondDueDateDays = Nothing
                Exit Property
            End If

            Dim parsedDays As Integer = 0
            ' Integer parsing applies here, as it does for the first due date's days.
            If Integer.TryParse(value, parsedDays) Then
                Me.SecondDueDateDays = parsedDays
            End If
        End Set

    End Property

    Public Property ThirdDueDateMonths() As Double?
        Get
            Return ProjectDescriptionTable.fldProjectDescThirdDueDateMonths
        End Get
        Set(ByVal value As Double?)
            ProjectDescriptionTable.fldProjectDescThirdDueDateMonths = value
        End Set
    End Property
    Public Property ThirdDueDateMonthsString() As String
        Get
            Return ThirdDueDateMonths.ToString
        End Get
        Set(ByVal value As String)
            If value = "" Then
                ThirdDueDateMonths = Nothing
                Exit Property
            End If

            Dim parsedMonths As Double = 0
            ' Same empty and parse rules as the other month texts; a failed parse keeps the
            ' previous value.
            If Double.TryParse(value, parsedMonths) Then
                Me.ThirdDueDateMonths = parsedMonths
            End If
        End Set

    End Property
    Public Property ThirdDueDateDays() As Integer?
        Get
            Return ProjectDescriptionTable.fldProjectDescThirdDueDateDays
        End Get
        Set(ByVal value As Integer?)
            ProjectDescriptionTable.fldProjectDescThirdDueDateDays = value
        End Set
    End Property

    Public Property ThirdDueDateDaysString() As String
        Get
            Return ThirdDueDateDays.ToString
        End Get
        Set(ByVal value As String)
            If value = "" Then
                ThirdDueDateDays = Nothing
                Exit Property
            End If

            Dim parsedDays As Integer = 0
            ' Integer parsing applies here, so fractional text is ignored.
            If Integer.TryParse(value, parsedDays) Then
                Me.ThirdDueDateDays = parsedDays
            End If
        End Set

    End Property

    Public Property AlwaysUseThisDate() As Boolean
        Get
            Return nz(_ProjectDescriptionTable.AlwaysUseThisDate, False)
        End Get
        Set(ByVal value As Boolean)
            _ProjectDescriptionTable.AlwaysUseThisDate = value
        End Set
    End Property


    Public Property EstimateCount() As Integer
        Get
            Return nz(ProjectDescriptionTable.fldProjectDescEstimateCount, 0)
        End Get
        Set(ByVal value As Integer)
            ProjectDescriptionTable.fldProjectDescEstimateCount = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the due-date months, the estimate offsets are plain Integers. The setter therefore
    ''' stores any value it receives, and no text twin handles empty input.
    ''' </summary>
    Public Property FirstEstimateMonths() As Integer
        Get
            Return nz(ProjectDescriptionTable.fldProjectDesc1stEstimateMonths, 0)
        End Get
        Set(ByVal value As Integer)
            ProjectDescriptionTable.fldProjectDesc1stEstimateMonths = value
        End Set
    End Property

    Public Property FirstEstimateDays() As Integer
        Get
            Return nz(ProjectDescriptionTable.fldProjectDesc1stEstimateDays, 0)
        End Get
        Set(ByVal value As Integer)
            ProjectDescriptionTable.fldProjectDesc1stEstimateDays = value
        End Set
    End Property

    Public Property SecondEstimateMonths() As Integer
        Get
            Return nz(ProjectDescriptionTable.fldProjectDesc2ndEstimateMonths, 0)
        End Get
        Set(ByVal value As Integer)
            ProjectDescriptionTable.fldProjectDesc2ndEstimateMonths = value
        End Set
    End Property

    Public Property SecondEstimateDays() As Integer
        Get
            Return nz(ProjectDescriptionTable.fldProjectDesc2ndEstimateDays, 0)
        End Get
        Set(ByVal value As Integer)
            ProjectDescriptionTable.fldProjectDesc2ndEstimateDays = value
        End Set
    End Property

    Public Property ThirdEstimateMonths() As Integer
        Get
            Return nz(ProjectDescriptionTable.fldProjectDesc3rdEstimateMonths, 0)
        End Get
        Set(ByVal value As Integer)
            ProjectDescriptionTable.fldProjectDesc3rdEstimateMonths = value
        End Set
    End Property

    Public Property ThirdEstimateDays() As Integer
        Get
            Return nz(ProjectDescriptionTable.fldProjectDesc3rdEstimateDays, 0)
        End Get
        Set(ByVal value As Integer)
            ProjectDescriptionTable.fldProjectDesc3rdEstimateDays = value
        End Set
    End Property

    Public Property FourthEstimateMonths() As Integer
        Get
            Return nz(ProjectDescriptionTable.fldProjectDesc4thEstimateMonths, 0)
        End Get
        Set(ByVal value As Integer)
            ProjectDescriptionTable.fldProjectDesc4thEstimateMonths = value
        End Set
    End Property

    Public Property FourthEstimateDays() As Integer
        Get
            Return nz(ProjectDescriptionTable.fldProjectDesc4thEstimateDays, 0)
        End Get
        Set(ByVal value As Integer)
            ProjectDescriptionTable.fldProjectDesc4thEstimateDays = value
        End Set
    End Property
    Public Property AssignmentOptionsSource() As Integer
        Get
            Return nz(ProjectDescriptionTable.fldProjectStatusOptionsSource, 0)
        End Get
        Set(ByVal value As Integer)
            ProjectDescriptionTable.fldProjectStatusOptionsSource = value
        End Set
    End Property

    Public Property UseAssignmentGroups() As Boolean
        Get
            Return nz(ProjectDescriptionTable.fldProjectUseStatusGroups, False)
        End Get
        Set(ByVal value As Boolean)
            ' The column is written before the cascade, so the row holds the new value even while
            ' the dependent clears run.
            ProjectDescriptionTable.fldProjectUseStatusGroups = value
            ' The cascade runs on every False assignment, even when the value was already False.
            ' Assigning True restores nothing.
            If value = False Then

                CompleteProjectOnLastAssignment = False
                EnforceAssignmentOrder = False
                ' Through AllowMultipleAssignments, then CreateAssignmentGroups, then
                ' AutoFillStatusEnd, clearing groups ends up clearing eight other options,
                ' including AutoFillStatusBegin and UseProjectDeadlineReminder.
                AllowMultipleAssignments = False
            End If
        End Set
    End Property

    Public Property CompleteProjectOnLastAssignment() As Boolean
        Get
            Return nz(_ProjectDescriptionTable.CompleteProjectOnLastAssignment, False)
        End Get
        Set(ByVal value As Boolean)
            _ProjectDescriptionTable.CompleteProjectOnLastAssignment = value
        End Set
    End Property
    Public Property EnforceAssignmentOrder() As Boolean
        Get
            Return nz(ProjectDescriptionTable.fldProjectEnforceStatusOrder, False)
        End Get
        Set(ByVal value As Boolean)
            ProjectDescriptionTable.fldProjectEnforceStatusOrder = value
        End Set
    End Property

    Public Property AllowMultipleAssignments() As Boolean
        Get
            Return nz(ProjectDescriptionTable.fldProjectAllowMultipleStatuses, False)
        End Get
        Set(ByVal value As Boolean)
            ProjectDescriptionTable.fldProjectAllowMultipleStatuses = value
            If value = False Then

                ' Clearing multiple assignments also clears group creation, which clears
                ' AssignToPreviousStaff and AutoFillStatusEnd in turn.
                CreateAssignmentGroups = False
            End If
        End Set
    End Property
    Public Property CreateAssignmentGroups() As Boolean
        Get
            Return nz(ProjectDescriptionTable.fldProjectCreateStatusGroups, False)
        End Get
        Set(ByVal value As Boolean)
            ProjectDescriptionTable.fldProjectCreateStatusGroups = value
            If value = False Then

                AssignToPreviousStaff = False
                ' AutoFillStatusEnd's own setter then clears UseProjectDeadlineReminder and
                ' AutoFillStatusBegin.
                AutoFillStatusEnd = False
            End If
        End Set
    End Property

    Public Property AssignToPreviousStaff() As Boolean
        Get
            Return nz(_ProjectDescriptionTable.AssignToPreviousStaff, False)
        End Get
        Set(ByVal value As Boolean)
            _ProjectDescriptionTable.AssignToPreviousStaff = value
        End Set
    End Property

    Public Property AutoFillStatusEnd() As Boolean
        Get
            ' A read can write to the row. If the end flag was never stored, the getter copies
            ' AutoFillStatusBegin into the column. With an empty column and Begin True, the first
            ' read stores and returns True, and later changes to Begin no longer affect it.
            If ProjectDescriptionTable.AutoFillStatusEnd Is Nothing Then
                ProjectDescriptionTable.AutoFillStatusEnd = AutoFillStatusBegin
            End If
            Return ProjectDescriptionTable.AutoFillStatusEnd
        End Get
        Set(ByVal value As Boolean)
            ProjectDescriptionTable.AutoFillStatusEnd = value
            ' Only the False case cascades. Setting the end flag to True leaves
            ' AutoFillStatusBegin and the reminder as they are.
            If value = False Then
                UseProjectDeadlineReminder = False
                AutoFillStatusBegin = False
            End If
        End Set
    End Property

    Public Property UseProjectDeadlineReminder() As Boolean
        Get
            Return nz(_ProjectDescriptionTable.UseProjectDeadlineReminder, False)
        End Get
        Set(ByVal value As Boolean)
            _ProjectDescriptionTable.UseProjectDeadlineReminder = value
        End Set
    End Property

    Public Property AutoFillStatusBegin() As Boolean
        Get
            Return nz(ProjectDescriptionTable.fldAutoFillStatusBegin, False)
        End Get
        Set(ByVal value As Boolean)
            ProjectDescriptionTable.fldAutoFillStatusBegin = value
        End Set
    End Property

    Public Property PromptIfAssignedAfterDueDate() As Boolean
        Get
            Return nz(_ProjectDescriptionTable.PromptIfAssignedAfterDue, False)
        End Get
        Set(ByVal value As Boolean)
            ' The comparison uses the getter's result rather than the raw column, so assigning the
            ' value the getter already reports does not write to the row.
            If PromptIfAssignedAfterDueDate <> value Then
                _ProjectDescriptionTable.PromptIfAssignedAfterDue = value
            End If

        End Set
    End Property
    Public Property AssignmentRequiredBeforeCompletion() As Integer?
        Get
            Return nz(_ProjectDescriptionTable.AssignmentRequiredBeforeCompletion, 0)
        End Get
        Set(ByVal value As Integer?)
            ' The incoming value is passed through nz with the same 0 the getter uses before the
            ' comparison. On a difference, the original value, which may be Nothing, is stored.
            If AssignmentRequiredBeforeCompletion <> nz(value, 0) Then
                _ProjectDescriptionTable.AssignmentRequiredBeforeCompletion = value
            End If
        End Set
    End Property

    Public Property AddProjectToActivityList() As Boolean
        Get
            Return nz(_ProjectDescriptionTable.AddProjectToActivityList, False)
        End Get
        Set(ByVal value As Boolean)
            If value <> AddProjectToActivityList Then
                _ProjectDescriptionTable.AddProjectToActivityList = value
            End If


        End Set
    End Property
    Public Property ProjectActivityListValue() As Integer
        Get
            ' The second argument is 5, not 0. The setter writes only when the new value differs
            ' from what the getter reports.
            Return nz(_ProjectDescriptionTable.ProjectAddToActivityListValue, 5)
        End Get
        Set(ByVal value As Integer)
            If value <> ProjectActivityListValue Then
                _ProjectDescriptionTable.ProjectAddToActivityListValue = value
            End If

        End Set
    End Property

    Public Property ProjectPopupReminder() As Boolean
        Get
            Return nz(_ProjectDescriptionTable.ProjectPopupReminders, False)
        End Get
        Set(ByVal value As Boolean)
            If value <> ProjectPopupReminder Then
                _ProjectDescriptionTable.ProjectPopupReminders = value
            End If


        End Set
    End Property
    Public Property ProjectPopupReminderValue() As Integer
        Get
            ' This reminder value also uses 5 as its second argument and the same
            ' write-on-difference rule.
            Return nz(_ProjectDescriptionTable.ProjectPopupReminderValue, 5)
        End Get
        Set(ByVal value As Integer)
            If value <> ProjectPopupReminderValue Then
                _ProjectDescriptionTable.ProjectPopupReminderValue = value
            End If

        End Set
    End Property

    Public Property AddToActivityList() As Boolean
        Get
            Return nz(_ProjectDescriptionTable.AddToActivityList, False)
        End Get
        Set(ByVal value As Boolean)
            _ProjectDescriptionTable.AddToActivityList = value
        End Set
    End Property

    Public Property ActivityListInterval() As Integer
        Get
            Return nz(_ProjectDescriptionTable.ActivityListInterval, 0)
        End Get
        Set(ByVal value As Integer)
            _ProjectDescriptionTable.ActivityListInterval = value
        End Set
    End Property


    Public Property DefaultStatusPopupOn() As Boolean
        Get
            ' The company setting is read from MyCompany.Cache as an argument on every call, even
            ' when the column has a value. Function arguments are evaluated before nz runs.
            Return nz(_ProjectDescriptionTable.DefaultStatusPopupOn, MyCompany.Cache(OTMy.CompanyID).MyCompany1.ProjectStatusNotUnprocessedPopupOn)
        End Get
        Set(ByVal value As Boolean)
            ' Assigning the value the getter already reports leaves the column as it is, so an
            ' unset column keeps following the company setting.
            If value <> DefaultStatusPopupOn Then
                _ProjectDescriptionTable.DefaultStatusPopupOn = value
            End If
        End Set
    End Property
    Public Property DefaultStatusPopupValue() As Integer
        Get
            ' This default comes from MyCompany2, while the neighbouring defaults come from
            ' MyCompany1.
            Return nz(_ProjectDescriptionTable.DefaultStatusPopupValue, MyCompany.Cache(OTMy.CompanyID).MyCompany2.NotUnprocessedPopupDays)
        End Get
        Set(ByVal value As Integer)
            If value <> DefaultStatusPopupValue Then
                _ProjectDescriptionTable.DefaultStatusPopupValue = value
            End If
        End Set
    End Property
    Public Property UnprocessedTaskListOn() As Boolean
        Get
            Return nz(_ProjectDescriptionTable.UnprocessedTaskListOn, MyCompany.Cache(OTMy.CompanyID).MyCompany1.DefaultProjecStatustUnprocessedTaskListOn)
        End Get
        Set(ByVal value As Boolean)
            ' Unlike the two popup settings above, this setter always writes. Assigning even the
            ' company's current value therefore fixes that value in the row.
            _ProjectDescriptionTable.UnprocessedTaskListOn = value
        End Set
    End Property

    Public Property UnprocessedTaskListValue() As Integer
        Get
            Return nz(_ProjectDescriptionTable.UnprocessedTaskListValue, MyCompany.Cache(OTMy.CompanyID).MyCompany1.DefaultProjecStatustUnprocessedTaskListValue)
        End Get
        Set(ByVal value As Integer)
            _ProjectDescriptionTable.UnprocessedTaskListValue = value
        End Set
    End Property
    Public Property UnprocessedPopupOn() As Boolean
        Get
            Return nz(_ProjectDescriptionTable.UnprocessedPopupOn, MyCompany.Cache(OTMy.CompanyID).MyCompany1.ProjectStatusUnprocessedPopupOn)
        End Get
        Set(ByVal value As Boolean)
            ' Like the task-list settings, this setter writes unconditionally.
            _ProjectDescriptionTable.UnprocessedPopupOn = value
        End Set
    End Property

    Public Property UnprocessedPopupValue() As Integer
        Get
            Return nz(_ProjectDescriptionTable.UnprocessedPopupValue, MyCompany.Cache(OTMy.CompanyID).MyCompany1.ProjectStatusUnprocessedPopupValue)
        End Get
        Set(ByVal value As Integer)
            _ProjectDescriptionTable.UnprocessedPopupValue = value
        End Set
    End Property

    Public Property DefaultBudgetHours() As Integer?
        Get
            Return ProjectDescriptionTable.fldDefaultBudgetHours
        End Get
        Set(ByVal value As Integer?)
            ProjectDescriptionTable.fldDefaultBudgetHours = value
        End Set
    End Property

    Public Property DefaultBudgetHoursString() As String
        Get
            Return DefaultBudgetHours.ToString
        End Get
        Set(ByVal value As String)
            If value = "" Then
                DefaultBudgetHours = Nothing
                Exit Property
            End If

            Dim parsedHours As Integer = 0
            ' Same text rules as the due-date days: empty clears, integer text stores, and
            ' anything else, such as "40.5", leaves the hours unchanged.
            If Integer.TryParse(value, parsedHours) Then
                Me.DefaultBudgetHours = parsedHours
            End If
        End Set

    End Property
    Public Property DefaultBudgetDollars() As Double?
        Get
            Return ProjectDescriptionTable.fldDefaultBudgetDollars
        End Get
        Set(ByVal value As Double?)
            ProjectDescriptionTable.fldDefaultBudgetDollars = value
        End Set
    End Property

    Public Property DefaultBudgetDollarsString() As String
        Get
            Return DefaultBudgetDollars.ToString
        End Get
        Set(ByVal value As String)
            If value = "" Then
                DefaultBudgetDollars = Nothing
                Exit Property
            End If

            Dim parsedDollars As Double = 0
            ' Parses as Double, so "1250.75" is stored and unparsable text keeps the previous
            ' amount.
            If Double.TryParse(value, parsedDollars) Then
                Me.DefaultBudgetDollars = parsedDollars
            End If
        End Set

    End Property
    Public Property DefaultBudgetFee() As Double?
        Get
            Return ProjectDescriptionTable.fldDefaultBudgetFee
        End Get
        Set(ByVal value As Double?)
            ProjectDescriptionTable.fldDefaultBudgetFee = value
        End Set
    End Property


    Public Property DefaultBudgetFeeString() As String
        Get
            Return DefaultBudgetFee.ToString
        End Get
        Set(ByVal value As String)
            If value = "" Then
                DefaultBudgetFee = Nothing
                Exit Property
            End If

            Dim parsedFee As Double = 0
            ' Same as the dollars text: empty clears, valid decimal text stores, and other text is
            ' ignored.
            If Double.TryParse(value, parsedFee) Then
                Me.DefaultBudgetFee = parsedFee
            End If
        End Set

    End Property

    Public Property AutoPopulatePromisedDate() As Boolean
        Get
            Return nz(_ProjectDescriptionTable.AutoPopulatePromisedDate, False)
        End Get

        Set(ByVal value As Boolean)
            _ProjectDescriptionTable.AutoPopulatePromisedDate = value
        End Set

    End Property

    Public Property AutoPopulatePromisedDateDays() As Integer?
        Get
            ' The nullable day count is returned unchanged, with no second argument for nz.
            Return _ProjectDescriptionTable.AutoPopulatePromisedDateDays
        End Get

        Set(ByVal value As Integer?)
            _ProjectDescriptionTable.AutoPopulatePromisedDateDays = value
        End Set
    End Property
    Public Property AutoPopulatePromisedDatePeriod() As Integer
        Get
            Return nz(_ProjectDescriptionTable.AutoPopulatePromisedDatePeriod, 0)
        End Get
        Set(ByVal value As Integer)
            _ProjectDescriptionTable.AutoPopulatePromisedDatePeriod = value
        End Set

    End Property

    Public Property ReoccurValue() As Integer
        Get
            ' When any of the three flags is True, the getter reports 1 whatever is stored. Visual
            ' Basic's Or evaluates all three properties. The setter still stores its value: with 3
            ' stored and UseOffsets True, the getter returns 1, and after UseOffsets becomes False
            ' it returns 3 again.
            If UseFYE Or UseOffsets Or TaxYearFlag Then
                Return 1
            End If
            Return nz(ProjectDescriptionTable.lngReoccurValue, 0)
        End Get
        Set(ByVal value As Integer)
            ProjectDescriptionTable.lngReoccurValue = value
        End Set
    End Property
    Public Property RolloverAutomatically() As Boolean
        Get
            Return nz(_ProjectDescriptionTable.RolloverAutomatically, False)
        End Get
        Set(ByVal value As Boolean)
            _ProjectDescriptionTable.RolloverAutomatically = value
        End Set
    End Property

    Public Property RolloverProject() As Boolean
        Get
            Return nz(_ProjectDescriptionTable.RolloverProject, False)
        End Get
        Set(ByVal value As Boolean)
            _ProjectDescriptionTable.RolloverProject = value
        End Set
    End Property
    Public Property QBListID As String
        Get
            Return nz(ProjectDescriptionTable.fldQBListID, "")
        End Get
        Set(ByVal value As String)
            ProjectDescriptionTable.fldQBListID = value
        End Set
    End Property
    Public Property QBErrorDescription() As String
        Get
            Return nz(ProjectDescriptionTable.fldQBErrorDescription, "")
        End Get
        Set(ByVal value As String)
            ProjectDescriptionTable.fldQBErrorDescription = value
        End Set
    End Property
    Public Property QBDirty() As Boolean
        Get
            Return nz(ProjectDescriptionTable.fldQBDirty, False)
        End Get
        Set(ByVal value As Boolean)
            ProjectDescriptionTable.fldQBDirty = value
        End Set
    End Property


    Public Property AutoAddExpenseItems() As Boolean
        Get
            Return nz(ProjectDescriptionTable.AutoAddExpenseItems, False)
        End Get
        Set(ByVal value As Boolean)
            ' Of the plain column setters, only the expense-related ones set HasChanged. The flag
            ' is raised only when the new value differs from what the getter reports.
            If value <> AutoAddExpenseItems Then
                HasChanged = True
                ProjectDescriptionTable.AutoAddExpenseItems = value
            End If
        End Set
    End Property
    Public Property ExpenseTimeCardNote() As String
        Get
            Return nz(ProjectDescriptionTable.ExpenseTimeCardNote, "")
        End Get
        Set(ByVal value As String)
            ' Compares against the raw column. Visual Basic string comparison treats Nothing as
            ' "", so assigning "" to an empty column neither writes nor sets HasChanged.
            If value <> ProjectDescriptionTable.ExpenseTimeCardNote Then
                HasChanged = True
                ProjectDescriptionTable.ExpenseTimeCardNote = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Private: the only writer is SetProjectExpensesXML, and the only reader is the lazy load in
    ''' ProjectExpenses.
    ''' </summary>
    Private Property ExpenseXML() As String
        Get
            Return nz(ProjectDescriptionTable.ExpenseXML, "")
        End Get
        Set(ByVal value As String)
            If value <> Me.ExpenseXML Then
                HasChanged = True
                ProjectDescriptionTable.ExpenseXML = value
            End If
        End Set
    End Property
    Public Property ProjectExpenses() As ExpenseDefinitionItemManager
        Get
            If _projExpenses Is Nothing Then
                ' An empty XML column yields a fresh, empty manager, which becomes the cached
                ' list.
                If ExpenseXML = "" Then
                    _projExpenses = New ExpenseDefinitionItemManager
                Else
                    ' If the stored XML cannot be deserialized, an exception is raised and nothing
                    ' is cached, so the stored XML is left as it is.
                    Try
                        _projExpenses = OtpXMLSerializer.FromXMLString(Of ExpenseDefinitionItemManager)(ExpenseXML)
                    Catch ex As Exception
                        ' The deserializer's exception is kept as the InnerException.
                        Throw New InvalidOperationException("The stored expense list could not be read.", ex)
                    End Try

                End If
            End If
            Return _projExpenses
        End Get
        Set(ByVal value As ExpenseDefinitionItemManager)
            ' The check compares references, so assigning back the same instance after editing it
            ' does not refresh the XML. Assigning Nothing does not empty the list:
            ' SetProjectExpensesXML reads ProjectExpenses, which rebuilds the cache from the XML
            ' still in the row.
            If _projExpenses IsNot value Then
                HasChanged = True
                _projExpenses = value
                SetProjectExpensesXML()
            End If
        End Set

    End Property
    Public Sub SetProjectExpensesXML()
        ' Serializes through the ProjectExpenses getter, so a call made before any read first
        ' builds the cache from the stored XML. The ExpenseXML setter sets HasChanged only if the
        ' resulting text differs from what is stored.
        ExpenseXML = OtpXMLSerializer.ToXMLString(ProjectExpenses)

    End Sub

    Public Sub New()
        ' A new object gets its own empty row. IsNew is set here and nowhere else in this class.
        IsNew = True
        ProjectDescriptionTable = New valTblProjectDescription
        ' Both rollover flags are written explicitly, so a new row stores False instead of leaving
        ' the columns empty.
        RolloverProject = False
        RolloverAutomatically = False
    End Sub
    Public Sub New(Desc As valTblProjectDescription)

        ' The given row is used as is, without a check for Nothing, and IsNew stays False.
        ProjectDescriptionTable = Desc

    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        ' The row is released only on the first call; later calls just set disposedValue again.
        ' The cached expense list is not touched.
        If Not disposedValue Then

            ProjectDescriptionTable = Nothing
        End If

        disposedValue = True
    End Sub

End Class
