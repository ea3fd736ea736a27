' Exposes the settings held on one company info row (reached as MyCompanyInfo2Table or
' _MyCompanyInfo2Table) as typed properties, covering time cards, notes, Lacerte sync, QuickBooks
' silent updates, letterhead placement, invoice number ranges, document categories and portal
' options. Getters pass nullable columns through Utility.nz, so an unset column reads as a fixed
' default, a RegistrySettings value or a looked-up ID. Setters write back to the same row and
' raise the shared HasChanged flag. Some setters compare with the current value first, while
' others write and flag on every assignment. Two portal properties live only in private fields,
' not on the row.
Imports System.Data.Linq
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports NLog
Imports PortalServiceModel

Partial Public Class MyCompany
    Implements IDisposable
    Partial Public Class MyCompanyInfo2
        Implements IDisposable
        ''' <summary>
        ''' An unset column reads as False. The setter compares against that defaulted reading, so
        ''' assigning False to a null column skips the write, leaves the column null and does not
        ''' raise HasChanged.
        ''' </summary>
        Public Property ShowAllAssignmentsInTimeCards() As Boolean
            Get
                Return Utility.nz(MyCompanyInfo2Table.ShowAllAssignmentsInTimeCards, False)
            End Get
            Set(value As Boolean)
                If value <> ShowAllAssignmentsInTimeCards Then
                    HasChanged = True
                    MyCompanyInfo2Table.ShowAllAssignmentsInTimeCards = value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Uses the same compare-then-write pattern. HasChanged is raised only when the new value
        ''' differs from what the getter currently reports, with null reading as False.
        ''' </summary>
        Public Property ShowBudgetsInTimeCards() As Boolean
            Get
                Return Utility.nz(MyCompanyInfo2Table.ShowBudgetsInTimeCards, False)
            End Get
            Set(value As Boolean)
                If value <> ShowBudgetsInTimeCards Then
                    HasChanged = True
                    MyCompanyInfo2Table.ShowBudgetsInTimeCards = value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Passed through as Integer? with no default, so callers can receive Nothing. The setter
        ''' has no comparison, so it raises HasChanged on every assignment, even when the same ID is
        ''' assigned again.
        ''' </summary>
        Public Property CompanyCountryID() As Integer?
            Get
                Return MyCompanyInfo2Table.fldCompanyCountryID
            End Get
            Set(value As Integer?)
                HasChanged = True
                MyCompanyInfo2Table.fldCompanyCountryID = value
            End Set
        End Property
        ''' <summary>
        ''' An unset column reads as True. For example, if the column is null and True is assigned,
        ''' the getter already returns True, so the If is skipped and the column stays null.
        ''' Assigning False writes False and raises HasChanged.
        ''' </summary>
        Public Property AddNoteContactSent() As Boolean
            Get
                Return Utility.nz(MyCompanyInfo2Table.AddNoteContactSent, True)
            End Get
            Set(value As Boolean)
                If value <> AddNoteContactSent Then
                    HasChanged = True
                    MyCompanyInfo2Table.AddNoteContactSent = value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Defaults to True like AddNoteContactSent, so only assigning False to an unset column
        ''' causes a write.
        ''' </summary>
        Public Property AddNoteInvoiceSent() As Boolean
            Get
                Return Utility.nz(MyCompanyInfo2Table.AddNoteInvoiceSent, True)
            End Get
            Set(value As Boolean)
                If value <> AddNoteInvoiceSent Then
                    HasChanged = True
                    MyCompanyInfo2Table.AddNoteInvoiceSent = value
                End If
            End Set
        End Property
        ''' <summary>
        ''' An unset column reads as False, and only a differing value is written and flagged.
        ''' </summary>
        Public Property ProFileCreateProject() As Boolean
            Get
                Return Utility.nz(MyCompanyInfo2Table.ProFileCreateProject, False)
            End Get
            Set(value As Boolean)
                If value <> ProFileCreateProject Then
                    HasChanged = True
                    MyCompanyInfo2Table.ProFileCreateProject = value
                End If
            End Set
        End Property
        ''' <summary>
        ''' A null column reads as 0. A write and HasChanged happen only when the value actually
        ''' differs from that reading, so assigning 0 to a null column does nothing.
        ''' </summary>
        Public Property LacerteYear() As Integer
            Get
                Return Utility.nz(MyCompanyInfo2Table.LacerteYear, 0)
            End Get
            Set(value As Integer)
                If value <> LacerteYear Then
                    HasChanged = True
                    MyCompanyInfo2Table.LacerteYear = value
                    ' When a real change lands on 0, a diagnostic exception carrying the current
                    ' stack trace is handed to Utility.HandleExceptionXML, so the caller that
                    ' cleared the year can be traced. The exception is passed in, not thrown here,
                    ' and the new value is already stored.
                    If value = 0 Then
                        Utility.HandleExceptionXML(New Exception("Lacerte Year set to 0 - Stack Trace: " & Environment.StackTrace.ToString))
                    End If
                End If
            End Set
        End Property
        ''' <summary>
        ''' An unset column reads as False. The comparison keeps repeated assignments of the same
        ''' value from raising HasChanged.
        ''' </summary>
        Public Property SyncToLacerte() As Boolean
            Get
                Return Utility.nz(MyCompanyInfo2Table.SyncToLacerte, False)
            End Get
            Set(value As Boolean)
                If value <> SyncToLacerte Then
                    HasChanged = True

                    MyCompanyInfo2Table.SyncToLacerte = value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Stored as free text, and an unset column reads as "1". VB string &lt;&gt; treats Nothing
        ''' and "" as equal, so switching between those two never counts as a change.
        ''' </summary>
        Public Property LacerteContactTypes() As String
            Get
                Return Utility.nz(MyCompanyInfo2Table.LacerteContactTypes, "1")
            End Get
            Set(value As String)
                If value <> LacerteContactTypes Then
                    HasChanged = True

                    MyCompanyInfo2Table.LacerteContactTypes = value
                End If
            End Set
        End Property
        ''' <summary>
        ''' An unset column reads as False, and only differing values are written.
        ''' </summary>
        Public Property LacerteSilentUpdate() As Boolean
            Get
                Return Utility.nz(MyCompanyInfo2Table.LacerteSilentUpdate, False)
            End Get
            Set(value As Boolean)
                If value <> LacerteSilentUpdate Then
                    HasChanged = True
                    MyCompanyInfo2Table.LacerteSilentUpdate = value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Unlike most flags here, an unset column reads as True, so the lock is on until False is
        ''' explicitly stored.
        ''' </summary>
        Public Property LacerteUpdateLocked() As Boolean
            Get
                Return Utility.nz(MyCompanyInfo2Table.LacerteUpdateLocked, True)
            End Get
            Set(value As Boolean)
                If value <> LacerteUpdateLocked Then
                    HasChanged = True
                    MyCompanyInfo2Table.LacerteUpdateLocked = value
                End If
            End Set
        End Property
        ''' <summary>
        ''' A null column reads as an empty string. The setter has no comparison, so every
        ''' assignment writes the column and raises HasChanged, even with an unchanged path.
        ''' </summary>
        Public Property ProFileDefaultDirectoryT2() As String
            Get
                Return Utility.nz(_MyCompanyInfo2Table.ProFileDefaultDirectoryT2, "")
            End Get
            Set(value As String)
                _MyCompanyInfo2Table.ProFileDefaultDirectoryT2 = value
                HasChanged = True
            End Set
        End Property
        ''' <summary>
        ''' Has the same unconditional write-and-flag behaviour as ProFileDefaultDirectoryT2.
        ''' </summary>
        Public Property ProFileDefaultDirectoryT3() As String
            Get
                Return Utility.nz(_MyCompanyInfo2Table.ProFileDefaultDirectoryT3, "")
            End Get
            Set(value As String)
                _MyCompanyInfo2Table.ProFileDefaultDirectoryT3 = value
                HasChanged = True
            End Set
        End Property
        ''' <summary>
        ''' Has the same unconditional write-and-flag behaviour as the other ProFile directory
        ''' properties.
        ''' </summary>
        Public Property ProFileDefaultDirectoryOther() As String
            Get
                Return Utility.nz(_MyCompanyInfo2Table.ProFileDefaultDirectoryOther, "")
            End Get
            Set(value As String)
                _MyCompanyInfo2Table.ProFileDefaultDirectoryOther = value
                HasChanged = True
            End Set
        End Property
        ''' <summary>
        ''' A null column reads as an empty string. Every assignment writes the column and raises
        ''' HasChanged.
        ''' </summary>
        Public Property LacerteExecutablePath() As String
            Get
                Return Utility.nz(_MyCompanyInfo2Table.LacerteExecutablePath, "")
            End Get
            Set(value As String)
                _MyCompanyInfo2Table.LacerteExecutablePath = value
                HasChanged = True
                ' In VB, value = "" is also true when value is Nothing. Assigning either one
                ' reports "Lacerte File Path Cleared" through Utility.HandleExceptionXML, even if
                ' the path was already empty, because this check is not guarded by a comparison
                ' with the old value.
                If value = "" Then
                    Utility.HandleExceptionXML(New Exception("Lacerte File Path Cleared"))
                End If
            End Set
        End Property
        ''' <summary>
        ''' The QuickBooks flags from here on write the column before raising HasChanged, which is
        ''' the reverse of the order above. Nothing between the two steps reads the flag, so the
        ''' order has no effect. Each one reads False when unset.
        ''' </summary>
        Public Property QuickBooksSilentUpdate() As Boolean
            Get
                Return Utility.nz(MyCompanyInfo2Table.QuickBooksSilentUpdate, False)
            End Get
            Set(value As Boolean)
                If value <> QuickBooksSilentUpdate Then
                    MyCompanyInfo2Table.QuickBooksSilentUpdate = value
                    HasChanged = True
                End If
            End Set
        End Property
        Public Property QuickBooksSilentUpdateContacts() As Boolean
            Get
                Return Utility.nz(MyCompanyInfo2Table.QuickBooksSilentUpdateContacts, False)
            End Get
            Set(value As Boolean)
                If value <> QuickBooksSilentUpdateContacts Then
                    MyCompanyInfo2Table.QuickBooksSilentUpdateContacts = value
                    HasChanged = True
                End If
            End Set
        End Property
        ''' <summary>
        ''' An unset column reads as False, so assigning True is the first change that stores a
        ''' value.
        ''' </summary>
        Public Property QuickBooksPromptUpdateContacts() As Boolean
            Get
                Return Utility.nz(MyCompanyInfo2Table.QuickBooksPromptUpdateContacts, False)
            End Get
            Set(value As Boolean)
                If value <> QuickBooksPromptUpdateContacts Then
                    MyCompanyInfo2Table.QuickBooksPromptUpdateContacts = value
                    HasChanged = True
                End If
            End Set
        End Property
        Public Property QuickBooksSilentUpdateInvoices() As Boolean
            Get
                Return Utility.nz(MyCompanyInfo2Table.QuickBooksSilentUpdateInvoices, False)
            End Get
            Set(value As Boolean)
                If value <> QuickBooksSilentUpdateInvoices Then
                    MyCompanyInfo2Table.QuickBooksSilentUpdateInvoices = value
                    HasChanged = True
                End If
            End Set
        End Property
        Public Property QuickBooksSilentUpdatePayments() As Boolean
            Get
                Return Utility.nz(MyCompanyInfo2Table.QuickBooksSilentUpdatePayments, False)
            End Get
            Set(value As Boolean)
                If value <> QuickBooksSilentUpdatePayments Then
                    MyCompanyInfo2Table.QuickBooksSilentUpdatePayments = value
                    HasChanged = True
                End If
            End Set
        End Property
        Public Property QuickBooksSilentUpdateTimeCards() As Boolean
            Get
                Return Utility.nz(MyCompanyInfo2Table.QuickBooksSilentUpdateTimeCards, False)
            End Get
            Set(value As Boolean)
                If value <> QuickBooksSilentUpdateTimeCards Then
                    MyCompanyInfo2Table.QuickBooksSilentUpdateTimeCards = value
                    HasChanged = True
                End If
            End Set
        End Property
        Public Property QuickBooksSilentUpdateStaff() As Boolean
            Get
                Return Utility.nz(MyCompanyInfo2Table.QuickBooksSilentUpdateStaff, False)
            End Get
            Set(value As Boolean)
                If value <> QuickBooksSilentUpdateStaff Then
                    MyCompanyInfo2Table.QuickBooksSilentUpdateStaff = value
                    HasChanged = True
                End If
            End Set
        End Property
        Public Property QuickBooksSilentUpdateGL() As Boolean
            Get
                Return Utility.nz(MyCompanyInfo2Table.QuickBooksSilentUpdateGL, False)
            End Get
            Set(value As Boolean)
                If value <> QuickBooksSilentUpdateGL Then
                    MyCompanyInfo2Table.QuickBooksSilentUpdateGL = value
                    HasChanged = True
                End If
            End Set
        End Property
        ''' <summary>
        ''' The column holds integers as one delimited string, and a null column reads as an empty
        ''' list source (""). The list is rebuilt from the stored text on every read, so any change
        ''' must be assigned back through the setter to reach the column.
        ''' </summary>
        Public Property QuickBooksSilentUpdateContactTypes() As List(Of Integer)
            Get
                Return Utility.GetIntListFromDelimitedString(Utility.nz(MyCompanyInfo2Table.QuickBooksSilentUpdateContactTypes, ""))
            End Get
            Set(value As List(Of Integer))
                ' The incoming list is serialized first, and the text is compared with the stored
                ' text, with null treated as "". A write and HasChanged happen only when the
                ' serialized strings differ.
                Dim valueString = Utility.GetDelimitedStringFromIntList(value)
                If Utility.nz(MyCompanyInfo2Table.QuickBooksSilentUpdateContactTypes, "") <> valueString Then
                    MyCompanyInfo2Table.QuickBooksSilentUpdateContactTypes = valueString
                    HasChanged = True
                End If
            End Set
        End Property
        ''' <summary>
        ''' Uses the same delimited-string storage and text comparison as
        ''' QuickBooksSilentUpdateContactTypes.
        ''' </summary>
        Public Property QuickBooksSilentUpdateEntityTypes() As List(Of Integer)
            Get
                Return Utility.GetIntListFromDelimitedString(Utility.nz(MyCompanyInfo2Table.QuickBooksSilentUpdateEntityTypes, ""))
            End Get
            Set(value As List(Of Integer))
                Dim valueString = Utility.GetDelimitedStringFromIntList(value)
                If Utility.nz(MyCompanyInfo2Table.QuickBooksSilentUpdateEntityTypes, "") <> valueString Then
                    MyCompanyInfo2Table.QuickBooksSilentUpdateEntityTypes = valueString
                    HasChanged = True
                End If
            End Set
        End Property
        ''' <summary>
        ''' Falls back to RegistrySettings.UseTitleCase while the column is null, so the registry
        ''' value governs until something is stored. The setter always writes and flags, so
        ''' assigning the same value as the registry still pins it in the column.
        ''' </summary>
        Public Property LacerteSyncUseTitleCase() As Boolean
            Get
                Return Utility.nz(_MyCompanyInfo2Table.LacerteSyncUseTitleCase, RegistrySettings.UseTitleCase)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.LacerteSyncUseTitleCase = value
                HasChanged = True
            End Set
        End Property
        ''' <summary>
        ''' Falls back to RegistrySettings.ImportChildren while unset. Any assignment stores the
        ''' value on the row and raises HasChanged.
        ''' </summary>
        Public Property LacerteSyncImportChildren() As Boolean
            Get
                Return Utility.nz(_MyCompanyInfo2Table.LacerteSyncImportChildren, RegistrySettings.ImportChildren)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.LacerteSyncImportChildren = value
                HasChanged = True
            End Set
        End Property
        ''' <summary>
        ''' An unset column reads as False. The setter writes and flags on every assignment, with no
        ''' comparison.
        ''' </summary>
        Public Property MakeNotesPermanent() As Boolean
            Get
                Return Utility.nz(_MyCompanyInfo2Table.MakeNotesPermanent, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.MakeNotesPermanent = value
                HasChanged = True
            End Set
        End Property
        ''' <summary>
        ''' An unset column reads as True. As with the other unguarded setters through
        ''' AddToPermanentNote, assigning the current value still raises HasChanged.
        ''' </summary>
        Public Property IncludeInFormLettersMain() As Boolean
            Get
                Return Utility.nz(_MyCompanyInfo2Table.IncludeInFormLettersMain, True)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.IncludeInFormLettersMain = value
                HasChanged = True
            End Set
        End Property
        ''' <summary>
        ''' Defaults to True and always writes and flags, like IncludeInFormLettersMain.
        ''' </summary>
        Public Property IncludeInFormLettersAlt() As Boolean
            Get
                Return Utility.nz(_MyCompanyInfo2Table.IncludeInFormLettersAlt, True)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.IncludeInFormLettersAlt = value
                HasChanged = True
            End Set
        End Property
        ''' <summary>
        ''' Defaults to True while unset, and every assignment is stored and flagged.
        ''' </summary>
        Public Property CreateProjectOnLacerteClientCreation() As Boolean
            Get
                Return Utility.nz(_MyCompanyInfo2Table.CreateProjectOnLacerteClientCreation, True)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.CreateProjectOnLacerteClientCreation = value
                HasChanged = True
            End Set
        End Property
        ''' <summary>
        ''' Defaults to False while unset, and every assignment is stored and flagged.
        ''' </summary>
        Public Property AllowNoteToTC() As Boolean
            Get
                Return Utility.nz(_MyCompanyInfo2Table.AllowNoteToTC, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.AllowNoteToTC = value
                HasChanged = True
            End Set
        End Property
        ''' <summary>
        ''' An unset column reads as True, so SSN/FEIN syncing is on until False is stored.
        ''' </summary>
        Public Property LacerteSyncSSNFEIN() As Boolean
            Get
                Return Utility.nz(_MyCompanyInfo2Table.LacerteSyncSSNFEIN, True)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.LacerteSyncSSNFEIN = value
                HasChanged = True
            End Set
        End Property
        ''' <summary>
        ''' Defaults to False while unset, and every assignment is stored and flagged.
        ''' </summary>
        Public Property LacerteSyncPasswordProtected() As Boolean
            Get
                Return Utility.nz(_MyCompanyInfo2Table.LacerteSyncPasswordProtected, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.LacerteSyncPasswordProtected = value
                HasChanged = True
            End Set
        End Property
        ''' <summary>
        ''' A null column reads as 2880. The setter stores any integer without range checks and
        ''' always raises HasChanged.
        ''' </summary>
        Public Property LetterheadCustomHeight() As Integer
            Get
                Return Utility.nz(_MyCompanyInfo2Table.LetterheadCustomHeight, 2880)
            End Get
            Set(value As Integer)
                _MyCompanyInfo2Table.LetterheadCustomHeight = value
                HasChanged = True
            End Set
        End Property
        ''' <summary>
        ''' A null column reads as 10080. The value is stored without range checks.
        ''' </summary>
        Public Property LetterheadCustomWidth() As Integer
            Get
                Return Utility.nz(_MyCompanyInfo2Table.LetterheadCustomWidth, 10080)
            End Get
            Set(value As Integer)
                _MyCompanyInfo2Table.LetterheadCustomWidth = value
                HasChanged = True
            End Set
        End Property
        ''' <summary>
        ''' A null column reads as 0. The value is stored without range checks.
        ''' </summary>
        Public Property LetterheadCustomXPosition() As Integer
            Get
                Return Utility.nz(_MyCompanyInfo2Table.LetterheadCustomXPosition, 0)
            End Get
            Set(value As Integer)
                _MyCompanyInfo2Table.LetterheadCustomXPosition = value
                HasChanged = True
            End Set
        End Property
        ''' <summary>
        ''' A null column reads as 0. The value is stored without range checks.
        ''' </summary>
        Public Property LetterheadCustomYPosition() As Integer
            Get
                Return Utility.nz(_MyCompanyInfo2Table.LetterheadCustomYPosition, 0)
            End Get
            Set(value As Integer)
                _MyCompanyInfo2Table.LetterheadCustomYPosition = value
                HasChanged = True
            End Set
        End Property
        ''' <summary>
        ''' Defaults to False. The four custom dimensions above keep their own values whatever this
        ''' flag holds.
        ''' </summary>
        Public Property LetterheadUseCustomPosition() As Boolean
            Get
                Return Utility.nz(_MyCompanyInfo2Table.LetterheadUseCustomPosition, False)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.LetterheadUseCustomPosition = value
                HasChanged = True
            End Set
        End Property
        ''' <summary>
        ''' Defaults to True while unset, and every assignment is stored and flagged.
        ''' </summary>
        Public Property AddToPermanentNote() As Boolean
            Get
                Return Utility.nz(_MyCompanyInfo2Table.AddToPermanentNote, True)
            End Get
            Set(value As Boolean)
                _MyCompanyInfo2Table.AddToPermanentNote = value
                HasChanged = True
            End Set
        End Property
        ''' <summary>
        ''' The getter never returns an empty value. If the column is null, it fills the column from
        ''' Utility.DLookup on RangeID in tblInvoiceNumberRanges and returns that, so later reads
        ''' reuse the stored ID instead of looking it up again.
        ''' </summary>
        Public Property SelectedInvoiceNumberRangeID() As Integer
            Get
                If Not _MyCompanyInfo2Table.SelectedInvoiceNumberRangeID.HasValue Then
                    ' The lookup result goes through CInt, and the converted value is written
                    ' straight onto the row before .Value is read.
                    _MyCompanyInfo2Table.SelectedInvoiceNumberRangeID = CInt(Utility.DLookup("RangeID", "tblInvoiceNumberRanges", ""))
                End If
                Return _MyCompanyInfo2Table.SelectedInvoiceNumberRangeID.Value
            End Get
            Set(value As Integer)
                ' When the column is null, the lifted <> yields Nothing, which OrElse treats as
                ' false. The explicit Is Nothing test is what makes the first assignment to an
                ' empty column always write and flag.
                If (_MyCompanyInfo2Table.SelectedInvoiceNumberRangeID <> value) OrElse (_MyCompanyInfo2Table.SelectedInvoiceNumberRangeID Is Nothing) Then
                    _MyCompanyInfo2Table.SelectedInvoiceNumberRangeID = value
                    HasChanged = True
                End If
            End Set
        End Property
        ''' <summary>
        ''' Declared Integer?, but the getter substitutes 0 for null, so callers never see Nothing
        ''' even though the column can hold it.
        ''' </summary>
        Public Property Note2DocumentCategory As Integer?
            Get
                Return Utility.nz(_MyCompanyInfo2Table.fldNote2DocumentCategory, 0)
            End Get
            Set(value As Integer?)
                ' The Xor catches a null on exactly one side, because lifted <> with a null yields
                ' Nothing, which OrElse treats as false. For example: stored null and 5 assigned
                ' gives True Xor… = True, so it writes. Stored 3 and 3 assigned: both checks are
                ' false, so it skips. Stored null and Nothing assigned: it skips.
                If (_MyCompanyInfo2Table.fldNote2DocumentCategory.HasValue Xor value.HasValue) OrElse (_MyCompanyInfo2Table.fldNote2DocumentCategory <> value) Then
                    _MyCompanyInfo2Table.fldNote2DocumentCategory = value
                    HasChanged = True
                End If
            End Set
        End Property
        ''' <summary>
        ''' Uses the same null-aware comparison as Note2DocumentCategory, and reads as 0 when unset.
        ''' </summary>
        Public Property ToDo2DocumentCategory As Integer?
            Get
                Return Utility.nz(_MyCompanyInfo2Table.fldToDo2DocumentCategory, 0)
            End Get
            Set(value As Integer?)
                If (_MyCompanyInfo2Table.fldToDo2DocumentCategory.HasValue Xor value.HasValue) OrElse (_MyCompanyInfo2Table.fldToDo2DocumentCategory <> value) Then
                    _MyCompanyInfo2Table.fldToDo2DocumentCategory = value
                    HasChanged = True
                End If
            End Set
        End Property
        ''' <summary>
        ''' Uses the same null-aware comparison as Note2DocumentCategory, and reads as 0 when unset.
        ''' </summary>
        Public Property Call2DocumentCategory As Integer?
            Get
                Return Utility.nz(_MyCompanyInfo2Table.fldCall2DocumentCategory, 0)
            End Get
            Set(value As Integer?)
                If (_MyCompanyInfo2Table.fldCall2DocumentCategory.HasValue Xor value.HasValue) OrElse (_MyCompanyInfo2Table.fldCall2DocumentCategory <> value) Then
                    _MyCompanyInfo2Table.fldCall2DocumentCategory = value
                    HasChanged = True
                End If
            End Set
        End Property
        ''' <summary>
        ''' Uses the same null-aware comparison as Note2DocumentCategory, and reads as 0 when unset.
        ''' </summary>
        Public Property Appt2DocumentCategory As Integer?
            Get
                Return Utility.nz(_MyCompanyInfo2Table.fldAppt2DocumentCategory, 0)
            End Get
            Set(value As Integer?)
                If (_MyCompanyInfo2Table.fldAppt2DocumentCategory.HasValue Xor value.HasValue) OrElse (_MyCompanyInfo2Table.fldAppt2DocumentCategory <> value) Then
                    _MyCompanyInfo2Table.fldAppt2DocumentCategory = value
                    HasChanged = True
                End If
            End Set
        End Property
        ''' <summary>
        ''' A null column reads as 0. The extra HasValue test means assigning 0 to a null column
        ''' still stores 0 and raises HasChanged, unlike the Boolean properties, where assigning the
        ''' default leaves the column null.
        ''' </summary>
        Public Property PortalScheduleRequestDefaultEventTypeID() As Integer
            Get
                Return Utility.nz(_MyCompanyInfo2Table.PortalScheduleRequestDefaultEventTypeID, 0)
            End Get
            Set(value As Integer)
                If value <> PortalScheduleRequestDefaultEventTypeID OrElse Not _MyCompanyInfo2Table.PortalScheduleRequestDefaultEventTypeID.HasValue Then
                    _MyCompanyInfo2Table.PortalScheduleRequestDefaultEventTypeID = value
                    HasChanged = True
                End If
            End Set
        End Property
        ''' <summary>
        ''' A null column reads as an empty string. Because the setter also writes when the column
        ''' is Nothing, assigning "" to a null column stores "" and flags, even though VB string
        ''' &lt;&gt; would call them equal.
        ''' </summary>
        Public Property PortalApiKey As String
            Get
                Return Utility.nz(_MyCompanyInfo2Table.PortalApiKey, "")
            End Get
            Set(value As String)
                If value <> PortalApiKey OrElse _MyCompanyInfo2Table.PortalApiKey Is Nothing Then
                    _MyCompanyInfo2Table.PortalApiKey = value
                    HasChanged = True
                End If
            End Set
        End Property

        ''' <summary>
        ''' Uses the same rules as PortalApiKey: null reads as String.Empty, and the first
        ''' assignment to a null column always writes and flags.
        ''' </summary>
        Public Property Portal2APIKey As String
            Get
                Return Utility.nz(_MyCompanyInfo2Table.Portal2APIKey, String.Empty)
            End Get
            Set(value As String)
                If value <> Portal2APIKey OrElse _MyCompanyInfo2Table.Portal2APIKey Is Nothing Then
                    _MyCompanyInfo2Table.Portal2APIKey = value
                    HasChanged = True
                End If
            End Set
        End Property

        ''' <summary>
        ''' Backed by the private field _portal2SubDomain instead of the row. The setter stores the
        ''' value without touching HasChanged, and null reads as String.Empty.
        ''' </summary>
        Public Property Portal2SubDomain As String
            Get
                Return Utility.nz(_portal2SubDomain, String.Empty)
            End Get
            Set(value As String)
                _portal2SubDomain = value
            End Set
        End Property
        ''' <summary>
        ''' Backed by _portal2LogoExt rather than the row. Assignments do not raise HasChanged, and
        ''' null reads as String.Empty.
        ''' </summary>
        Public Property Portal2LogoExt As String
            Get
                Return Utility.nz(_portal2LogoExt, String.Empty)
            End Get
            Set(value As String)
                _portal2LogoExt = value
            End Set
        End Property
        ''' <summary>
        ''' A null column reads as a fixed fallback sender. The setter compares with the raw column,
        ''' not the getter. For example, assigning the fallback text to a null column counts as a
        ''' change and stores it, while assigning "" to a null column is equal under VB string
        ''' rules, so nothing is written.
        ''' </summary>
        Public Property PortalEmailsFrom() As String
            Get
                Return Utility.nz(_MyCompanyInfo2Table.PortalEmailsFrom, "no-reply@mail.example")
            End Get
            Set(value As String)
                If value <> _MyCompanyInfo2Table.PortalEmailsFrom Then
                    _MyCompanyInfo2Table.PortalEmailsFrom = value
                    HasChanged = True
                End If
            End Set
        End Property
        ''' <summary>
        ''' A null column reads as "No-Reply". The setter compares against the raw column, so
        ''' assigning that text to an unset column stores it and raises HasChanged.
        ''' </summary>
        Public Property PortalEmailFromDisplayAs() As String
            Get
                Return Utility.nz(_MyCompanyInfo2Table.PortalEmailsFromDisplay, "No-Reply")
            End Get
            Set(value As String)
                If value <> _MyCompanyInfo2Table.PortalEmailsFromDisplay Then
                    _MyCompanyInfo2Table.PortalEmailsFromDisplay = value
                    HasChanged = True
                End If
            End Set
        End Property
        ''' <summary>
        ''' A null column reads as Utility.NullDate. When the column is null, the lifted &lt;&gt;
        ''' gives Nothing, so the Is Nothing test is what lets the first date be stored.
        ''' </summary>
        Public Property ModifiedDate() As Date
            Get
                Return Utility.nz(_MyCompanyInfo2Table.ModifiedDate, Utility.NullDate)
            End Get
            Set(value As Date)
                If value <> _MyCompanyInfo2Table.ModifiedDate OrElse _MyCompanyInfo2Table.ModifiedDate Is Nothing Then
                    _MyCompanyInfo2Table.ModifiedDate = value
                    ' Setting the flag only when it is False has the same effect as assigning True
                    ' unconditionally.
                    If Me.HasChanged = False Then
                        Me.HasChanged = True
                    End If
                End If
            End Set
        End Property
        ''' <summary>
        ''' A null column reads as 0. Because the Is Nothing test runs first, assigning 0 to a null
        ''' column still writes 0 and raises HasChanged.
        ''' </summary>
        Public Property PortalDocManagementProject() As Integer
            Get
                Return Utility.nz(_MyCompanyInfo2Table.fldPortalDocManagementProject, 0)
            End Get
            Set(value As Integer)
                If _MyCompanyInfo2Table.fldPortalDocManagementProject Is Nothing OrElse value <> _MyCompanyInfo2Table.fldPortalDocManagementProject Then
                    _MyCompanyInfo2Table.fldPortalDocManagementProject = value
                    If Me.HasChanged = False Then
                        Me.HasChanged = True
                    End If
                End If
            End Set
        End Property
        ''' <summary>
        ''' A null column reads as 1. As with PortalDocManagementProject, the first assignment to a
        ''' null column always writes, even if it equals that default.
        ''' </summary>
        Public Property PortalDocManagementYear() As Integer
            Get
                Return Utility.nz(_MyCompanyInfo2Table.fldPortalDocManagementYear, 1)
            End Get
            Set(value As Integer)
                If _MyCompanyInfo2Table.fldPortalDocManagementYear Is Nothing OrElse value <> _MyCompanyInfo2Table.fldPortalDocManagementYear Then
                    _MyCompanyInfo2Table.fldPortalDocManagementYear = value
                    If Me.HasChanged = False Then
                        Me.HasChanged = True
                    End If
                End If
            End Set
        End Property
        ''' <summary>
        ''' A null column reads as 2. The same null-first check applies, so the first assignment is
        ''' stored and flagged even when it matches the default.
        ''' </summary>
        Public Property PortalDocManagementCategory() As Integer
            Get
                Return Utility.nz(_MyCompanyInfo2Table.fldPortalDocManagementCategory, 2)
            End Get
            Set(value As Integer)
                If _MyCompanyInfo2Table.fldPortalDocManagementCategory Is Nothing OrElse value <> _MyCompanyInfo2Table.fldPortalDocManagementCategory Then
                    _MyCompanyInfo2Table.fldPortalDocManagementCategory = value
                    If Me.HasChanged = False Then
                        Me.HasChanged = True
                    End If
                End If
            End Set
        End Property

    End Class
End Class
