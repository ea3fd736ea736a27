''' <summary>
''' One mileage line of a time card (a tblTimeCardMileage row): its total and whether it is
''' billed, reimbursed and taxed.
''' </summary>
Public Class MileageLineItem
    Implements IDisposable

    Public Property TimeCardMileageTable As tblTimeCardMileage

    Public Sub New(ByVal tbl As tblTimeCardMileage)
        TimeCardMileageTable = tbl
    End Sub

    ''' <summary>
    ''' The line's total; a null column reads as 0.
    ''' </summary>
    Public ReadOnly Property Amount As Double
        Get
            Return nz(TimeCardMileageTable.fldTCMileageTotal, 0.0)
        End Get
    End Property
    Public ReadOnly Property Billable As Boolean
        Get
            Return nz(TimeCardMileageTable.fldTCMileageBillable, False)
        End Get
    End Property
    Public ReadOnly Property Reimbursable As Boolean
        Get
            Return nz(TimeCardMileageTable.fldTCMileageReimburse, False)
        End Get
    End Property
    ''' <summary>
    ''' A null column reads as not taxable.
    ''' </summary>
    Public ReadOnly Property IsTaxable As Boolean
        Get
            Return nz(TimeCardMileageTable.IsTaxable, False)
        End Get
    End Property

    ''' <summary>
    ''' Null flags and totals are stored as False and 0, so the row has no nulls after a save.
    ''' </summary>
    Friend Sub FillNulls()
        If Not TimeCardMileageTable.fldTCMileageTotal.HasValue Then TimeCardMileageTable.fldTCMileageTotal = 0
        If Not TimeCardMileageTable.fldTCMileageBillable.HasValue Then TimeCardMileageTable.fldTCMileageBillable = False
        If Not TimeCardMileageTable.fldTCMileageReimburse.HasValue Then TimeCardMileageTable.fldTCMileageReimburse = False
        If Not TimeCardMileageTable.IsTaxable.HasValue Then TimeCardMileageTable.IsTaxable = False
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        TimeCardMileageTable = Nothing
    End Sub
End Class

''' <summary>
''' The mileage lines of an invoice (through its time cards) or of one time card.
''' </summary>
Public Class MileageLineItemManager
    Inherits List(Of MileageLineItem)
    Implements IDisposable

    Public Enum ItemIDType
        Invoice
        TimeCard
    End Enum

    Private db As New PelriNorDataContext(Utility.GetSQLConnectionString(120))

    ''' <summary>
    ''' Every mileage line.
    ''' </summary>
    Public Sub New()
        For Each row In db.tblTimeCardMileages
            Add(New MileageLineItem(row))
        Next
    End Sub

    Public Sub New(ByVal id As Integer, ByVal idType As ItemIDType)
        Dim rows As IQueryable(Of tblTimeCardMileage)
        If idType = ItemIDType.Invoice Then
            rows = From m In db.tblTimeCardMileages
                   Join t In db.tblTimeCards On m.fldTCMileageTimeCardID Equals t.fldTimeCardID
                   Where t.fldTimeCardInvoiceID = id
                   Select m
        Else
            rows = From m In db.tblTimeCardMileages Where m.fldTCMileageTimeCardID = id
        End If
        For Each row In rows
            Add(New MileageLineItem(row))
        Next
    End Sub

    ''' <summary>
    ''' Writes the lines back with their null columns filled in.
    ''' </summary>
    Public Sub Save()
        For Each itm In Me
            itm.FillNulls()
        Next
        Utility.SubmitChanges(db)
    End Sub

    Private disposedValue As Boolean
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            For Each itm In Me
                itm.Dispose()
            Next
            Clear()
            db.Dispose()
        End If
        disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
