''' <summary>
''' Contract for a background worker started by BeginWork. Its nested delegates describe the start,
''' progress, completion and error callbacks, and the error callback pairs the failed item with its
''' exception.
''' </summary>
Public Interface IThreadedWorker(Of tType)
    Sub BeginWork()

    Delegate Sub WorkerCompletedCallback(sender As Object, e As EventArgs)

    Delegate Sub WorkerEncounteredErrorCallback(sender As Object, data As KeyValuePair(Of tType, Exception))

    Delegate Sub WorkerReportProgressCallback(sender As Object, e As ThreadedWorkerEventArgs(Of tType))

    Delegate Sub WorkerStartedCallback(sender As Object, e As EventArgs)
End Interface
