''' <summary>
''' Loads every pay period row when constructed, each wrapped in a PayPeriod.
''' </summary>
Public Class PayPeriodManager
    Inherits List(Of PayPeriod)
    Implements IDisposable

    Private db As New PelriNorDataContext(GetSQLConnectionString(120))

    Public Sub New()

        Dim items = From ppt In db.valTblPayPeriods Select ppt
        ' The query runs when this loop enumerates it, so the rows come from this manager's own
        ' data context.
        For Each ppt In items
            Add(New PayPeriod(ppt))
        Next

    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean = False ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            ' Disposing the manager disposes every item, so PayPeriod objects taken from this list
            ' stop working afterwards.
            For Each itm As PayPeriod In Me
                itm.Dispose()
            Next
            Me.Clear()
            db.Dispose()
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
