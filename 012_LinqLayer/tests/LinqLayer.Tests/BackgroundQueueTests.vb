Imports System.Threading
Imports Xunit

''' <summary>
''' Background work the data layer hands to its task queue (activity list refreshes, delayed
''' schedule updates, project updates after a time card save).
''' </summary>
Public Class BackgroundQueueTests

    ' Add hands each job to the list from a thread-pool task (TaskQueue._Add), so two Adds in a row
    ' may enter the list in either order: the queue promises one job at a time, not the order.
    <Fact>
    Public Sub QueuedWorkRunsOneJobAtATime()
        Dim running As Integer = 0
        Dim overlapped As Boolean = False
        Dim finished As New CountdownEvent(3)
        Dim job As Action = Sub()
                                If Interlocked.Increment(running) > 1 Then overlapped = True
                                Thread.Sleep(50)
                                Interlocked.Decrement(running)
                                finished.Signal()
                            End Sub

        For i As Integer = 1 To 3
            Utility.Queue.Add(job)
        Next

        Assert.True(finished.Wait(5000))
        Assert.False(overlapped)
    End Sub

    <Fact>
    Public Sub CallbackReadsTheResultOfAValueJob()
        Dim result As Integer = 0
        Dim called As New ManualResetEventSlim(False)
        Utility.Queue.Add(Function() 42, Sub(job)
                                             result = DirectCast(job, Tasks.TaskQueue.Queueable(Of Integer)).Result
                                             called.Set()
                                         End Sub)

        Assert.True(called.Wait(5000))
        Assert.Equal(42, result)
    End Sub

    ' Quit is what Application.ApplicationExit calls on every queue at shutdown. The event itself
    ' is not raised here: it would quit the shared queue the other tests use.
    <Fact>
    Public Sub DisposedQueueQuitsQuietlyAtExit()
        Dim queue = Tasks.TaskQueue.Instance("BackgroundQueueTests.Disposed")
        queue.Dispose()

        Assert.Null(Record.Exception(Sub() queue.Quit()))
    End Sub

End Class
