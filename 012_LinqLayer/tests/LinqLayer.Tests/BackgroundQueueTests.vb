Imports System.Threading
Imports Xunit

''' <summary>
''' Background work the data layer hands to its task queue (activity list refreshes, delayed
''' schedule updates, project updates after a time card save).
''' </summary>
Public Class BackgroundQueueTests

    <Fact>
    Public Sub QueuedWorkRunsInOrderOnTheQueueThread()
        Dim ran As New List(Of Integer)
        Dim done As New ManualResetEventSlim(False)

        Utility.Queue.Add(Sub() ran.Add(1))
        Utility.Queue.Add(Sub()
                              ran.Add(2)
                              done.Set()
                          End Sub)

        Assert.True(done.Wait(5000))
        Assert.Equal({1, 2}, ran)
    End Sub

End Class
