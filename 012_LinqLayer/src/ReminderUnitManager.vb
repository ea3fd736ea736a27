Public Class ReminderUnitManager : Inherits List(Of ReminderUnit) : Implements IDisposable
    Public Sub New()
        ' The context is disposed right after loading, so the list is a snapshot, and this class
        ' never writes changes back.
        Using db As New PelriNorDataContext(Utility.GetSQLConnectionString(120))
            For Each itm As valTblReminderUnit In (From x As valTblReminderUnit In db.valTblReminderUnits Select x)
                Add(New ReminderUnit(itm))
            Next
        End Using
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean = False ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Each unit releases its row, then the list is emptied, so no disposed units stay
                ' reachable.
                For Each itm In Me
                    itm.Dispose()
                Next
                Me.Clear()
            End If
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
