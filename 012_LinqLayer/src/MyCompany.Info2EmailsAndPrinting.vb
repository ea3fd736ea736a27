' Exposes per-company settings for invoices, email templates, time cards, documents, budgets, late
' fees, banking and an outside service as typed properties of the nested MyCompanyInfo2 class.
' Most properties wrap one column of the MyCompanyInfo2Table object and pass each read through nz
' with a per-property second argument. CustomGraphic, and the Settings and SyncNow properties near
' the end, skip that object. They query or update tblMyCompanyInfo2 at once through DLookup and
' RunSQL, filtered by CompanyID. Setters differ in how they handle HasChanged: some never touch
' it, some set it on every write, and some set it only on a real change. A few getters also store
' a default and set it.
Imports System.Net.Mail
Imports System.Web
Imports System.ServiceModel

Partial Public Class MyCompany
    Implements IDisposable


    Partial Public Class MyCompanyInfo2
        Implements IDisposable

        ''' <summary>
        ''' Goes through the MyCompanyInfo2Table member, as do ReturnedCheckDesc, SMTPPort, SMTPSSL,
        ''' the encrypted credential properties and the last two properties, while most others use
        ''' the _MyCompanyInfo2Table field. The setter stores any Double, zero or negative included,
        ''' with no range check.
        ''' </summary>
        Public Property ReturnedCheckFee() As Double
            Get
                Return nz(MyCompanyInfo2Table.ReturnedCheckFee, 0)
            End Get
            Set(ByVal value As Double)
                ' Like every setter down to DocumentArchivePath, this only assigns the column and
                ' leaves HasChanged as it was.
                MyCompanyInfo2Table.ReturnedCheckFee = value
            End Set
        End Property
        Public Property ReturnedCheckDesc() As String
            Get
                Return nz(MyCompanyInfo2Table.ReturnedCheckDesc, "")
            End Get
            Set(ByVal value As String)
                MyCompanyInfo2Table.ReturnedCheckDesc = value
            End Set
        End Property
        ''' <summary>
        ''' Kept as a raw Integer; nothing in this class gives particular values a meaning or limits
        ''' the range, so any integer is stored as given.
        ''' </summary>
        Public Property InvoiceDefaultPrintStaffOptions As Integer
            Get
                Return nz(_MyCompanyInfo2Table.fldInvoiceDefaultPrintStaffOptions, 0)
            End Get
            Set(value As Integer)
                _MyCompanyInfo2Table.fldInvoiceDefaultPrintStaffOptions = value
            End Set
        End Property


        ''' <summary>
        ''' Subject, opening and closing of each message template are separate string columns; none
        ''' of these setters trims, validates or combines the text, and an empty string is nz's
        ''' second argument on each read.
        ''' </summary>
        Public Property MissingInfoEmailSubject As String
            Get
                Return nz(_MyCompanyInfo2Table.fldMissingInfoEmailSubject, "")
            End Get
            Set(value As String)
                _MyCompanyInfo2Table.fldMissingInfoEmailSubject = value
            End Set
        End Property
        Public Property MissingInfoEmailOpening As String
            Get
                Return nz(_MyCompanyInfo2Table.fldMissingInfoEmailOpening, "")
            End Get
            Set(value As String)
                _MyCompanyInfo2Table.fldMissingInfoEmailOpening = value
            End Set
        End Property
        Public Property MissingInfoEmailClosing As String
            Get
                Return nz(_MyCompanyInfo2Table.fldMissingInfoEmailClosing, "")
            End Get
            Set(value As String)
                _MyCompanyInfo2Table.fldMissingInfoEmailClosing = value
            End Set
        End Property
        Public Property DropFolderNewFileClosing As String
            Get
                Return nz(_MyCompanyInfo2Table.fldDropFolderNewFileClosing, "")
            End Get
            Set(value As String)
                _MyCompanyInfo2Table.fldDropFolderNewFileClosing = value
            End Set
        End Property

        ''' <summary>
        ''' The new-password template follows the same subject, opening and closing layout as the
        ''' missing-information, document and project-status templates.
        ''' </summary>
        Public Property DropFolderNewPasswordSubject As String
            Get
                Return nz(_MyCompanyInfo2Table.fldDropFolderNewPasswordSubject, "")
            End Get
            Set(value As String)
                _MyCompanyInfo2Table.fldDropFolderNewPasswordSubject = value
            End Set
        End Property
        Public Property DropFolderNewPasswordOpening As String
            Get
                Return nz(_MyCompanyInfo2Table.fldDropFolderNewPasswordOpening, "")
            End Get
            Set(value As String)
                _MyCompanyInfo2Table.fldDropFolderNewPasswordOpening = value
            End Set
        End Property
        Public Property DropFolderNewPasswordClosing As String
            Get
                Return nz(_MyCompanyInfo2Table.fldDropFolderNewPasswordClosing, "")
            End Get
            Set(value As String)
                _MyCompanyInfo2Table.fldDropFolderNewPasswordClosing = value
            End Set
        End Property

        Public Property InvoiceClosing As String
            Get
                Return nz(_MyCompanyInfo2Table.fldInvoiceClosing, "")
            End Get
            Set(value As String)
                _MyCompanyInfo2Table.fldInvoiceClosing = value
            End Set
        End Property

        Public Property DocumentSubject As String
            Get
                Return nz(_MyCompanyInfo2Table.fldDocumentSubject, "")
            End Get
            Set(value As String)
                _MyCompanyInfo2Table.fldDocumentSubject = value
            End Set
        End Property
        Public Property DocumentOpening As String
            Get
                Return nz(_MyCompanyInfo2Table.fldDocumentOpening, "")
            End Get
            Set(value As String)
                _MyCompanyInfo2Table.fldDocumentOpening = value
            End Set
        End Property
        Public Property DocumentClosing As String
            Get
                Return nz(_MyCompanyInfo2Table.fldDocumentClosing, "")
            End Get
            Set(value As String)
                _MyCompanyInfo2Table.fldDocumentClosing = value
            End Set
        End Property
        ''' <summary>
        ''' The template columns carry the fld prefix, while most switches below use unprefixed
        ''' column names, so the column name cannot be derived from the property name alone.
        ''' </summary>
        Public Property ProjectStatusSubject As String
            Get
                Return nz(_MyCompanyInfo2Table.fldProjectStatusSubject, "")
            End Get
            Set(value As String)
                _MyCompanyInfo2Table.fldProjectStatusSubject = value
            End Set
        End Property
        Public Property ProjectStatusOpening As String
            Get
                Return nz(_MyCompanyInfo2Table.fldProjectStatusOpening, "")
            End Get
            Set(value As String)
                _MyCompanyInfo2Table.fldProjectStatusOpening = value
            End Set
        End Property
        Public Property ProjectStatusClosing As String
            Get
                Return nz(_MyCompanyInfo2Table.fldProjectStatusClosing, "")
            End Get
            Set(value As String)
                _MyCompanyInfo2Table.fldProjectStatusClosing = value
            End Set
        End Property

        ''' <summary>
        ''' Most boolean getters from here on pass False as nz's second argument; the silent-update
        ''' switch further down is the exception and passes True.
        ''' </summary>
        Public Property UseProjectDeadlineReminder As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.UseProjectDeadlineReminder, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.UseProjectDeadlineReminder = value
            End Set
        End Property

        Public Property AssignToPreviousStaff As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.AssignToPreviousStaff, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.AssignToPreviousStaff = value
            End Set
        End Property
        Public Property HideZeroTimeCards As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.HideZeroTimeCards, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.HideZeroTimeCards = value
            End Set
        End Property
        ''' <summary>
        ''' Stored as a Double with 0 as nz's second argument; this class does not relate it to
        ''' MaxLateFeeDays or check that it is non-negative.
        ''' </summary>
        Public Property MinimumLateFeeAmount As Double
            Get
                Return nz(_MyCompanyInfo2Table.MinimumLateFeeAmount, 0)
            End Get
            Set(value As Double)
                _MyCompanyInfo2Table.MinimumLateFeeAmount = value
            End Set
        End Property
        Public Property ProjectPromptIfWIPExists As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.ProjectPromptIfWIPExists, False)
            End Get
            Set(ByVal value As Boolean)
                _MyCompanyInfo2Table.ProjectPromptIfWIPExists = value
            End Set
        End Property
        ''' <summary>
        ''' Actual and billable rounding are two separate integer columns, so they can hold
        ''' different values; this class only stores the settings and applies no rounding itself.
        ''' </summary>
        Public Property RoundActualTime As Integer
            Get
                Return nz(_MyCompanyInfo2Table.RoundActualTime, 0)
            End Get
            Set(value As Integer)
                _MyCompanyInfo2Table.RoundActualTime = value
            End Set
        End Property
        Public Property RoundBillableTime As Integer
            Get
                Return nz(_MyCompanyInfo2Table.RoundBillableTime, 0)
            End Get
            Set(value As Integer)
                _MyCompanyInfo2Table.RoundBillableTime = value
            End Set
        End Property
        Public Property TimeCardDecimalsActual As Integer
            Get
                Return nz(_MyCompanyInfo2Table.TimeCardDecimalsActual, 0)
            End Get
            Set(value As Integer)
                _MyCompanyInfo2Table.TimeCardDecimalsActual = value
            End Set
        End Property
        ''' <summary>
        ''' A bare Integer, unlike PageMargin and InvoiceFooterSize, which are typed as
        ''' InvoiceManager enums.
        ''' </summary>
        Public Property PaymentCouponLocation As Integer
            Get
                Return nz(_MyCompanyInfo2Table.PaymentCouponLocation, 0)
            End Get
            Set(value As Integer)
                _MyCompanyInfo2Table.PaymentCouponLocation = value
            End Set
        End Property
        ''' <summary>
        ''' The column is returned as an InvoiceManager.PageMargin value with PageMargin.Half as
        ''' nz's second argument; the setter stores any enum value as given, including one outside
        ''' the defined members.
        ''' </summary>
        Public Property PageMargin As InvoiceManager.PageMargin
            Get
                Return nz(_MyCompanyInfo2Table.PageMargin, InvoiceManager.PageMargin.Half)
            End Get
            Set(value As InvoiceManager.PageMargin)
                _MyCompanyInfo2Table.PageMargin = value
            End Set
        End Property

        ''' <summary>
        ''' Same pattern as PageMargin, with FooterSize.OneInch as the second argument.
        ''' </summary>
        Public Property InvoiceFooterSize As InvoiceManager.FooterSize
            Get
                Return nz(_MyCompanyInfo2Table.InvoiceFooterSize, InvoiceManager.FooterSize.OneInch)
            End Get
            Set(value As InvoiceManager.FooterSize)
                _MyCompanyInfo2Table.InvoiceFooterSize = value
            End Set
        End Property

        ''' <summary>
        ''' The four bank fields are plain strings stored exactly as passed; no format, length or
        ''' digit check is made here on the account or routing number.
        ''' </summary>
        Public Property BankAccountNumber As String
            Get
                Return nz(_MyCompanyInfo2Table.BankAccountNumber, "")
            End Get
            Set(ByVal value As String)
                _MyCompanyInfo2Table.BankAccountNumber = value
            End Set
        End Property

        Public Property BankRoutingNumber As String
            Get
                Return nz(_MyCompanyInfo2Table.BankRoutingNumber, "")
            End Get
            Set(ByVal value As String)
                _MyCompanyInfo2Table.BankRoutingNumber = value
            End Set
        End Property

        Public Property BankAddress As String
            Get
                Return nz(_MyCompanyInfo2Table.BankAddress, "")
            End Get
            Set(ByVal value As String)
                _MyCompanyInfo2Table.BankAddress = value
            End Set
        End Property

        Public Property BankCompanyAddress As String
            Get
                Return nz(_MyCompanyInfo2Table.BankCompanyAddress, "")
            End Get
            Set(ByVal value As String)
                _MyCompanyInfo2Table.BankCompanyAddress = value
            End Set
        End Property

        ''' <summary>
        ''' PrintGrandSubtotal and GrandSubtotalDesc are separate columns; setting the description
        ''' does not switch printing on.
        ''' </summary>
        Public Property PrintGrandSubtotal As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.PrintGrandSubtotal, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.PrintGrandSubtotal = value
            End Set
        End Property
        Public Property PrintSecondPageHeader As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.PrintSecondPageHeader, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.PrintSecondPageHeader = value
            End Set
        End Property
        Public Property AlwaysPrintAmountInTotals As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.AlwaysPrintAmountInTotals, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.AlwaysPrintAmountInTotals = value
            End Set
        End Property
        ''' <summary>
        ''' Maps to the fldAllowProjNoteToTC column, so the property name drops the fld prefix that
        ''' the column carries.
        ''' </summary>
        Public Property AllowProjNoteToTC As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.fldAllowProjNoteToTC, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.fldAllowProjNoteToTC = value
            End Set
        End Property
        Public Property UseAcctNumberInDocMgmt As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.UseAcctNumberInDocMgmt, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.UseAcctNumberInDocMgmt = value
            End Set
        End Property
        Public Property SummarizeExpense As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.SummarizeExpense, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.SummarizeExpense = value
            End Set
        End Property
        Public Property PrintExpense As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.PrintExpense, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.PrintExpense = value
            End Set
        End Property

        Public Property HideDollarsInWorkList As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.HideDollarsInWorkList, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.HideDollarsInWorkList = value
            End Set
        End Property

        Public Property GrandSubtotalDesc As String
            Get
                Return nz(_MyCompanyInfo2Table.GrandSubtotalDesc, "")
            End Get
            Set(value As String)
                _MyCompanyInfo2Table.GrandSubtotalDesc = value
            End Set
        End Property
        ''' <summary>
        ''' 3600 is nz's second argument here, not 0 as for most integer settings; the class does
        ''' not define the unit of the margin.
        ''' </summary>
        Public Property TopMargin As Integer
            Get
                Return nz(_MyCompanyInfo2Table.TopMargin, 3600)
            End Get
            Set(value As Integer)
                _MyCompanyInfo2Table.TopMargin = value
            End Set
        End Property

        ''' <summary>
        ''' Maps to the RequireProjectOnlyIfExists column; the TC prefix exists only on the property
        ''' name, so a search by column name must drop it.
        ''' </summary>
        Public Property TCRequireProjectIfExists As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.RequireProjectOnlyIfExists, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.RequireProjectOnlyIfExists = value
            End Set
        End Property

        ''' <summary>
        ''' Likewise maps to the AutoPopulateProjects column without the TC prefix.
        ''' </summary>
        Public Property TCAutoPopulateProjects As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.AutoPopulateProjects, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.AutoPopulateProjects = value
            End Set
        End Property


        Public Property DisableTimeCardCancel As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.DisableTimeCardCancel, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.DisableTimeCardCancel = value
            End Set
        End Property

        Public Property DocumentPromptForCategoryOnDragDrop As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.DocumentPromptForCategoryOnDragDrop, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.DocumentPromptForCategoryOnDragDrop = value
            End Set
        End Property

        Public Property PauseTimersOnNew As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.PauseTimersOnNew, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.PauseTimersOnNew = value
            End Set
        End Property

        Public Property UseWorkListItemsInBudgets As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.UseWorkListItemsInBudgets, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.UseWorkListItemsInBudgets = value
            End Set
        End Property

        Public Property CompleteProjectOnLastAssignment As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.CompleteProjectOnLastAssignment, False)
            End Get
            Set(ByVal value As Boolean)
                _MyCompanyInfo2Table.CompleteProjectOnLastAssignment = value
            End Set
        End Property

        Public Property BalanceToday As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.BalanceToday, False)
            End Get
            Set(ByVal value As Boolean)
                _MyCompanyInfo2Table.BalanceToday = value
            End Set
        End Property

        ''' <summary>
        ''' The path is stored as given; nothing here checks that it exists, is reachable or ends
        ''' with a separator.
        ''' </summary>
        Public Property DocumentArchivePath As String
            Get
                Return nz(_MyCompanyInfo2Table.DocumentArchivePath, "")
            End Get
            Set(ByVal value As String)
                _MyCompanyInfo2Table.DocumentArchivePath = value
            End Set
        End Property

        ''' <summary>
        ''' Reading has a side effect: when nz returns 0 for the column, the getter writes 25 into
        ''' the table object before returning it, and HasChanged is not set. A row whose port was
        ''' never set therefore reads as 25 and holds 25 afterwards.
        ''' </summary>
        Public Property SMTPPort As Integer
            Get
                If nz(MyCompanyInfo2Table.SMTPPort, 0) = 0 Then MyCompanyInfo2Table.SMTPPort = 25
                Return MyCompanyInfo2Table.SMTPPort
            End Get
            Set(value As Integer)
                ' The comparison calls the getter, which can store the 25 default first. Setting
                ' 25 on a row holding 0 then compares equal, so HasChanged stays unset although
                ' the column changed from 0 to 25. Setting 587 on that row sets HasChanged and
                ' stores 587.
                If Not SMTPPort = value Then
                    HasChanged = True
                    MyCompanyInfo2Table.SMTPPort = value
                End If
            End Set
        End Property

        Public Property SMTPSSL As Boolean
            Get
                Return nz(MyCompanyInfo2Table.SMTPSSL, False)
            End Get
            Set(value As Boolean)
                ' Compared with the getter's current value, so assigning the value already held
                ' writes nothing and leaves HasChanged as it was.
                If Not SMTPSSL = value Then
                    HasChanged = True
                    MyCompanyInfo2Table.SMTPSSL = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' This setter and UseProjectBudgets set HasChanged on every assignment, even when the new
        ''' value equals the stored one, unlike the compare-first setters above.
        ''' </summary>
        Public Property DisallowCompletedDelete As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.DisallowCompletedDelete, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.DisallowCompletedDelete = value
                HasChanged = True
            End Set
        End Property

        Public Property UseProjectBudgets As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.UseProjectBudgets, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.UseProjectBudgets = value
                HasChanged = True
            End Set
        End Property

        ''' <summary>
        ''' The column holds one less than the exposed value: the setter stores value - 1 and the
        ''' getter adds 1 to what nz returns. Setting 3 stores 2, which reads back as 3; setting 0
        ''' stores -1. The setter does not set HasChanged.
        ''' </summary>
        Public Property BudgetRollOverOption As Integer
            Get
                Return nz(_MyCompanyInfo2Table.BudgetRollOverOption, 1) + 1
            End Get
            Set(value As Integer)
                _MyCompanyInfo2Table.BudgetRollOverOption = value - 1
            End Set
        End Property

        ''' <summary>
        ''' Default_FYEnding is nz's second argument; the setter stores any DateTime as given and,
        ''' like MaxLateFeeDays, does not set HasChanged.
        ''' </summary>
        Public Property FYEnding As DateTime
            Get
                Return nz(_MyCompanyInfo2Table.FYEnding, Default_FYEnding)
            End Get
            Set(value As DateTime)
                _MyCompanyInfo2Table.FYEnding = value
            End Set
        End Property

        Public Property MaxLateFeeDays As Integer
            Get
                Return nz(_MyCompanyInfo2Table.MaxLateFeeDays, 0)
            End Get
            Set(value As Integer)
                _MyCompanyInfo2Table.MaxLateFeeDays = value
            End Set
        End Property


        ''' <summary>
        ''' Not backed by the table object. Each read runs a DLookup on tblMyCompanyInfo2 for the
        ''' row whose fldCompanyID equals CompanyID, and each write updates that row at once, never
        ''' setting HasChanged. A zero-length array, New Byte(-1) {}, is nz's second argument.
        ''' </summary>
        Public Property CustomGraphic As Byte()
            Get
                Return nz(DLookup("CustomGraphic", "tblMyCompanyInfo2", "fldCompanyID = " & CompanyID), New Byte(-1) {})
            End Get
            Set(value As Byte())
                ' Nothing clears the column with a literal NULL. Any other array, an empty one
                ' included, is sent through the @ImageData parameter rather than built into the
                ' statement text, while CompanyID is formatted into the text in both branches.
                If value Is Nothing Then
                    RunSQL("UPDATE tblMyCompanyInfo2 SET CustomGraphic = NULL WHERE fldCompanyID = " & CompanyID)
                Else
                    RunSQL(String.Format("UPDATE tblMyCompanyInfo2 SET CustomGraphic = @ImageData WHERE fldCompanyID = {0}", CompanyID),
                        New SqlClient.SqlParameter("@ImageData", value))
                End If
            End Set
        End Property
        ''' <summary>
        ''' Neither this nor PromptForFileName sets HasChanged; both only assign the column.
        ''' </summary>
        Public Property RequireFileNames As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.RequireFileNames, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.RequireFileNames = value
            End Set
        End Property
        Public Property PromptForFileName As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.PromptForFileName, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.PromptForFileName = value
            End Set
        End Property

        ''' <summary>
        ''' Reading an unset column stores 5 and sets HasChanged, so the first read on a row without
        ''' a value marks the object changed even when no caller assigned anything. Later reads
        ''' return the stored number unchanged.
        ''' </summary>
        Public Property NotUnprocessedPopupDays As Integer
            Get
                If Not _MyCompanyInfo2Table.NotUnprocessedPopupDays.HasValue Then
                    _MyCompanyInfo2Table.NotUnprocessedPopupDays = 5
                    HasChanged = True
                End If
                Return _MyCompanyInfo2Table.NotUnprocessedPopupDays
            End Get
            Set(value As Integer)
                ' The setter writes and flags only when the value differs from what is stored. An
                ' unset column compares as 5 here, matching the getter's fallback.
                If value <> nz(_MyCompanyInfo2Table.NotUnprocessedPopupDays, 5) Then
                    _MyCompanyInfo2Table.NotUnprocessedPopupDays = value
                    HasChanged = True
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same fill-on-first-read pattern as NotUnprocessedPopupDays, also with 5: the getter
        ''' stores and flags when the column has no value.
        ''' </summary>
        Public Property NotUnprocessedActivityListDays As Integer
            Get
                If Not _MyCompanyInfo2Table.NotUnprocessedActivityListDays.HasValue Then
                    _MyCompanyInfo2Table.NotUnprocessedActivityListDays = 5
                    HasChanged = True
                End If
                Return _MyCompanyInfo2Table.NotUnprocessedActivityListDays
            End Get
            Set(value As Integer)
                ' As in the popup-days setter, an unset column compares as 5, so assigning 5
                ' leaves it unset and HasChanged alone; the next read then fills it in and flags
                ' the change.
                If value <> nz(_MyCompanyInfo2Table.NotUnprocessedActivityListDays, 5) Then
                    _MyCompanyInfo2Table.NotUnprocessedActivityListDays = value
                    HasChanged = True
                End If
            End Set
        End Property

        Public Property AutoSelectFirstBudgetMatch As Boolean
            Get
                ' An unset column is filled with False on the first read, which also sets
                ' HasChanged; the Return that follows relies on the column now having a value.
                If Not _MyCompanyInfo2Table.AutoSelectFirstBudgetMatch.HasValue Then
                    _MyCompanyInfo2Table.AutoSelectFirstBudgetMatch = False
                    HasChanged = True
                End If
                Return _MyCompanyInfo2Table.AutoSelectFirstBudgetMatch
            End Get
            Set(value As Boolean)
                ' The stored side is nullable. An unset column compares as False here, matching
                ' the value the getter fills in.
                If value <> nz(_MyCompanyInfo2Table.AutoSelectFirstBudgetMatch, False) Then
                    _MyCompanyInfo2Table.AutoSelectFirstBudgetMatch = value
                    HasChanged = True
                End If
            End Set
        End Property

        ''' <summary>
        ''' This setter and each one after it through the encrypted password property set HasChanged
        ''' on every assignment, even when the value is unchanged.
        ''' </summary>
        Public Property CompleteCheckListBeforeTask As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.CompleteCheckListBeforeTask, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.CompleteCheckListBeforeTask = value
                HasChanged = True
            End Set
        End Property

        ''' <summary>
        ''' 1 rather than 0 is nz's second argument here; nothing checks that a tax region with the
        ''' assigned ID exists.
        ''' </summary>
        Public Property DefaultTaxRegionID As Integer
            Get
                Return nz(_MyCompanyInfo2Table.DefaultTaxRegionID, 1)
            End Get
            Set(value As Integer)
                _MyCompanyInfo2Table.DefaultTaxRegionID = value
                HasChanged = True
            End Set
        End Property

        ''' <summary>
        ''' The only boolean in this class with True as nz's second argument.
        ''' </summary>
        Public Property ProFileSilentUpdate As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.ProFileSilentUpdate, True)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.ProFileSilentUpdate = value
                HasChanged = True
            End Set
        End Property

        Public Property ProFileUpdateClient As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.ProFileUpdateClient, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.ProFileUpdateClient = value
                HasChanged = True
            End Set
        End Property

        ''' <summary>
        ''' Maps to a column whose name ends in ContactTypes rather than EntityTypes; the string is
        ''' stored as given, with no parsing of any list it may hold.
        ''' </summary>
        Public Property ProFileEntityTypes As String
            Get
                Return nz(_MyCompanyInfo2Table.ProFileContactTypes, "")
            End Get
            Set(value As String)
                _MyCompanyInfo2Table.ProFileContactTypes = value
                HasChanged = True
            End Set
        End Property

        Public Property ProFileDefaultCategory As String
            Get
                Return nz(_MyCompanyInfo2Table.ProFileDefaultCategory, "")
            End Get
            Set(value As String)
                _MyCompanyInfo2Table.ProFileDefaultCategory = value
                HasChanged = True
            End Set
        End Property

        ''' <summary>
        ''' The directory is stored as given; nothing here checks that it exists.
        ''' </summary>
        Public Property ProFileDefaultDirectory As String
            Get
                Return nz(_MyCompanyInfo2Table.ProFileDefaultDirectory, "")
            End Get
            Set(value As String)
                _MyCompanyInfo2Table.ProFileDefaultDirectory = value
                HasChanged = True
            End Set
        End Property

        Public Property ProFileUpdateCompleted As Boolean
            Get
                Return nz(_MyCompanyInfo2Table.ProFileUpdateCompleted, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.ProFileUpdateCompleted = value
                HasChanged = True
            End Set
        End Property

        ''' <summary>
        ''' Kept only in encrypted form. The getter calls Decrypt only when the stored text is
        ''' non-empty, and otherwise returns an empty string without calling it. The setter passes
        ''' every value, an empty one included, through Encrypt before storing it.
        ''' </summary>
        Public Property DemandForceAPIKey As String
            Get
                Dim strAPIKey As String = ""
                If Not String.IsNullOrEmpty(Me.MyCompanyInfo2Table.DemandForceAPIKey) Then
                    strAPIKey = Decrypt(Me.MyCompanyInfo2Table.DemandForceAPIKey)
                End If
                Return strAPIKey
            End Get
            Set(value As String)
                Me.MyCompanyInfo2Table.DemandForceAPIKey = Encrypt((value))
                HasChanged = True
            End Set
        End Property

        ''' <summary>
        ''' Same encrypt-on-write, decrypt-on-read handling as the API key, with the same
        ''' empty-string shortcut on read.
        ''' </summary>
        Public Property DemandForceUserName As String
            Get
                Dim strUserName As String = ""
                If Not String.IsNullOrEmpty(Me.MyCompanyInfo2Table.DemandForceUserName) Then
                    strUserName = Decrypt(Me.MyCompanyInfo2Table.DemandForceUserName)
                End If
                Return strUserName
            End Get
            Set(value As String)
                Me.MyCompanyInfo2Table.DemandForceUserName = Encrypt((value))
                HasChanged = True
            End Set
        End Property

        ''' <summary>
        ''' Same handling as the user name and API key properties.
        ''' </summary>
        Public Property DemandForcePassword As String
            Get
                Dim strPassword As String = ""
                If Not String.IsNullOrEmpty(Me.MyCompanyInfo2Table.DemandForcePassword) Then
                    strPassword = Decrypt(Me.MyCompanyInfo2Table.DemandForcePassword)
                End If
                Return strPassword
            End Get
            Set(value As String)
                Me.MyCompanyInfo2Table.DemandForcePassword = Encrypt((value))
                HasChanged = True
            End Set
        End Property

        ''' <summary>
        ''' Bypasses the table object: each read runs a DLookup and each write runs an UPDATE at
        ''' once, without HasChanged. The T-SQL IsNull in the looked-up expression turns a NULL
        ''' column into an empty string before it reaches this code.
        ''' </summary>
        Public Property DemandForceSettings As String
            Get
                Return DLookup("IsNull(DemandForceSettings, '')", "tblMyCompanyInfo2", $"fldCompanyID = {CompanyID}")
            End Get
            Set(value As String)
                ' The settings text goes through the @Settings parameter; only CompanyID is
                ' interpolated into the statement.
                RunSQL($"UPDATE tblMyCompanyInfo2 SET DemandForceSettings = @Settings WHERE fldCompanyID = {CompanyID}",
                    New SqlClient.SqlParameter("@Settings", value))
            End Set
        End Property

        ''' <summary>
        ''' Read straight from the database, where IsNull(...,0) turns a NULL column into 0, so the
        ''' Boolean result is False for an unset row.
        ''' </summary>
        Public Property DemandForceSyncNow As Boolean
            Get
                Return DLookup("IsNull(DemandForceSyncNow,0)", "tblMyCompanyInfo2", $"fldCompanyID = {CompanyID}")
            End Get
            Set(value As Boolean)
                ' Writes the literal 1 or 0 for True or False; the change reaches the database at
                ' once and does not go through HasChanged.
                RunSQL($"UPDATE tblMyCompanyInfo2 SET DemandForceSyncNow = {If(value, 1, 0)} WHERE fldCompanyID = {CompanyID}")
            End Set
        End Property

        ''' <summary>
        ''' Table-backed again, with a compare-first setter: HasChanged is set and the column
        ''' written only when the value differs from what the getter returns.
        ''' </summary>
        Public Property DemandForceSyncEnabled As Boolean
            Get
                Return nz(MyCompanyInfo2Table.DemandForceSyncEnabled, False)
            End Get
            Set(value As Boolean)
                If value <> DemandForceSyncEnabled Then
                    HasChanged = True
                    MyCompanyInfo2Table.DemandForceSyncEnabled = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same compare-first pattern as the property above; assigning the current value writes
        ''' nothing and leaves HasChanged as it was.
        ''' </summary>
        Public Property AllowProjectCompleteOnTimer As Boolean
            Get
                Return nz(MyCompanyInfo2Table.AllowProjectCompleteOnTimer, False)
            End Get
            Set(value As Boolean)
                If value <> AllowProjectCompleteOnTimer Then
                    HasChanged = True
                    MyCompanyInfo2Table.AllowProjectCompleteOnTimer = value
                End If
            End Set
        End Property

    End Class

End Class
