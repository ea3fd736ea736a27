Public Class EmployeeSettings : Implements IDisposable
    Private EmployeeID As Object = 0
    Private Settings As DataSet = New DataSet
    Private table As DataTable
    Private MyRecord As DataRow
#Region "IDisposable Support"
    Private disposedValue As Boolean = False ' To detect redundant calls
    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' The table is disposed before the DataSet that holds it. If Settings is Nothing,
                ' neither is disposed.
                If Settings IsNot Nothing Then
                    If table IsNot Nothing Then table.Dispose()
                    Settings.Dispose()
                End If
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
