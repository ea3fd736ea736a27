''' <summary>
''' Wraps one valTblInvoiceClosing row, giving defaults for null title and text, and keeps an
''' optional InvoiceClosingManager. Setters write straight to the row, and SaveChanges hands the
''' whole object to that manager's Save. The one-argument constructor starts a new, empty row; the
''' two-argument one wraps a row that already exists.
''' </summary>
Public Class InvoiceClosing

    Private _ClosingTable As valTblInvoiceClosing
    Private _Manager As InvoiceClosingManager

#Region " Properties "
    Public Property ClosingTable As valTblInvoiceClosing
        Get
            Return _ClosingTable
        End Get
        Set(value As valTblInvoiceClosing)
            _ClosingTable = value
        End Set
    End Property

    Private Property Manager As InvoiceClosingManager
        Get
            Return _Manager
        End Get
        Set(value As InvoiceClosingManager)
            _Manager = value
        End Set
    End Property

    Public ReadOnly Property ClosingID As Integer
        Get
            ' Null becomes 0, the same value the expense code uses to mean a record is not stored
            ' yet.
            Return Utility.nz(_ClosingTable.fldInvoiceClosingID, 0)
        End Get
    End Property

    Public Property Title As String
        Get
            ' Reads return "(No Title)" when the field is null, but the stored field stays null
            ' until it is set.
            Return Utility.nz(_ClosingTable.fldInvoiceClosingTitle, "(No Title)")
        End Get
        Set(value As String)
            _ClosingTable.fldInvoiceClosingTitle = value
        End Set
    End Property

    Public Property Closing As String
        Get
            Return Utility.nz(_ClosingTable.fldInvoiceClosing, "")
        End Get
        Set(value As String)
            _ClosingTable.fldInvoiceClosing = value
        End Set
    End Property


#End Region

#Region " Methods "
    Public Sub New(ByRef Manager As InvoiceClosingManager)
        MyBase.New()
        ' Without this new row, the property getters and setters would have no row to use.
        Me.ClosingTable = New valTblInvoiceClosing
        _Manager = Manager
    End Sub

    Public Sub New(ByRef Manager As InvoiceClosingManager,
                   ByVal ctable As valTblInvoiceClosing)
        MyBase.New()
        Me.ClosingTable = ctable
        _Manager = Manager
    End Sub

    Public Sub SaveChanges()
        ' With no manager this does nothing, so the changes are never stored.
        If _Manager IsNot Nothing Then _Manager.Save(Me)
    End Sub
#End Region

End Class
