''' <summary>
''' Wraps one ProgressBillingInvoice row, which links a progress bill (ProgressBillID) to an invoice
''' (InvoiceID) along with a Description and a PreviouslyBilled flag. Column values are read through
''' nz with fixed fallbacks, and each column setter marks HasChanged. Nothing here touches the
''' database, so saving is left to the caller, which can check HasChanged. The parameterless
''' constructor starts a fresh row already marked changed, while the other wraps an existing row
''' unchanged. Dispose only drops the row reference, so column properties throw afterwards.
''' </summary>
Public Class ProgressBillInvoice : Implements IDisposable
    Private _ProgressBillingInvoiceTable As ProgressBillingInvoice
    Private _HasChanged = False
    Private disposedValue As Boolean = False
    Public Sub New()
        ProgressBillingInvoiceTable = New ProgressBillingInvoice
        HasChanged = True
    End Sub
    ''' <summary>
    ''' Leaves HasChanged False, so a link loaded from existing data counts as unchanged until one
    ''' of its columns is assigned.
    ''' </summary>
    Public Sub New(ByVal tbl As ProgressBillingInvoice)
        ProgressBillingInvoiceTable = tbl
    End Sub
#Region " Properties "
    Public Property HasChanged() As Boolean
        Get
            Return nz(_HasChanged, False)
        End Get
        Set(ByVal value As Boolean)
            _HasChanged = value
        End Set
    End Property
    Public Property ProgressBillingInvoiceTable() As ProgressBillingInvoice
        Get
            Return _ProgressBillingInvoiceTable
        End Get
        Set(ByVal value As ProgressBillingInvoice)
            _ProgressBillingInvoiceTable = value
        End Set
    End Property
    ''' <summary>
    ''' The ID is writable, and assigning it counts as a change like any other column.
    ''' </summary>
    Public Property ProgressBillInvoiceID() As Integer
        Get
            Return nz(_ProgressBillingInvoiceTable.ProgressBillInvoiceID, 0)
        End Get
        Set(ByVal value As Integer)
            _ProgressBillingInvoiceTable.ProgressBillInvoiceID = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property ProgressBillID() As Integer
        Get
            Return nz(_ProgressBillingInvoiceTable.ProgressBillID, 0)
        End Get
        Set(ByVal value As Integer)
            _ProgressBillingInvoiceTable.ProgressBillID = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property InvoiceID() As Integer
        Get
            Return nz(_ProgressBillingInvoiceTable.InvoiceID, 0)
        End Get
        Set(ByVal value As Integer)
            _ProgressBillingInvoiceTable.InvoiceID = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property PreviouslyBilled() As Boolean
        Get
            Return nz(_ProgressBillingInvoiceTable.PreviouslyBilled, False)
        End Get
        Set(ByVal value As Boolean)
            _ProgressBillingInvoiceTable.PreviouslyBilled = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property Description() As String
        Get
            Return nz(_ProgressBillingInvoiceTable.Description, "")
        End Get
        Set(ByVal value As String)
            _ProgressBillingInvoiceTable.Description = value
            Me.HasChanged = True
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Clears the row reference on the first call; after that, HasChanged still works but the
    ''' column properties throw NullReferenceException.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            Me.ProgressBillingInvoiceTable = Nothing
        End If
        Me.disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
