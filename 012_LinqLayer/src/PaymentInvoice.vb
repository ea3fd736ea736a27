' Wraps a single tblPaymentInvoice row so callers read and write its columns through typed
' properties while a HasChanged flag records whether anything was edited. Each property getter
' passes the row's column through nz, and each setter writes straight into the same row before
' raising the flag. Two shared events let code outside this class react when an instance asks to
' be created, updated or deleted on Portal2. Dispose releases the wrapped row.
Imports Newtonsoft.Json

Public Class PaymentInvoice : Implements IDisposable

    ''' <summary>
    ''' A brand new row counts as unsaved work, so the flag starts True.
    ''' </summary>
    Public Sub New()
        PaymentInvoiceTable = New tblPaymentInvoice

        HasChanged = True
    End Sub

    ''' <summary>
    ''' Wrapping an existing row leaves HasChanged False until some setter runs.
    ''' </summary>
    Public Sub New(ByVal p As tblPaymentInvoice)
        PaymentInvoiceTable = p
    End Sub

#Region "Events"

    ''' <summary>
    ''' Because the event is Shared, a handler attached once at class level hears the raise from
    ''' every instance. The Sub below only raises it, so with no handler attached it has no effect.
    ''' </summary>
    Public Shared Event CreateOrUpdatePaymentApplicationToPortal2(ByRef pi As PaymentInvoice)
    Public Sub CreateOrUpdateToPortal2()
        RaiseEvent CreateOrUpdatePaymentApplicationToPortal2(Me)
    End Sub
    Public Shared Event DeletePaymentApplicationToPortal2(ByRef pi As PaymentInvoice)
    Public Sub DeleteFromPortal2()
        RaiseEvent DeletePaymentApplicationToPortal2(Me)
    End Sub

#End Region

#Region "Utility Fields"

    ''' <summary>
    ''' JsonIgnore keeps the raw row out of serialized output, so JSON carries only the typed
    ''' properties below.
    ''' </summary>
    <JsonIgnore> Public Property PaymentInvoiceTable As tblPaymentInvoice

    Private _HasChanged = False
    ''' <summary>
    ''' Nothing in this class sets the flag back to False once it is raised.
    ''' </summary>
    Public Property HasChanged As Boolean
        Get
            Return _HasChanged
        End Get
        Set(ByVal value As Boolean)
            _HasChanged = value
        End Set
    End Property

#End Region

    Public Property PaymentInvoiceID() As Integer
        Get
            Return nz(_PaymentInvoiceTable.fldPaymentInvoiceID, 0)
        End Get
        Set(ByVal value As Integer)
            ' These setters mark the row changed even when the new value equals the old one.
            _PaymentInvoiceTable.fldPaymentInvoiceID = value
            HasChanged = True
        End Set
    End Property
    Public Property PIPaymentID() As Integer
        Get
            Return nz(_PaymentInvoiceTable.fldPIPaymentID, 0)
        End Get
        Set(ByVal value As Integer)
            _PaymentInvoiceTable.fldPIPaymentID = value
            HasChanged = True
        End Set
    End Property
    Public Property PIInvoiceID() As Integer
        Get
            Return nz(_PaymentInvoiceTable.fldPIInvoiceID, 0)
        End Get
        Set(ByVal value As Integer)
            _PaymentInvoiceTable.fldPIInvoiceID = value
            HasChanged = True
        End Set
    End Property
    Public Property PIInclude() As Boolean
        Get
            Return nz(_PaymentInvoiceTable.fldPIInclude, False)
        End Get
        Set(ByVal value As Boolean)
            _PaymentInvoiceTable.fldPIInclude = value
            HasChanged = True
        End Set
    End Property
    Public Property PIAmount() As Decimal
        Get
            Return nz(_PaymentInvoiceTable.fldPIAmount, 0D)
        End Get
        Set(ByVal value As Decimal)
            _PaymentInvoiceTable.fldPIAmount = value
            HasChanged = True
        End Set
    End Property
    Public Property PIDate() As Date
        Get
            Return nz(_PaymentInvoiceTable.fldPIDate, NullDate)
        End Get
        Set(ByVal value As Date)
            _PaymentInvoiceTable.fldPIDate = value
            HasChanged = True
        End Set
    End Property
    Public Property PICreditMemoID() As Integer
        Get
            Return nz(_PaymentInvoiceTable.fldPICreditMemoID, 0)
        End Get
        Set(ByVal value As Integer)
            _PaymentInvoiceTable.fldPICreditMemoID = value
            HasChanged = True
        End Set
    End Property
    Public Property DebitMemoID() As Integer
        Get
            Return nz(_PaymentInvoiceTable.fldDebitMemoID, 0)
        End Get
        Set(ByVal value As Integer)
            _PaymentInvoiceTable.fldDebitMemoID = value
            HasChanged = True
        End Set
    End Property
    Public Property PortalID() As Integer
        Get
            Return nz(_PaymentInvoiceTable.PortalID, 0)
        End Get
        Set(value As Integer)
            ' Unlike the setters above, this compares against the getter first. For example, if
            ' PortalID reads 5, assigning 5 changes nothing, while assigning 7 writes the column
            ' and raises HasChanged.
            If Me.PortalID <> value Then
                _PaymentInvoiceTable.PortalID = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property Portal2ID() As Integer
        Get
            Return nz(_PaymentInvoiceTable.Portal2ID, 0)
        End Get
        Set(value As Integer)
            ' Same guard as PortalID, so an unchanged Portal2ID does not raise the flag.
            If Me.Portal2ID <> value Then
                _PaymentInvoiceTable.Portal2ID = value
                HasChanged = True
            End If
        End Set
    End Property

#Region "Dispose"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Cleanup runs only on the first call. Later property access dereferences Nothing and
        ' throws NullReferenceException.
        If Not Me.disposedValue Then
            If disposing Then
                PaymentInvoiceTable = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code. Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region    'Dispose
End Class
