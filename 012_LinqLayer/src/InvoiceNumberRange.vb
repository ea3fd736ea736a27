''' <summary>
''' Wraps one tblInvoiceNumberRanges row and applies rules for invoice-number ranges on top of it.
''' Changes to the beginning and ending numbers are checked against invoice numbers already stored
''' in tblInvoice, queried through Utility.DLookup. Accepted changes raise RequestValidation so a
''' listener can recheck the range. The highest used number in the range decides the next free
''' number and whether any numbers are left. Selection is tracked apart from the row and reported
''' through SelectedChanged.
''' </summary>
Public Class InvoiceNumberRange

    Private tblInvoiceNumberRange As tblInvoiceNumberRanges

    Sub New()
        RangeTable = New tblInvoiceNumberRanges
    End Sub

    Sub New(tbl As tblInvoiceNumberRanges)
        RangeTable = tbl
    End Sub

    Public Property RangeTable() As tblInvoiceNumberRanges
        Get
            Return tblInvoiceNumberRange
        End Get
        Private Set(value As tblInvoiceNumberRanges)
            tblInvoiceNumberRange = value
        End Set
    End Property

    Public Property RangeID() As Integer
        Get
            Return CInt(Utility.nz(RangeTable.RangeID, 0))
        End Get
        Set(value As Integer)
            RangeTable.RangeID = value
        End Set
    End Property

    Public Property BeginningNumber() As Integer
        Get
            Return CInt(Utility.nz(RangeTable.BeginningNumber, 0))
        End Get
        Set(value As Integer)
            ' Re-assigning the stored non-null value returns early, so RequestValidation is not
            ' raised.
            If value = _
               RangeTable.BeginningNumber AndAlso _
               RangeTable.BeginningNumber IsNot Nothing Then
                'We are not changing the value
                Return
            End If

            ' Measured against the current bounds before they change. A new range (beginning 0)
            ' has no first invoice, so any value is accepted.
            Dim firstInvoice = FirstInvoiceInRange
            ' Example: range 1000-1999 with invoices 1005 to 1010. Setting 1003 is accepted
            ' because 1003 <= 1005. Setting 1007 is rejected because 1005 and 1006 would fall
            ' outside the range.
            If firstInvoice = 0 OrElse _
               value <= firstInvoice Then
                'The new invoice starting range is valid.
                RangeTable.BeginningNumber = value
            Else
                'Not all of the invoices can be invoiced because 
                'they have already been created. 
                'value > FirstInvoiceInRange 
                If Not Utility.DisableUI Then
                    MsgBox("The beginning number cannot be greater than invoice numbers already created", MsgBoxStyle.OkOnly, "Warning")
                End If

            End If
            ' Raised for both accepted and rejected values.
            RaiseEvent RequestValidation(Me)
        End Set
    End Property
    Public Property EndingNumber() As Integer?
        Get
            Return RangeTable.EndingNumber
        End Get
        Set(value As Integer?)

            ' A Nothing value compares as unknown, so it skips both checks and is stored. This
            ' leaves the range with no upper bound.
            If value <= 0 Then
                'The db expects a postive value
                value = 1
            End If

            ' Example: with beginning 1000, setting 1000 or 0 (raised to 1) is silently ignored,
            ' and no validation event is raised.
            If value <= BeginningNumber Then
                'Nothing to change. Leave it be.
            Else
                RangeTable.EndingNumber = value
            RaiseEvent RequestValidation(Me)
            End If

        End Set
    End Property

    Private _selected As Boolean = False
    Public Property SelectedRange() As Boolean
        Get
            Return _selected
        End Get
        Set(value As Boolean)
            ' Raising only on a real change stops repeated assignments from firing the event.
            If value <> _selected Then
                _selected = value
                RaiseEvent SelectedChanged(Me, System.EventArgs.Empty)
            End If
        End Set
    End Property

    Public Event SelectedChanged As EventHandler
    Public Event RequestValidation As InvoiceNumberRange.RequestValidationEventHandler
    Public Delegate Sub RequestValidationEventHandler(ByVal sender As InvoiceNumberRange)

    Private ReadOnly Property FirstInvoiceInRange() As Integer
        Get
            If BeginningNumber = 0 Then
                ' Nothing converts to 0 for an Integer, which the BeginningNumber setter reads as
                ' "no invoices yet".
                Return Nothing
            End If

            ' Returns the lowest invoice number at or above the beginning, capped at the ending
            ' when one is set.
            Return CInt(Utility.nz(
                Utility.DLookup(
                    "min(fldInvoiceNumber)", "tblInvoice",
                    "fldInvoiceNumber >= " & BeginningNumber &
                    If(EndingNumber.HasValue,
                        " and fldInvoiceNumber <= " & EndingNumber.Value,
                        ""
                    )
                ), 0)
            )
        End Get
    End Property

    Private ReadOnly Property LastUsedInvoiceInRange() As Integer
        Get
            ' Same filter as FirstInvoiceInRange, but returns the highest number in use.
            Return CInt(Utility.nz(
                Utility.DLookup(
                    "max(fldInvoiceNumber)", "tblInvoice",
                    "fldInvoiceNumber >= " & BeginningNumber &
                    If(EndingNumber.HasValue,
                        " and fldInvoiceNumber <= " & EndingNumber.Value,
                        ""
                    )
                ), 0)
            )
        End Get
    End Property

    ReadOnly Property NextNumberAvailableInRange() As Integer
        Get

            If HasAvailableNumbers Then
                Dim invoiceNumber = LastUsedInvoiceInRange
                ' A result of 0 converts to False, which means no invoice uses the range yet.
                If invoiceNumber Then
                    Return invoiceNumber + 1
                Else
                    Return BeginningNumber
                End If
            Else
                ' Callers should check HasAvailableNumbers first to avoid this exception.
                Throw New InvoiceRangeException("There are no more invoice numbers available for the range id: " & RangeID)
            End If
        End Get
    End Property

    ReadOnly Property HasAvailableNumbers() As Boolean
        Get
            ' A range with no ending number never runs out.
            If EndingNumber.HasValue Then
                Dim invoiceNumber = LastUsedInvoiceInRange
                If invoiceNumber Then
                    ' Example: with ending 1002 and last used 1002, 1003 <= 1002 is false, so the
                    ' range is exhausted.
                    Return invoiceNumber + 1 <= EndingNumber
                Else
                    Return BeginningNumber <= EndingNumber
                End If
            Else
                Return True
            End If
        End Get
    End Property

    ''' <summary>
    ''' Thrown by NextNumberAvailableInRange when the range has no numbers left.
    ''' </summary>
    Public Class InvoiceRangeException
        Inherits System.Exception

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

    End Class

End Class
