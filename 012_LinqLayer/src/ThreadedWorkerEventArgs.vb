''' <summary>
''' Carries the progress fraction and the current item to progress handlers, which can set Cancel to
''' stop the loop.
''' </summary>
Public Class ThreadedWorkerEventArgs(Of tType)
    Property Progress As Double
    Property Item As tType
    Property Cancel As Boolean = False
    Sub New()

    End Sub
    Sub New(prog As Double, itm As tType, ByRef canc As Boolean)
        Me.Progress = prog
        Me.Cancel = canc
        Me.Item = itm
    End Sub
End Class
