' Keeps a shared registry of the threads made through CreateThread so that KillAllThreads can stop
' them together. Each CreateThread call prunes dead threads from the list, builds a named
' background thread, records it and returns it unstarted. KillAllThreads aborts and joins every
' live registered thread except the one stored in MainUIThread, then empties the list. All members
' are Shared, so every caller works on the same list.
Imports System.Threading

Public Class PoolOfThreads
    ''' <summary>
    ''' Holds every registered thread. Entries leave only when pruned as dead or when KillAllThreads
    ''' clears the list.
    ''' </summary>
    Private Shared Property Threads() As New List(Of Thread)

    Private Shared _MainUIThread As Thread
    Public Shared Property MainUIThread() As Thread
        Get
            Return _MainUIThread
        End Get
        Set(ByVal value As Thread)
            _MainUIThread = value
        End Set
    End Property


    Public Shared Function CreateThread(ByVal ts As ParameterizedThreadStart, Optional ByVal ThreadName As String = "") As Thread
        Dim th As Thread
        ' When a name is given, a dead thread already registered under that name is removed. If
        ' none matches, th is still Nothing and Remove finds nothing to drop.
        If ThreadName <> "" Then
            Dim n = (From t As Thread In Threads
                     Where t.Name = ThreadName AndAlso t.IsAlive = False)
            If n.Count > 0 Then
                th = n.First
            End If
            Threads.Remove(th)
            th = Nothing
        End If
        ' Also drops any other thread that is not alive and has stopped or aborted, so finished
        ' threads do not pile up in the list.
        Threads.RemoveAll(Function(x) x.IsAlive = False AndAlso (x.ThreadState.HasFlag(ThreadState.Stopped) OrElse x.ThreadState.HasFlag(ThreadState.Aborted)))
        th = New Thread(ts)
        ' Background threads do not keep the process running once the foreground threads have
        ' ended.
        th.IsBackground = True
        th.Name = ThreadName
        Threads.Add(th)
        ' The thread is returned unstarted, so the caller must call Start, passing the argument
        ' for the parameterized form.
        Return th
    End Function

    ''' <summary>
    ''' Follows the same steps as the ParameterizedThreadStart overload, but for a start routine
    ''' that takes no argument.
    ''' </summary>
    Public Shared Function CreateThread(ByVal ts As ThreadStart, Optional ByVal ThreadName As String = "") As Thread
        Dim th As Thread
        If ThreadName <> "" Then
            Dim n = (From t As Thread In Threads
                     Where t.Name = ThreadName AndAlso t.IsAlive = False)
            If n.Count > 0 Then
                th = n.First
            End If
            Threads.Remove(th)
            th = Nothing
        End If
        Threads.RemoveAll(Function(x) x.IsAlive = False AndAlso (x.ThreadState.HasFlag(ThreadState.Stopped) OrElse x.ThreadState.HasFlag(ThreadState.Aborted)))
        th = New Thread(ts)
        th.IsBackground = True
        th.Name = ThreadName
        Threads.Add(th)
        Return th
    End Function

    Public Shared Sub KillAllThreads()
        Try
            For Each th As Thread In Threads
                Try
                    If th IsNot Nothing Then
                        ' The thread stored in MainUIThread is never aborted. Join blocks until
                        ' each aborted thread has actually ended.
                        If th.IsAlive AndAlso th.ManagedThreadId <> MainUIThread.ManagedThreadId Then
                            th.Abort()
                            th.Join()
                            th = Nothing
                        End If
                    End If
                Catch secEx As System.Security.SecurityException
                    secEx.GetHashCode()
                Catch tsEx As System.Threading.ThreadStateException
                    tsEx.GetHashCode()
                Catch ex As Exception
                    DebugPrint($"{th.Name} : {ex.Message}")
                End Try
            Next
        Catch ex As Exception

        End Try
        ' Runs after the loop whatever happened inside it, so the registry always ends up empty.
        Threads.Clear()
    End Sub


    ''' <summary>
    ''' Returns the shared list itself, so the caller sees later additions and removals.
    ''' </summary>
    Public Shared Function [Get]() As IEnumerable(Of Thread)
        Return Threads
    End Function
End Class
