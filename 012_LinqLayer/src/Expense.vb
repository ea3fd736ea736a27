' Keeps an in-memory list of expense codes loaded through the data context db, and wraps single
' time card expense rows for editing. ExpenseCodeManager queues new codes (ID 0) for insert or
' existing ones for delete, calls SubmitChanges, and raises Added, Modified or Deleted afterwards.
' ExpenseLineItem writes every property straight through to its tblTimeCardExpense row, filling
' null columns with defaults. Picking an expense code looks up that code's cost to reset Amount
' and Billable. IsTaxable is worked out from the time card's work code only when the row has no
' value yet.
Imports System.Data.Linq.SqlClient

Public Class ExpenseCodeManager
    Inherits IRefreshableList(Of ExpenseCode)

    ''' <summary>
    ''' Both branches sort by description; with Current set, rows whose fldCurrent is not True are
    ''' left out, because the If maps anything else to False.
    ''' </summary>
    Public Sub New(Current As Boolean)
        If (Current) Then
            For Each lst In (From x In db.valTblTimeCardExpenseCodes
                             Where If(x.fldCurrent = True, True, False)
                             Order By x.fldTCExpenseCodeDesc)
                Add(New ExpenseCode(lst))
            Next
        Else
            For Each lst In (From x In db.valTblTimeCardExpenseCodes
                             Order By x.fldTCExpenseCodeDesc)
                Add(New ExpenseCode(lst))
            Next
        End If
    End Sub

    ''' <summary>
    ''' The new code has ID 0 and is only in the list; it reaches the table when Save runs.
    ''' </summary>
    Public Overrides Function AddNew() As ExpenseCode
        Dim result As New ExpenseCode()
        Add(result)
        Return result
    End Function

    Public Overrides Sub Save()
        ' An ID of 0 marks a code never inserted, so only those are queued; edits to loaded codes
        ' are written by SubmitChanges through the context's change tracking.
        For Each exp In Me
            If exp.ExpenseCodeID = 0 Then
                db.valTblTimeCardExpenseCodes.InsertOnSubmit(exp.ExpenseCodeTable)
            End If
        Next

        SubmitChanges(db)

    End Sub
    Public Overrides Sub Save(Exp As ExpenseCode)
        ' Captured before submitting so the event raised afterwards reflects whether the code was
        ' new before the write.
        Dim wasNew As Boolean = Exp.ExpenseCodeID = 0
        If wasNew Then
            db.valTblTimeCardExpenseCodes.InsertOnSubmit(Exp.ExpenseCodeTable)
        End If

        SubmitChanges(db)

        If (wasNew) Then
            RaiseAdded(Exp)
        Else
            RaiseModified(Exp)
        End If
    End Sub

    Public Overrides Sub Delete(Exp As ExpenseCode)
        ' A code with ID 0 was never stored, so it is only dropped from the list; a stored one
        ' raises Deleted before its row is deleted and submitted.
        If Exp.ExpenseCodeID > 0 Then
            RaiseDeleted(Exp)
            db.valTblTimeCardExpenseCodes.DeleteOnSubmit(Exp.ExpenseCodeTable)
            SubmitChanges(db)
        End If
        Remove(Exp)
    End Sub

    Public Overrides Sub RefreshItem(expCodeID As Integer)
        ' When the code isn't in the list it is looked up and added if found, and an unknown ID
        ' does nothing; when it is in the list, its row is reloaded instead.
        Dim ExpCodeI As ExpenseCode = FirstOrDefault(expCodeID)
        If ExpCodeI Is Nothing Then
            Dim item = (From x In db.valTblTimeCardExpenseCodes
                        Where x.fldTCExpenseCodeID = expCodeID
                        ).FirstOrDefault
            If item IsNot Nothing Then
                Add(New ExpenseCode(item))
            End If
        Else
            RefreshItem(ExpCodeI)
        End If
    End Sub

    Public Overrides Sub RefreshItem(itm As ExpenseCode)
        ' OverwriteCurrentValues replaces any unsaved edits on the row with the database values.
        db.Refresh(System.Data.Linq.RefreshMode.OverwriteCurrentValues, itm.ExpenseCodeTable)
    End Sub

    ''' <summary>
    ''' Shadows hides the base Get, so a call made through a base-type reference does not reach this
    ''' one. Returns Nothing when no row has this ID.
    ''' </summary>
    Public Shadows Function [Get](expensecodeID As Integer) As ExpenseCode
        Dim result As ExpenseCode = FirstOrDefault(expensecodeID)
        If result Is Nothing Then
            Dim item = (From x In db.valTblTimeCardExpenseCodes
                        Where x.fldTCExpenseCodeID = expensecodeID
                        ).FirstOrDefault
            If item IsNot Nothing Then
                result = New ExpenseCode(item)
                Add(result)
            End If
        End If
        Return result
    End Function

End Class


''' <summary>
''' Editable view of one tblTimeCardExpense row; setters mark HasChanged, but nothing in this class
''' clears it.
''' </summary>
Public Class ExpenseLineItem
    Implements IDisposable
    Public Property TimeCardExpenseTable As tblTimeCardExpense
    ''' <summary>
    ''' Null columns are given defaults on the row itself, so the getters below return 0, False or
    ''' "" instead of Nothing.
    ''' </summary>
    Public Sub New(TCExpense As tblTimeCardExpense)
        TimeCardExpenseTable = TCExpense
        If Not _TimeCardExpenseTable.fldTCExpenseAmount.HasValue Then
            _TimeCardExpenseTable.fldTCExpenseAmount = New Decimal(0)
        End If
        If Not _TimeCardExpenseTable.fldTCExpenseBillable.HasValue Then
            _TimeCardExpenseTable.fldTCExpenseBillable = False
        End If
        If Not _TimeCardExpenseTable.fldTCExpenseCodeID.HasValue Then
            _TimeCardExpenseTable.fldTCExpenseCodeID = 0
        End If
        If _TimeCardExpenseTable.fldTCExpenseDesc Is Nothing Then
            _TimeCardExpenseTable.fldTCExpenseDesc = ""
        End If
        If Not _TimeCardExpenseTable.fldTCExpenseInvoiceCodeID.HasValue Then
            _TimeCardExpenseTable.fldTCExpenseInvoiceCodeID = 0
        End If
        If Not _TimeCardExpenseTable.fldTCExpenseReimburse.HasValue Then
            _TimeCardExpenseTable.fldTCExpenseReimburse = False
        End If
        If Not _TimeCardExpenseTable.fldTCExpenseTimeCardID.HasValue Then
            _TimeCardExpenseTable.fldTCExpenseTimeCardID = 0
        End If
    End Sub

    ''' <summary>
    ''' Builds a detached row. The setters leave HasChanged True; setting ExpenseCodeID to 0 matches
    ''' the current 0 and so skips the cost lookup.
    ''' </summary>
    Public Sub New()
        TimeCardExpenseTable = New tblTimeCardExpense
        Amount = 0
        Billable = False
        Description = ""
        ExpenseCodeID = 0
        InvoiceCodeID = 0
        Reimburse = False
        TimeCardID = 0
        IsTaxable = False
    End Sub
    Private _HasChanged = False
    Property HasChanged As Boolean
        Get
            Return _HasChanged
        End Get
        Set(value As Boolean)
            _HasChanged = value
        End Set
    End Property
    ''' <summary>
    ''' Unlike the other setters, this one leaves HasChanged alone.
    ''' </summary>
    Public Property TCExpenseID As Integer
        Get
            Return nz(_TimeCardExpenseTable.fldTCExpenseID, 0)
        End Get
        Set(value As Integer)
            _TimeCardExpenseTable.fldTCExpenseID = value
        End Set
    End Property
    Public Property TimeCardID As Integer
        Get
            Return nz(_TimeCardExpenseTable.fldTCExpenseTimeCardID, 0)
        End Get
        Set(value As Integer)
            _TimeCardExpenseTable.fldTCExpenseTimeCardID = value
            HasChanged = True
        End Set
    End Property
    Public Property Description As String
        Get
            Return nz(_TimeCardExpenseTable.fldTCExpenseDesc, "")
        End Get
        Set(value As String)
            _TimeCardExpenseTable.fldTCExpenseDesc = value
            HasChanged = True
        End Set
    End Property
    Public Property Amount As Decimal
        Get
            ' Rounds half away from zero, so a stored 2.345 reads as 2.35 and -2.345 as -2.35.
            Return Math.Round(nz(_TimeCardExpenseTable.fldTCExpenseAmount, 0), 2, MidpointRounding.AwayFromZero)
        End Get
        Set(value As Decimal)
            _TimeCardExpenseTable.fldTCExpenseAmount = Math.Round(value, 2, MidpointRounding.AwayFromZero)
            HasChanged = True
        End Set
    End Property
    Public Property ExpenseCodeID As Integer
        Get
            Return nz(_TimeCardExpenseTable.fldTCExpenseCodeID, 0)
        End Get
        Set(value As Integer)
            ' Only a different code triggers the lookup, which overwrites any entered Amount with
            ' the code's cost per unit (0 when none is found). A code costing 12.50 gives Amount
            ' 12.50 and Billable True; a code with no cost gives 0 and False.
            If value <> ExpenseCodeID Then
                _TimeCardExpenseTable.fldTCExpenseCodeID = value
                Amount = nz(DLookup("fldTCExpenseCodeCostPerUnit", "valtblTimeCardExpenseCode", "fldTCExpenseCodeID = " & value), 0)
                Billable = Amount > 0
                HasChanged = True
            End If
        End Set
    End Property
    Public Property Billable As Boolean
        Get
            Return nz(_TimeCardExpenseTable.fldTCExpenseBillable, False)
        End Get
        Set(value As Boolean)
            _TimeCardExpenseTable.fldTCExpenseBillable = value
            HasChanged = True
        End Set
    End Property

    Public Property Reimburse As Boolean
        Get
            Return nz(_TimeCardExpenseTable.fldTCExpenseReimburse, False)
        End Get
        Set(value As Boolean)
            _TimeCardExpenseTable.fldTCExpenseReimburse = value
            HasChanged = True
        End Set
    End Property
    Public Property InvoiceCodeID As Integer
        Get
            Return nz(_TimeCardExpenseTable.fldTCExpenseInvoiceCodeID, 0)
        End Get
        Set(value As Integer)
            _TimeCardExpenseTable.fldTCExpenseInvoiceCodeID = value
            HasChanged = True
        End Set
    End Property
    Public Property IsTaxable As Boolean
        Get
            ' Computed once: taxable only when Billable and the time card's work code has
            ' fldIsTaxable set. The result is stored on the row, so later reads skip the query,
            ' and HasChanged is not set.
            If Not TimeCardExpenseTable.IsTaxable.HasValue Then
                TimeCardExpenseTable.IsTaxable = Billable AndAlso nz(RunScalar("select ( select fldIsTaxable from valTblWorkCodes where fldWorkCodeID = fldTimeCardWorkCodeID ) from tblTimeCard where fldTimeCardID = " & TimeCardID), False)
            End If
            Return TimeCardExpenseTable.IsTaxable
        End Get
        Set(value As Boolean)
            _TimeCardExpenseTable.IsTaxable = value
            HasChanged = True
        End Set
    End Property
    Public Property MarkupAmount As Double
        Get
            ' Uses Math.Round's default half-to-even rounding, unlike Amount, so 0.125 becomes
            ' 0.12.
            Return Math.Round(nz(_TimeCardExpenseTable.fldTCExpenseMarkupAmt, 0.0), 2)
        End Get
        Set(value As Double)
            _TimeCardExpenseTable.fldTCExpenseMarkupAmt = Math.Round(value, 2)
            ' Every markup change also stamps MarkupDate with the current time.
            MarkupDate = Date.Now
            HasChanged = True
        End Set
    End Property
    Public Property MarkupDate As Date
        Get
            ' An empty markup date reads as NullDate.
            Return nz(_TimeCardExpenseTable.fldTCExpenseMarkupDate, NullDate)
        End Get
        Set(value As Date)
            _TimeCardExpenseTable.fldTCExpenseMarkupDate = value
            HasChanged = True
        End Set
    End Property
#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only the reference to the row is dropped; the row is neither deleted nor detached from
        ' any data context.
        If Not Me.disposedValue Then
            TimeCardExpenseTable = Nothing
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
