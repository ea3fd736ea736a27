''' <summary>
''' Wraps one valTblTimeCardExpenseCode row and exposes its fields as typed properties: the code's
''' name, cost per unit, current flag and the accounting-sync fields. Each getter reads the row
''' field through nz with a fallback of its own type. Each scalar setter writes the row field
''' directly and sets HasChanged. LiabilityAccount and ExpenseAccount pack a description and an
''' account into one "desc~account" string and unpack it on set; they go through the QB properties,
''' so HasChanged is still raised. ToString and RefString supply the item's text and reference form
''' for IQbRefItem.
''' </summary>
Public Class ExpenseCode
    Inherits ManagedDTO
    Implements IQbRefItem
    ''' <summary>
    ''' This is the row the object reads and writes. Every property except IsNew goes through it, so
    ''' it must not be Nothing while those properties are in use.
    ''' </summary>
    Private _ExpenseCodeTable As valTblTimeCardExpenseCode
    Private _IsNew As Boolean
    ''' <summary>
    ''' The row is held by reference, so property sets change that same object, and the instance is
    ''' not marked new.
    ''' </summary>
    Public Sub New(ByVal Exp As valTblTimeCardExpenseCode)

        IsNew = False

        _ExpenseCodeTable = Exp

    End Sub


    Public Sub New()
        IsNew = False
        IsNew = True
        _ExpenseCodeTable = New valTblTimeCardExpenseCode

        ' Current is set through its property, so a fresh code is current and also has HasChanged
        ' raised from the start.
        Current = True
    End Sub

    ''' <summary>
    ''' Returns FullName, the description field, as the item's display text.
    ''' </summary>
    Public Overrides Function ToString() As String Implements IQbRefItem.ToString
        Return FullName
    End Function


    Public Property ExpenseCodeTable() As valTblTimeCardExpenseCode
        Get
            Return _ExpenseCodeTable
        End Get
        Set(ByVal value As valTblTimeCardExpenseCode)
            _ExpenseCodeTable = value
        End Set
    End Property
    Public Overrides ReadOnly Property Identity() As Integer
        Get
            Return ExpenseCodeID
        End Get

    End Property
    Public Property IsNew() As Boolean
        Get
            Return _IsNew
        End Get
        Set(ByVal Value As Boolean)
            _IsNew = Value
        End Set
    End Property
    ''' <summary>
    ''' Exposes the row as Object for the base class. The setter assigns back into the typed
    ''' property, so a value of any other type fails with a cast error at run time instead of being
    ''' stored.
    ''' </summary>
    Public Overrides Property DataSource As Object
        Get
            Return ExpenseCodeTable
        End Get
        Set(value As Object)
            ExpenseCodeTable = value
        End Set
    End Property
    Public Property ExpenseCodeID() As Integer 'The ID of the Expense Code Entry
        Get
            Return nz(_ExpenseCodeTable.fldTCExpenseCodeID, 0)
        End Get
        Set(ByVal value As Integer)

            _ExpenseCodeTable.fldTCExpenseCodeID = value
            ' Setters do not compare with the old value, so any assignment, even of the same
            ' value, sets HasChanged.
            HasChanged = True

        End Set
    End Property

    Public Property FullName() As String
        Get
            Return nz(_ExpenseCodeTable.fldTCExpenseCodeDesc, "")
        End Get
        Set(ByVal value As String)

            _ExpenseCodeTable.fldTCExpenseCodeDesc = value
            HasChanged = True

        End Set
    End Property

    Public Property CostPerUnit() As Decimal
        Get
            Return nz(_ExpenseCodeTable.fldTCExpenseCodeCostPerUnit, 0D)
        End Get
        Set(ByVal value As Decimal)

            _ExpenseCodeTable.fldTCExpenseCodeCostPerUnit = value
            HasChanged = True

        End Set
    End Property
    Public Property Current() As Boolean
        Get
            Return nz(_ExpenseCodeTable.fldCurrent, False)
        End Get
        Set(ByVal value As Boolean)

            _ExpenseCodeTable.fldCurrent = value
            HasChanged = True

        End Set
    End Property
    Public Property QBDescription() As String
        Get
            Return nz(_ExpenseCodeTable.fldQBDescription, "")
        End Get
        Set(ByVal value As String)

            _ExpenseCodeTable.fldQBDescription = value
            HasChanged = True

        End Set
    End Property
    Public Property ListID() As String
        Get
            Return nz(_ExpenseCodeTable.fldQBListID, "")
        End Get
        Set(ByVal value As String)

            _ExpenseCodeTable.fldQBListID = value
            HasChanged = True

        End Set
    End Property
    Public Property QBErrorDescription() As String
        Get
            Return nz(_ExpenseCodeTable.fldQBErrorDescription, "")
        End Get
        Set(ByVal value As String)

            _ExpenseCodeTable.fldQBErrorDescription = value
            HasChanged = True

        End Set
    End Property
    Public Property QBEditSequence() As String
        Get
            Return nz(_ExpenseCodeTable.fldQBEditSequence, "")
        End Get
        Set(ByVal value As String)

            _ExpenseCodeTable.fldQBEditSequence = value
            HasChanged = True

        End Set
    End Property
    Public Property QBLiabilityAccount() As String
        Get
            Return nz(_ExpenseCodeTable.fldQBLiabilityAccount, "")
        End Get
        Set(ByVal value As String)

            _ExpenseCodeTable.fldQBLiabilityAccount = value
            HasChanged = True

        End Set
    End Property
    Public Property QBExpenseAccount() As String
        Get
            Return nz(_ExpenseCodeTable.fldQBExpenseAccount, "")
        End Get
        Set(ByVal value As String)

            _ExpenseCodeTable.fldQBExpenseAccount = value
            HasChanged = True

        End Set
    End Property
    Public Property QBLiabilityAccountDesc() As String
        Get
            Return nz(_ExpenseCodeTable.fldQBLiabilityAccountDesc, "")
        End Get
        Set(ByVal value As String)

            _ExpenseCodeTable.fldQBLiabilityAccountDesc = value
            HasChanged = True

        End Set
    End Property
    Public Property QBExpenseAccountDesc() As String
        Get
            Return nz(_ExpenseCodeTable.fldQBExpenseAccountDesc, "")
        End Get
        Set(ByVal value As String)

            _ExpenseCodeTable.fldQBExpenseAccountDesc = value
            HasChanged = True

        End Set
    End Property
    ''' <summary>
    ''' Joins name and list ID with "~". FullName "Mileage" and ListID "X1" give "Mileage~X1", and
    ''' an empty ListID gives "Mileage~".
    ''' </summary>
    Public ReadOnly Property RefString() As String Implements IQbRefItem.RefString
        Get
            Return FullName & "~" & ListID
        End Get
    End Property


    ''' <summary>
    ''' Puts the description first and the account second around "~". "Accrued" and "L1" give
    ''' "Accrued~L1", only "L1" gives "~L1", only "Accrued" gives "Accrued~", and neither gives an
    ''' empty string.
    ''' </summary>
    Public Property LiabilityAccount() As String
        Get
            If Not QBLiabilityAccount.IsNullOrEmpty AndAlso Not QBLiabilityAccountDesc.IsNullOrEmpty Then
                Return QBLiabilityAccountDesc & "~" & QBLiabilityAccount
            ElseIf Not QBLiabilityAccount.IsNullOrEmpty Then
                Return "~" & QBLiabilityAccount
            ElseIf Not QBLiabilityAccountDesc.IsNullOrEmpty Then
                Return QBLiabilityAccountDesc & "~"
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                QBLiabilityAccount = String.Empty
                QBLiabilityAccountDesc = String.Empty
                Exit Property
            End If
            ' Only text containing "~" is applied. An empty string or text without a tilde leaves
            ' both parts unchanged, so only Nothing clears them.
            If value.Contains("~") Then
                ' Element 0 is the description and element 1 the account, matching the getter's
                ' order. "~L1" sets an empty description and account "L1", and in "a~b~c"
                ' everything after the second tilde is dropped.
                Dim itms() As String = value.Split("~")
                QBLiabilityAccount = itms(1)
                QBLiabilityAccountDesc = itms(0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Uses the same packing as LiabilityAccount over the expense fields, so "Travel" and "E2" give
    ''' "Travel~E2".
    ''' </summary>
    Public Property ExpenseAccount() As String
        Get
            If Not QBExpenseAccount.IsNullOrEmpty AndAlso Not QBExpenseAccountDesc.IsNullOrEmpty Then
                Return QBExpenseAccountDesc & "~" & QBExpenseAccount
            ElseIf Not QBExpenseAccount.IsNullOrEmpty Then
                Return "~" & QBExpenseAccount
            ElseIf Not QBExpenseAccountDesc.IsNullOrEmpty Then
                Return QBExpenseAccountDesc & "~"
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal value As String)
            ' Follows the same rules as the liability setter: Nothing clears both parts, and text
            ' without "~" changes nothing.
            If value Is Nothing Then
                QBExpenseAccount = String.Empty
                QBExpenseAccountDesc = String.Empty
                Exit Property
            End If
            If value.Contains("~") Then
                Dim itms() As String = value.Split("~")
                QBExpenseAccount = itms(1)
                QBExpenseAccountDesc = itms(0)
            End If
        End Set
    End Property

    Public Property QBOId As String
        Get
            Return nz(_ExpenseCodeTable.QBOId, String.Empty)
        End Get
        Set(value As String)
            _ExpenseCodeTable.QBOId = value
            HasChanged = True
        End Set
    End Property

    Public Property QBOSyncToken As String
        Get
            Return nz(_ExpenseCodeTable.QBOSyncToken, String.Empty)
        End Get
        Set(value As String)
            _ExpenseCodeTable.QBOSyncToken = value
            HasChanged = True
        End Set
    End Property

    Public Property QBOExpenseAccount As String
        Get
            Return nz(_ExpenseCodeTable.QBOExpenseAccount, String.Empty)
        End Get
        Set(value As String)
            _ExpenseCodeTable.QBOExpenseAccount = value
            HasChanged = True
        End Set
    End Property

    Public Property QBOLiabilityAccount As String
        Get
            Return nz(_ExpenseCodeTable.QBOLiabilityAccount, String.Empty)
        End Get
        Set(value As String)
            _ExpenseCodeTable.QBOLiabilityAccount = value
            HasChanged = True
        End Set
    End Property

    ''' <summary>
    ''' Hashes by ExpenseCodeID while a row is attached. All unsaved codes with ID 0 share one hash,
    ''' and the hash changes once an ID is set. After Dispose clears the row, it falls back to the
    ''' base hash.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer
        If ExpenseCodeTable Is Nothing Then
            Return MyBase.GetHashCode()
        Else
            Return ExpenseCodeID
        End If
    End Function

#Region "IDisposable Support"

    ' IDisposable
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' The row reference is dropped only on the first explicit dispose. After that, reading any
        ' row-backed property fails because _ExpenseCodeTable is Nothing.
        If Not Me.disposedValue Then
            If disposing Then
                ' set large fields to null.
                ExpenseCodeTable = Nothing
            End If

        End If
        Me.disposedValue = True
    End Sub

#End Region
End Class
