''' <summary>
''' Wraps one valTblPayPeriod row and exposes its ID and description, reading each column through nz
''' with a fallback of 0 or an empty string. The parameterless constructor starts from a new blank
''' row. Dispose releases the row reference.
''' </summary>
Public Class PayPeriod
    Implements IDisposable

    Private _valTblPayPeriodTable As valTblPayPeriod
    ''' <summary>
    ''' Declared without a type. The HasChanged property reads and writes it as a Boolean. The ID
    ''' and Description setters leave it alone, so callers set it themselves.
    ''' </summary>
    Private _HasChanged = False

    Public Sub New(ByVal ppt As valTblPayPeriod)

        PayPeriodTable = ppt

    End Sub

    Public Sub New()
        PayPeriodTable = New valTblPayPeriod

    End Sub

    Private Property PayPeriodTable As valTblPayPeriod
        Get
            Return _valTblPayPeriodTable
        End Get
        Set(value As valTblPayPeriod)
            _valTblPayPeriodTable = value
        End Set
    End Property

    Public Property HasChanged As Boolean
        Get
            Return _HasChanged
        End Get
        Set(value As Boolean)
            _HasChanged = value
        End Set
    End Property

    Public Property PayPeriodID As Integer
        Get
            Return nz(_valTblPayPeriodTable.fldPayPeriodID, 0)
        End Get
        Set(value As Integer)
            _valTblPayPeriodTable.fldPayPeriodID = value
        End Set
    End Property

    Public Property Description As String
        Get
            Return nz(_valTblPayPeriodTable.fldPayPeriodDesc, "")
        End Get
        Set(value As String)
            _valTblPayPeriodTable.fldPayPeriodDesc = value
        End Set
    End Property

#Region "IDisposable Support"
    Private disposedValue As Boolean = False ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            ' The first call clears the row reference, and later calls find disposedValue set and
            ' do nothing. After disposal, PayPeriodID and Description read from a Nothing row.
            Me.PayPeriodTable = Nothing
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
