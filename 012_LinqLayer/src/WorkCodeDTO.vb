' WorkCode wraps one valTblWorkCode row and exposes its fields as typed properties, so every read
' and write goes straight to that shared row object. Getters pass each field to nz along with a
' per-property value such as 0, "", False or True. Most setters first compare against the current
' value and write only on a real change, then raise HasChanged and, for fields that matter to
' billing, also ChangeSeverity Major and QBDirty. The row must be assigned before any getter other
' than WorkCodeID, FullName and Numeric is read, because only those three check it for Nothing.
' The income and expense account properties pack a description and an account into one
' "description~account" string.
Imports system.Data.Linq.SqlClient
Imports Newtonsoft.Json


Partial Public Class WorkCode
    Inherits ManagedDTO
    Implements IQbRefItem

    ''' <summary>
    ''' Builds a record that has not been saved: a fresh row marked current and stamped with the
    ''' creation time. The field initializer on _isnew runs before this body, so setting it True
    ''' here is what makes IsNew differ from the wrapping constructor.
    ''' </summary>
    Public Sub New()
        _isnew = True
        ChangeSeverity = SeverityLevel.Major
        WorkCodeTable = New valTblWorkCode
        WorkCodeTable.fldCurrent = True
        WorkCodeTable.fldCreatedDate = Date.Now()

    End Sub

    ''' <summary>
    ''' Wraps an existing row, so IsNew stays False and ChangeSeverity is not touched; the row is
    ''' used as given and not checked for Nothing.
    ''' </summary>
    Public Sub New(ByVal wcTable As valTblWorkCode)
        WorkCodeTable = wcTable
    End Sub

#Region "ManagedDTO Interface"

    ''' <summary>
    ''' Gives ManagedDTO untyped access to the same row that WorkCodeTable holds.
    ''' </summary>
    Public Overrides Property DataSource() As Object
        Get
            Return WorkCodeTable
        End Get
        Set(ByVal value As Object) 'We're sort of betting on the programmer to do the right thing here
            ' DirectCast throws InvalidCastException for any object that is not a valTblWorkCode;
            ' Nothing passes through and leaves the wrapper without a row.
            WorkCodeTable = DirectCast(value, valTblWorkCode)
        End Set
    End Property

    Public Overrides ReadOnly Property Identity() As Integer
        Get
            Return WorkCodeID
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Only the parameterless constructor sets this to True, and nothing here resets it after a
    ''' save.
    ''' </summary>
    Private _isnew As Boolean = False
    ReadOnly Property IsNew() As Boolean
        Get
            Return _isnew
        End Get

    End Property

    Private _WorkCodeTable As valTblWorkCode

    Public Property WorkCodeTable() As valTblWorkCode
        Get
            Return _WorkCodeTable
        End Get
        Set(ByVal Value As valTblWorkCode)
            _WorkCodeTable = Value
        End Set
    End Property

    ''' <summary>
    ''' Returning Nothing from an Integer property yields 0, so a wrapper without a row reports id
    ''' 0. The setter neither checks for a row nor raises HasChanged.
    ''' </summary>
    Public Property WorkCodeID() As Integer
        Get
            If WorkCodeTable Is Nothing Then Return Nothing
            Return nz(WorkCodeTable.fldWorkCodeID, 0)
        End Get
        Set(ByVal Value As Integer)
            WorkCodeTable.fldWorkCodeID = Value
        End Set
    End Property

    Public Property FullName() As String
        Get
            If WorkCodeTable Is Nothing Then Return ""
            Return nz(WorkCodeTable.fldWorkCodeDesc, "")
        End Get
        Set(ByVal Value As String)
            ' Assigning the current name is a no-op. A real rename marks the record as a major
            ' change and flags it for QuickBooks sync. The write needs a row even though the
            ' getter tolerates a missing one.
            If Value <> FullName Then
                WorkCodeTable.fldWorkCodeDesc = Value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
                QBDirty = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' For example, Numeric "101" with FullName "Framing" gives "101 - Framing"; an empty Numeric
    ''' gives just "Framing".
    ''' </summary>
    Public ReadOnly Property NumericDescription() As String
        Get
            If Not Numeric = "" Then
                Return Numeric & " - " & FullName
            Else
                Return FullName
            End If
        End Get
    End Property
    ''' <summary>
    ''' Same as NumericDescription but joined by a single space, so the example above gives "101
    ''' Framing".
    ''' </summary>
    Public ReadOnly Property NumericDescriptionNoHyphen() As String
        Get
            If Not Numeric.IsNullOrEmpty Then
                Return Numeric & " " & FullName
            Else
                Return FullName
            End If
        End Get
    End Property


    Public Property CreatedDate() As Date
        Get
            ' NullDate is the value read back when the row has no creation date.
            Return nz(WorkCodeTable.fldCreatedDate, NullDate)
        End Get
        Set(ByVal Value As Date)
            WorkCodeTable.fldCreatedDate = Value
            HasChanged = True
        End Set
    End Property

    Public Property ModifiedDate() As Date
        Get
            Return nz(WorkCodeTable.fldModifiedDate, NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value <> ModifiedDate Then
                WorkCodeTable.fldModifiedDate = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property Current() As Boolean
        Get
            Return nz(WorkCodeTable.fldCurrent, False)
        End Get
        Set(ByVal value As Boolean)
            ' A change in the current flag sets QBDirty but leaves ChangeSeverity as it was.
            If value <> Current Then
                WorkCodeTable.fldCurrent = value
                HasChanged = True
                QBDirty = True
            End If
        End Set
    End Property

    Public Property Numeric() As String
        Get
            If WorkCodeTable Is Nothing Then Return ""
            Return nz(WorkCodeTable.fldWorkCodeNumeric, "")
        End Get
        Set(ByVal Value As String)
            ' A new number is a major change but, unlike a rename, does not set QBDirty.
            If Numeric <> Value Then
                WorkCodeTable.fldWorkCodeNumeric = Value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    Public ReadOnly Property NumericOrderBy() As String
        Get
            ' Derived only from Numeric and the width 6; it has no storage of its own.
            Return PadWithZeros(Numeric, 6)
        End Get
    End Property
    Public Property NumericSort() As Double
        Get
            Return nz(WorkCodeTable.fldWorkCodeNumericSort, 0)
        End Get
        Set(ByVal Value As Double)
            If Not NumericSort = Value Then
                WorkCodeTable.fldWorkCodeNumericSort = Value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property LongDescription() As String
        Get
            Return nz(WorkCodeTable.fldWorkCodeLongDescription, "")
        End Get
        Set(ByVal Value As String)
            If Value <> LongDescription Then
                WorkCodeTable.fldWorkCodeLongDescription = Value
                HasChanged = True
                QBDirty = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    Public Property SortOrder() As Double?
        Get
            Return WorkCodeTable.fldSortOrder
        End Get
        Set(ByVal Value As Double?)
            ' The early return fires only when both the old and new values are present and equal.
            ' Assigning Nothing over Nothing still writes the field and raises HasChanged, and 2.0
            ' over Nothing counts as a change.
            If Not SortOrder Is Nothing AndAlso Not Value Is Nothing AndAlso SortOrder.Value = Value Then Return
            WorkCodeTable.fldSortOrder = Value
            HasChanged = True
        End Set
    End Property

    Public Property QBDescription() As String
        Get
            Return nz(WorkCodeTable.fldQBDescription, "")
        End Get
        Set(ByVal Value As String)
            If QBDescription <> Value Then
                WorkCodeTable.fldQBDescription = Value
                HasChanged = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Other setters set this after a change. Because its own setter compares first, setting True
    ''' when it is already True does not raise HasChanged a second time.
    ''' </summary>
    Public Property QBDirty() As Boolean
        Get
            Return nz(WorkCodeTable.fldQBDirty, False)
        End Get
        Set(ByVal Value As Boolean)
            If QBDirty <> Value Then
                WorkCodeTable.fldQBDirty = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property ListID() As String
        Get
            Return nz(WorkCodeTable.fldQBListID, "")
        End Get
        Set(ByVal Value As String)
            ' The stored list id also feeds RefString.
            If Value <> ListID Then
                HasChanged = True
                WorkCodeTable.fldQBListID = Value
            End If
        End Set
    End Property
    Public Property QBARAccount() As String
        Get
            Return nz(WorkCodeTable.fldARAccount, "")
        End Get
        Set(ByVal Value As String)
            If Value <> QBARAccount Then
                WorkCodeTable.fldARAccount = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property QBCostAccount() As String
        Get
            Return nz(WorkCodeTable.fldQBCostAccount, "")
        End Get
        Set(ByVal Value As String)
            If QBCostAccount <> Value Then
                WorkCodeTable.fldQBCostAccount = Value
                HasChanged = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' This setter and the other unguarded QB and QBO setters below raise HasChanged on every
    ''' assignment, including ones made through IncomeAccount and ExpenseAccount.
    ''' </summary>
    Public Property QBAccount() As String
        Get
            Return nz(WorkCodeTable.fldQBAccount, "")
        End Get
        Set(ByVal Value As String)
            WorkCodeTable.fldQBAccount = Value
            HasChanged = True
        End Set
    End Property

    Public Property QBErrorDescription() As String
        Get
            Return nz(WorkCodeTable.fldQBErrorDescription, "")
        End Get
        Set(ByVal Value As String)
            WorkCodeTable.fldQBErrorDescription = Value
            HasChanged = True
        End Set
    End Property

    Public Property QBErrorNumber() As Integer
        Get
            Return nz(WorkCodeTable.fldQBErrorNumber, 0)
        End Get
        Set(ByVal Value As Integer)
            WorkCodeTable.fldQBErrorNumber = Value
            HasChanged = True
        End Set
    End Property

    Public Property QBAccountDescription() As String
        Get
            Return nz(WorkCodeTable.fldQBAccountDescription, "")
        End Get
        Set(ByVal Value As String)
            WorkCodeTable.fldQBAccountDescription = Value
            HasChanged = True
        End Set
    End Property

    Public Property QBCostAccountDescription() As String
        Get
            Return nz(WorkCodeTable.fldQBCostAccountDescription, "")
        End Get
        Set(ByVal Value As String)
            WorkCodeTable.fldQBCostAccountDescription = Value
            HasChanged = True
        End Set
    End Property

    Public Property QBOId() As String
        Get
            Return nz(WorkCodeTable.QBOId, String.Empty)
        End Get
        Set(ByVal Value As String)
            WorkCodeTable.QBOId = Value
            HasChanged = True
        End Set
    End Property
    Public Property QBOSyncToken() As String
        Get
            Return nz(WorkCodeTable.QBOSyncToken, String.Empty)
        End Get
        Set(ByVal Value As String)
            WorkCodeTable.QBOSyncToken = Value
            HasChanged = True
        End Set
    End Property

    Public Property QBOIncomeAccount() As String
        Get
            Return nz(WorkCodeTable.QBOIncomeAccount, String.Empty)
        End Get
        Set(ByVal Value As String)
            WorkCodeTable.QBOIncomeAccount = Value
            HasChanged = True
        End Set
    End Property

    Public Property QBOExpenseAccount() As String
        Get
            Return nz(WorkCodeTable.QBOExpenseAccount, String.Empty)
        End Get
        Set(ByVal Value As String)
            WorkCodeTable.QBOExpenseAccount = Value
            HasChanged = True
        End Set
    End Property

    Public Property UnitID() As Integer
        Get
            ' A row with no unit id reads as unit 1 here.
            Return nz(WorkCodeTable.fldUnitID, 1)
        End Get
        Set(ByVal Value As Integer)
            If UnitID <> Value Then
                WorkCodeTable.fldUnitID = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property IsTaxable() As Boolean
        Get
            Return nz(WorkCodeTable.fldIsTaxable, False)
        End Get
        Set(ByVal Value As Boolean)
            If IsTaxable <> Value Then
                WorkCodeTable.fldIsTaxable = Value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property


    Public Property UnitPrice() As Double
        Get
            Return nz(WorkCodeTable.fldUnitPrice, 0)
        End Get
        Set(ByVal Value As Double)
            ' A price change also decides ChargeClient: 25 sets it True, while 0 or a negative
            ' price sets it False. Because ChargeClient's own setter compares first, this flips it
            ' only when it actually differs, and the price change is still marked major and
            ' QB-dirty.
            If Not Value = UnitPrice Then
                WorkCodeTable.fldUnitPrice = Value

                If Value > 0 Then
                    ChargeClient = True
                Else
                    ChargeClient = False
                End If

                HasChanged = True
                QBDirty = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    Public Property SingleUnit() As Boolean
        Get
            Return nz(WorkCodeTable.fldSingleUnit, False)
        End Get
        Set(ByVal Value As Boolean)
            If SingleUnit <> Value Then
                WorkCodeTable.fldSingleUnit = Value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property ChargeClient() As Boolean
        Get
            ' Unlike the other Boolean properties, this one reads as True when the row holds no
            ' value. Until a price is set, a new code therefore counts as chargeable.
            Return nz(WorkCodeTable.fldChargeClient, True)
        End Get
        Set(ByVal Value As Boolean)
            If ChargeClient <> Value Then
                WorkCodeTable.fldChargeClient = Value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property

    Public Property PayStaff() As Boolean
        Get
            Return nz(WorkCodeTable.fldPayStaff, False)
        End Get
        Set(ByVal Value As Boolean)
            If PayStaff <> Value Then
                WorkCodeTable.fldPayStaff = Value
                HasChanged = True
            End If
        End Set
    End Property


    Public Property QBClassListID() As String
        Get
            Return nz(WorkCodeTable.fldQuickBooksClassListID, "")
        End Get
        Set(ByVal Value As String)
            WorkCodeTable.fldQuickBooksClassListID = Value
            HasChanged = True
        End Set
    End Property

    Public Property QBEditSequence() As String
        Get
            Return nz(WorkCodeTable.fldQBEditSequence, "")
        End Get
        Set(ByVal Value As String)
            WorkCodeTable.fldQBEditSequence = Value
            HasChanged = True
        End Set
    End Property

    Public Property QBHourlyListID() As String
        Get
            Return nz(WorkCodeTable.qbHourlyListID, "")
        End Get
        Set(ByVal Value As String)
            WorkCodeTable.qbHourlyListID = Value
            HasChanged = True
        End Set
    End Property

    Public Property QBSalaryListID() As String
        Get
            Return nz(WorkCodeTable.qbSalaryListID, "")
        End Get
        Set(ByVal Value As String)
            WorkCodeTable.qbSalaryListID = Value
            HasChanged = True
        End Set
    End Property

    Public Property PaidTimeOff() As Boolean
        Get
            ' Goes through the backing field rather than WorkCodeTable; both refer to the same
            ' row.
            Return nz(_WorkCodeTable.fldPaidTimeOff, False)
        End Get
        Set(ByVal value As Boolean)
            If Me.PaidTimeOff <> value Then
                _WorkCodeTable.fldPaidTimeOff = value
                HasChanged = True
            End If
        End Set
    End Property

    Public ReadOnly Property CanBeDeleted() As Boolean
        Get
            ' Evaluated on every read by passing the current id to WorkCodeCanBeDeleted; nothing
            ' is cached.
            Return WorkCodeCanBeDeleted(WorkCodeID)
        End Get
    End Property
    Public ReadOnly Property CombinedDescription() As String
        Get
            ' The Trim strips stray spaces, so Numeric "" with FullName " Labor " gives "Labor",
            ' and "101" with "Framing" gives "101 Framing".
            If Numeric = "" Then
                Return FullName.Trim
            Else
                Return (Numeric & " " & FullName).Trim
            End If
        End Get

    End Property

    Public Property IncomeAccount() As String
        Get
            ' Encodes as description~account: "Sales" and "4000" give "Sales~4000", an account
            ' alone gives "~4000", a description alone gives "Sales~", and neither gives an empty
            ' string.
            If Not QBAccount.IsNullOrEmpty AndAlso Not QBAccountDescription.IsNullOrEmpty Then
                Return QBAccountDescription & "~" & QBAccount
            ElseIf Not QBAccount.IsNullOrEmpty Then
                Return "~" & QBAccount
            ElseIf Not QBAccountDescription.IsNullOrEmpty Then
                Return QBAccountDescription & "~"
            End If
            Return String.Empty
        End Get
        Set(value As String)
            ' Nothing clears both parts. An empty string or any text without "~" is ignored, so ""
            ' does not clear the accounts.
            If value Is Nothing Then
                QBAccount = String.Empty
                QBAccountDescription = String.Empty
                Exit Property
            End If
            If value.Contains("~") = False Then Exit Property
            ' Segment 0 is the description and segment 1 the account; "A~B~C" stores description A
            ' and account B and drops C, and "~4000" stores an empty description.
            Dim temp() As String = value.Split("~"c)
            QBAccount = temp(1)
            QBAccountDescription = temp(0)
        End Set
    End Property

    Public Property ExpenseAccount() As String
        Get
            ' Mirrors IncomeAccount for the cost account and its description, with the same
            ' "description~account" layout and the same empty cases.
            If Not QBCostAccount.IsNullOrEmpty AndAlso Not QBCostAccountDescription.IsNullOrEmpty Then
                Return QBCostAccountDescription & "~" & QBCostAccount
            ElseIf Not QBCostAccount.IsNullOrEmpty Then
                Return "~" & QBCostAccount
            ElseIf Not QBCostAccountDescription.IsNullOrEmpty Then
                Return QBCostAccountDescription & "~"
            End If
            Return String.Empty
        End Get
        Set(value As String)
            ' Same parsing rules as the IncomeAccount setter: Nothing clears both parts, text
            ' without "~" is ignored, and anything after a second "~" is dropped.
            If value Is Nothing Then
                QBCostAccount = String.Empty
                QBCostAccountDescription = String.Empty
                Exit Property
            End If
            If value.Contains("~") = False Then Exit Property
            Dim temp() As String = value.Split("~"c)
            QBCostAccount = temp(1)
            QBCostAccountDescription = temp(0)
        End Set
    End Property


    Public Overrides Function GetHashCode() As Integer
        ' Hashes by id, so two wrappers of the same saved row hash alike, while every unsaved
        ' record with id 0 shares hash 0. Assigning WorkCodeID after the object is placed in a
        ' hashed collection changes its hash.
        If WorkCodeTable IsNot Nothing Then Return WorkCodeID Else Return MyBase.GetHashCode()
    End Function

#Region "IQBRef Interface"
    ''' <summary>
    ''' A fixed table name string; it sits in the QB region but is not declared as implementing
    ''' IQbRefItem.
    ''' </summary>
    Public ReadOnly Property Table() As String
        Get
            Return "valtblWorkCodes"
        End Get
    End Property

    Public ReadOnly Property RefString() As String Implements IQbRefItem.RefString
        Get
            ' Joins name and list id with "~", so "Framing" with list id "ABC" gives
            ' "Framing~ABC". This puts the name first, in the same order as the account strings.
            Return FullName & "~" & ListID
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Display text is the bare name, without the numeric code that CombinedDescription adds.
    ''' </summary>
    Public Overrides Function ToString() As String Implements IQbRefItem.ToString
        Return FullName
    End Function
#Region "IDisposable Support"
    ''' <summary>
    ''' Managed disposal drops the row reference. After that, every getter except WorkCodeID,
    ''' FullName and Numeric will dereference Nothing. disposedValue is set on every call, so a
    ''' second call does nothing more.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                WorkCodeTable = Nothing
            End If

        End If
        Me.disposedValue = True
    End Sub

#End Region
End Class
