' Runs work items one after another on a dedicated thread for each named queue, taking them in the
' order they reach the internal list. Instance hands out one queue per name from a shared
' dictionary. The Add overloads wrap tasks, actions and functions into Queueable objects and pass
' them to _Add, which appends them under queueLock and signals whQueue. EvaluateQueue waits for
' whPause (set by Start, reset by Pause) and for whQueue, then pops and runs every queued item,
' blocking on a per-item event that the item's continuation sets. Each Queueable reports
' completion or failure through events, which the queue re-raises as TaskCompleted and
' TaskFaulted, and then runs its optional Callback; Quit and Dispose cancel the token and set both
' events so the worker leaves its waits.
Imports System.Threading
Imports LinqLayer.Logging
Namespace Tasks
    Public Class TaskQueue
        Implements IDisposable

        ''' <summary>
        ''' Guards only the shared name-to-queue dictionary; the per-instance queueLock guards each
        ''' queue's own list.
        ''' </summary>
        Private Shared _queueLock As New Object

        ''' <summary>
        ''' Guards every read and write of Queue, which both the _Add delegates and the worker
        ''' thread touch.
        ''' </summary>
        Private queueLock As New Object
        Private queueThread As Thread
        ''' <summary>
        ''' Cancelled by Quit or Dispose; EvaluateQueue checks it at the top of its loop and again
        ''' after waking.
        ''' </summary>
        Private queueCancellationToken As New CancellationTokenSource
        ''' <summary>
        ''' Set by _Add after each append and reset by the worker right after it wakes, so one wake
        ''' can cover several additions.
        ''' </summary>
        Private whQueue As New ManualResetEvent(False)
        ''' <summary>
        ''' Starts unset, so a new queue accepts items but runs none of them until Start is called.
        ''' </summary>
        Private whPause As New ManualResetEvent(False)

        ''' <summary>
        ''' Counts _Add calls that got past the disposed check, including items later rejected as
        ''' duplicates, and feeds the debug names: after three such calls the next generated name
        ''' ends in "(4)".
        ''' </summary>
        Private taskCountTotal As Integer = 0
        ''' <summary>
        ''' Set only by Quit; _Add does not check it, so items added after Quit are stored but never
        ''' run.
        ''' </summary>
        Private isQuitting As Boolean = False

        Private Shared _queues As New Dictionary(Of String, TaskQueue)
        Private Shared ReadOnly Property ActiveQueues As Dictionary(Of String, TaskQueue)
            Get
                Return _queues
            End Get
        End Property

        ''' <summary>
        ''' Creates the queue, and with it its thread, on the first request for a name; later calls
        ''' with the same name get the same object. Nothing in this class removes an entry, so a
        ''' disposed queue stays registered under its name.
        ''' </summary>
        Public Shared ReadOnly Property Instance(ByVal name As String) As TaskQueue
            Get
                Dim queue As TaskQueue = Nothing
                SyncLock _queueLock
                    If Not _queues.ContainsKey(name) Then
                        _queues.Add(name, New TaskQueue)
                    End If
                    queue = _queues.Item(name)
                End SyncLock
                Return queue
            End Get
        End Property
        ''' <summary>
        ''' Items wait here in FIFO order; Pop always takes index 0, and the item being run has
        ''' already been removed.
        ''' </summary>
        Private Property Queue As New List(Of IQueueable)
        ''' <summary>
        ''' Counts only waiting items, not the one running, and returns 0 once the queue is
        ''' disposed.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                If disposedValue Then
                    Return 0
                End If
                Dim _count As Integer = 0
                SyncLock queueLock
                    _count = Queue.Count
                End SyncLock
                Return _count
            End Get
        End Property

        ''' <summary>
        ''' Private, so Instance is the only way to get a queue; the thread starts at once but
        ''' blocks on whPause.
        ''' </summary>
        Private Sub New()
            Me.queueThread = New Thread(AddressOf EvaluateQueue)
            Me.queueThread.Name = "OT Task Queue Thread"
            Me.queueThread.Start()
            ' Quitting on application exit lets the worker leave its waits; Quit ignores repeat
            ' calls and calls after Dispose.
            AddHandler System.Windows.Forms.Application.ApplicationExit, AddressOf Quit
        End Sub
        ''' <summary>
        ''' With debug logging on, unnamed items get a generated name built from taskCountTotal;
        ''' otherwise the name is empty.
        ''' </summary>
        Public Sub Add(ByVal task As System.Threading.Tasks.Task, Optional allowDuplicates As Boolean = True)
            If RegistrySettings.DebugLogging Then
                _Add(New Queueable(task, Nothing, "_Queueable(Task)_({0})".FormatA(taskCountTotal + 1)))
            Else
                _Add(New Queueable(task, Nothing, ""))
            End If
        End Sub
        ''' <summary>
        ''' An explicit name is used as given, even when it is empty.
        ''' </summary>
        Public Sub Add(ByVal task As System.Threading.Tasks.Task, name As String, Optional allowDuplicates As Boolean = True)
            _Add(New Queueable(task, Nothing, name))
        End Sub
        ''' <summary>
        ''' The caller's task must not be started yet, because Queueable.Start calls Start on it.
        ''' </summary>
        Public Sub Add(ByVal task As System.Threading.Tasks.Task, Callback As TaskCallback, Optional allowDuplicates As Boolean = True)
            If RegistrySettings.DebugLogging Then
                _Add(New Queueable(task, Callback, "_Queueable(Task)_({0})".FormatA(taskCountTotal + 1)))
            Else
                _Add(New Queueable(task, Callback, ""))
            End If
        End Sub
        Public Sub Add(ByVal task As System.Threading.Tasks.Task, Callback As TaskCallback, name As String, Optional allowDuplicates As Boolean = True)
            _Add(New Queueable(task, Callback, name))
        End Sub
        Public Sub Add(Of T)(ByVal task As System.Threading.Tasks.Task(Of T), Optional allowDuplicates As Boolean = True)
            If RegistrySettings.DebugLogging Then
                _Add(New Queueable(Of T)(task, Nothing, "_Queueable(Task)_({0})".FormatA(taskCountTotal + 1)))
            Else
                _Add(New Queueable(Of T)(task, Nothing, ""))
            End If
        End Sub
        Public Sub Add(Of T)(ByVal task As System.Threading.Tasks.Task(Of T), name As String, Optional allowDuplicates As Boolean = True)
            _Add(New Queueable(Of T)(task, Nothing, name))
        End Sub
        Public Sub Add(Of T)(ByVal task As System.Threading.Tasks.Task(Of T), Callback As TaskCallback, Optional allowDuplicates As Boolean = True)
            If RegistrySettings.DebugLogging Then
                _Add(New Queueable(Of T)(task, Callback, "_Queueable(Task)_({0})".FormatA(taskCountTotal + 1)))
            Else
                _Add(New Queueable(Of T)(task, Callback, ""))
            End If
        End Sub
        Public Sub Add(Of T)(ByVal task As System.Threading.Tasks.Task(Of T), Callback As TaskCallback, name As String, Optional allowDuplicates As Boolean = True)
            _Add(New Queueable(Of T)(task, Callback, name))
        End Sub
        ''' <summary>
        ''' The action is wrapped in an unstarted Task so the worker controls when it runs.
        ''' </summary>
        Public Sub Add(ByVal action As Action, Optional allowDuplicates As Boolean = True)
            If RegistrySettings.DebugLogging Then
                _Add(New Queueable(New System.Threading.Tasks.Task(action), Nothing, "_Queueable(Task)_({0})".FormatA(taskCountTotal + 1)))
            Else
                _Add(New Queueable(New System.Threading.Tasks.Task(action), Nothing, ""))
            End If
        End Sub
        Public Sub Add(ByVal action As Action, name As String, Optional allowDuplicates As Boolean = True)
            _Add(New Queueable(New System.Threading.Tasks.Task(action), Nothing, name))
        End Sub
        Public Sub Add(ByVal action As Action, Callback As TaskCallback, Optional allowDuplicates As Boolean = True)
            If RegistrySettings.DebugLogging Then
                _Add(New Queueable(New System.Threading.Tasks.Task(action), Callback, "_Queueable(Task)_({0})".FormatA(taskCountTotal + 1)))
            Else
                _Add(New Queueable(New System.Threading.Tasks.Task(action), Callback, ""))
            End If
        End Sub
        Public Sub Add(ByVal action As Action, Callback As TaskCallback, name As String, Optional allowDuplicates As Boolean = True)
            _Add(New Queueable(New System.Threading.Tasks.Task(action), Callback, name))
        End Sub
        ''' <summary>
        ''' Wrapped in an unstarted Task(Of T); the value ends up in the Queueable's Result
        ''' property.
        ''' </summary>
        Public Sub Add(Of T)(ByVal func As Func(Of T), Optional allowDuplicates As Boolean = True)
            If RegistrySettings.DebugLogging Then
                _Add(New Queueable(Of T)(New System.Threading.Tasks.Task(Of T)(func), Nothing, "_Queueable(Task)_({0})".FormatA(taskCountTotal + 1)))
            Else
                _Add(New Queueable(Of T)(New System.Threading.Tasks.Task(Of T)(func), Nothing, ""))
            End If
        End Sub
        Public Sub Add(Of T)(ByVal func As Func(Of T), name As String, Optional allowDuplicates As Boolean = True)
            _Add(New Queueable(Of T)(New System.Threading.Tasks.Task(Of T)(func), Nothing, name))
        End Sub
        Public Sub Add(Of T)(ByVal func As Func(Of T), Callback As TaskCallback, Optional allowDuplicates As Boolean = True)
            If RegistrySettings.DebugLogging Then
                _Add(New Queueable(Of T)(New System.Threading.Tasks.Task(Of T)(func), Callback, "_Queueable(Task)_({0})".FormatA(taskCountTotal + 1)))
            Else
                _Add(New Queueable(Of T)(New System.Threading.Tasks.Task(Of T)(func), Callback, ""))
            End If
        End Sub
        Public Sub Add(Of T)(ByVal func As Func(Of T), Callback As TaskCallback, name As String, Optional allowDuplicates As Boolean = True)
            _Add(New Queueable(Of T)(New System.Threading.Tasks.Task(Of T)(func), Callback, name))
        End Sub
        ''' <summary>
        ''' Writes a generated name into the caller's object only when debug logging is on and the
        ''' object has no name.
        ''' </summary>
        Public Sub Add(ByVal task As TaskQueue.IQueueable, Optional allowDuplicates As Boolean = True)
            If RegistrySettings.DebugLogging AndAlso task.Name.IsNullOrEmpty Then
                task.Name = "_Queueable(Task)_({0})".FormatA(taskCountTotal + 1)
            End If
            _Add(task)
        End Sub
        ''' <summary>
        ''' Releases the worker; it next checks whPause only after it has drained the whole queue,
        ''' so Pause does not stop a drain already under way.
        ''' </summary>
        Public Sub Start()
            If Not disposedValue Then
                whPause.Set()
            End If
        End Sub
        Public Sub Pause()
            If Not disposedValue Then
                whPause.Reset()
            End If
        End Sub
        ''' <summary>
        ''' Cancels and then sets both events, so the worker wakes from whichever wait it is in and
        ''' exits. Repeat calls and calls after Dispose do nothing. This does not wait for the thread.
        ''' </summary>
        Public Sub Quit()
            If Not isQuitting AndAlso Not disposedValue Then
                isQuitting = True
                queueCancellationToken.Cancel()
                whPause.Set()
                whQueue.Set()
            End If
        End Sub
        ''' <summary>
        ''' The append runs inside the delegate given to Task.Factory.Start rather than inline, and
        ''' only while the queue is not disposed.
        ''' </summary>
        Private Sub _Add(ByVal task As TaskQueue.IQueueable, Optional allowDuplicates As Boolean = True)
            If Not disposedValue Then
                System.Threading.Tasks.Task.Factory.Start(Sub()
                                                              If RegistrySettings.DebugLogging Then LinqLayer.Logging.Log.Info(Log.App.PelriNorPro, Log.Category.Queue, Log.EventType.Adding, task.Name)
                                                              taskCountTotal += 1
                                                              SyncLock queueLock
                                                                  ' Duplicates are judged by name against waiting
                                                                  ' items only; unnamed items are never rejected.
                                                                  If Not allowDuplicates AndAlso Not task.Name.IsNullOrEmpty Then
                                                                      If Queue.LongCount(Function(x) x.Name = task.Name) <> 0 Then
                                                                          ' Returning from the lambda skips both the append
                                                                          ' and the whQueue signal.
                                                                          Return
                                                                      End If
                                                                  End If
                                                                  Queue.Add(task)
                                                              End SyncLock
                                                              whQueue.Set()
                                                          End Sub)
            End If
        End Sub
        ''' <summary>
        ''' Worker thread body: it sleeps until the queue is running and signalled, then drains the
        ''' whole list before it waits again.
        ''' </summary>
        Private Sub EvaluateQueue()
            While Not queueCancellationToken.Token.IsCancellationRequested
                whPause.WaitOne()
                ' Waits in this order, so a paused queue keeps its signal until Start is called.
                whQueue.WaitOne()
                ' Reset comes before the drain, so an item added mid-drain sets the event again
                ' and causes one more pass; that pass may find the list empty.
                whQueue.Reset()
                ' Quit and Dispose set both events, so this check turns that forced wake into an
                ' exit instead of a drain.
                If isQuitting OrElse queueCancellationToken.Token.IsCancellationRequested Then
                    Exit While
                End If
                ' These handlers are built once per drain and attached to each item only while it
                ' runs, so no item holds a reference to the queue afterwards.
                Dim onStarted As QueueableHandler = Sub(t)
                                                        RaiseStarted(t)
                                                        If RegistrySettings.DebugLogging Then LinqLayer.Logging.Log.Info(Log.App.PelriNorPro, Log.Category.Queue, Log.EventType.Processing, t.Name)
                                                    End Sub
                Dim onFinished As QueueableHandler = Sub(t)
                                                         RaiseFinished(t)
                                                         If RegistrySettings.DebugLogging Then LinqLayer.Logging.Log.Info(Log.App.PelriNorPro, Log.Category.Queue, Log.EventType.Finished, t.Name)
                                                     End Sub
                Dim onFaulted As QueueableFaultedHandler = Sub(t, ex)
                                                               RaiseFaulted(t)
                                                               If RegistrySettings.DebugLogging Then LinqLayer.Logging.Log.Info(Log.App.PelriNorPro, Log.Category.Queue, Log.EventType.Faulted, String.Format("{0} : {1}".FormatA(t.Name, t.Exception)))
                                                           End Sub
                Dim task As TaskQueue.IQueueable = Pop()
                ' This inner loop does not check cancellation, so Quit or Dispose during a drain
                ' takes effect only after every waiting item has run.
                While task IsNot Nothing
                    Dim wh As New ManualResetEvent(False)
                    AddHandler task.Started, onStarted
                    AddHandler task.Finished, onFinished
                    AddHandler task.Faulted, onFaulted
                    ' The item's continuation sets wh, so WaitOne keeps the next item from
                    ' starting until this one has ended.
                    task.Start(wh)
                    wh.WaitOne()
                    RemoveHandler task.Started, onStarted
                    RemoveHandler task.Finished, onFinished
                    RemoveHandler task.Faulted, onFaulted
                    task = Pop()
                End While

            End While
        End Sub
        ''' <summary>
        ''' Returns Nothing when the list is empty, since the function's return value is never
        ''' assigned in that case; this is what ends the drain loop.
        ''' </summary>
        Private Function Pop() As TaskQueue.IQueueable
            SyncLock queueLock
                If Queue.Count > 0 Then
                    Pop = Queue.Item(0)
                    If RegistrySettings.DebugLogging Then LinqLayer.Logging.Log.Info(Log.App.PelriNorPro, Log.Category.Queue, Log.EventType.Fetched, Pop.Name)
                    Queue.RemoveAt(0)
                    If RegistrySettings.DebugLogging Then LinqLayer.Logging.Log.Info(Log.App.PelriNorPro, Log.Category.Queue, Log.EventType.Removed, Pop.Name & " Remaining Tasks:" & Queue.Count)
                End If
            End SyncLock
        End Function
        ''' <summary>
        ''' These raise the queue's events on whichever thread called the item's handler, usually
        ''' the task's continuation thread.
        ''' </summary>
        Private Sub RaiseStarted(ByVal task As IQueueable)
            RaiseEvent TaskStarted(Me, task)
        End Sub
        Private Sub RaiseFinished(ByVal task As IQueueable)
            RaiseEvent TaskCompleted(Me, task)
        End Sub
        Private Sub RaiseFaulted(ByVal task As IQueueable)
            RaiseEvent TaskFaulted(Me, task)
        End Sub
        Public Event TaskStarted As TaskEventHandler
        Public Event TaskCompleted As TaskEventHandler
        Public Event TaskFaulted As TaskEventHandler

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Runs cleanup once; disposedValue is set to True afterwards either way, which turns
            ' Add, Start, Pause, Quit and Count into no-ops.
            If Not Me.disposedValue Then
                If disposing Then
                    ' Cancelling and setting both events wakes the worker from either wait so that
                    ' Join can return.
                    If Not queueCancellationToken.IsCancellationRequested Then
                        queueCancellationToken.Cancel()
                    End If
                    whPause.Set()
                    whQueue.Set()
                    If queueThread.IsAlive Then
                        ' Blocks until the worker exits, which includes finishing any drain in
                        ' progress.
                        queueThread.Join()
                    End If
                    queueThread = Nothing
                    queueCancellationToken = Nothing
                    ' Items still waiting here are dropped without running and without their
                    ' callbacks.
                    Queue.Clear()
                    whPause.Dispose()
                    whQueue.Dispose()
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

        ''' <summary>
        ''' Holds only string constants; the private constructor keeps the class from being
        ''' instantiated.
        ''' </summary>
        Public NotInheritable Class Constants
            Private Sub New()

            End Sub
            Public Const OTP_CORE As String = "otp_core"
            Public Const EXCEL_CORE As String = "excel_core"
            Public Const LACERTE_CORE As String = "lacerte_core"
            Public Const QUICKBOOKS_CORE As String = "quickbooks_core"
            Public Const PROFILE_CORE As String = "profile_core"
            Public Const XERO_CORE As String = "xero_core"
            Public Const LINQLAYER_CORE As String = "linqlayer_core"

        End Class

        ''' <summary>
        ''' Contract the worker relies on: Start must begin the work and later set the given event,
        ''' and Name is used for duplicate checks and logging.
        ''' </summary>
        Public Interface IQueueable
            Event Started As QueueableHandler
            Event Finished As QueueableHandler
            Event Faulted As QueueableFaultedHandler
            ReadOnly Property Exception As Exception
            Overloads Property Callback As TaskCallback
            Overloads Property Name As String
            Overloads Sub Start(ByVal wh As ManualResetEvent)
        End Interface

        Public Delegate Sub QueueableHandler(ByVal sender As IQueueable)
        Public Delegate Sub QueueableFaultedHandler(ByVal sender As IQueueable, ByVal exception As Exception)

        Public Delegate Sub TaskEventHandler(ByVal sender As TaskQueue, ByVal e As IQueueable)

        ''' <summary>
        ''' Invoked by a Queueable after its Finished or Faulted event, on the continuation's
        ''' thread.
        ''' </summary>
        Public Delegate Sub TaskCallback(ByVal task As IQueueable)

        ''' <summary>
        ''' Wraps an unstarted non-generic Task so the queue can start it and learn when it has
        ''' ended.
        ''' </summary>
        Public Class Queueable : Implements IQueueable

            Public Event Started As QueueableHandler Implements IQueueable.Started
            Public Event Finished As QueueableHandler Implements IQueueable.Finished
            Public Event Faulted As QueueableFaultedHandler Implements IQueueable.Faulted

            Private queued As System.Threading.Tasks.Task
            ''' <summary>
            ''' Stays Nothing unless the task faulted; it then holds the task's AggregateException.
            ''' </summary>
            Private faultedExc As Exception

            Public ReadOnly Property Exception As Exception Implements IQueueable.Exception
                Get
                    Return faultedExc
                End Get
            End Property

            Public Overloads Property Callback As TaskCallback Implements IQueueable.Callback
            Public Overloads Property Name As String Implements IQueueable.Name

            Public Sub New(ByVal task As System.Threading.Tasks.Task, ByVal taskname As String)
                Me.queued = task
                Me.Name = taskname
            End Sub
            Public Sub New(ByVal task As System.Threading.Tasks.Task, ByVal cb As TaskCallback, ByVal taskname As String)
                Me.queued = task
                Me.Callback = cb
                Me.Name = taskname
            End Sub
            ''' <summary>
            ''' The continuation is attached before Start, so it runs for every outcome; calling
            ''' Start on an already-started task throws.
            ''' </summary>
            Public Overloads Sub Start(ByVal wh As ManualResetEvent) Implements IQueueable.Start
                queued.ContinueWith(Sub(tsk As Task)
                                        ' Setting wh first releases the worker before the events
                                        ' and Callback of this item run.
                                        wh.Set()
                                        ' A cancelled task has no Exception, so it takes the
                                        ' Finished path.
                                        If tsk.Exception IsNot Nothing Then
                                            RaiseFaulted(tsk.Exception)
                                        Else
                                            RaiseFinished()
                                        End If
                                        If Me.Callback IsNot Nothing Then
                                            Me.Callback.Invoke(Me)
                                        End If
                                    End Sub)
                queued.Start()

            End Sub
            Private Sub RaiseStart()
                RaiseEvent Started(Me)
            End Sub
            Private Sub RaiseFinished()
                RaiseEvent Finished(Me)
            End Sub
            Private Sub RaiseFaulted(ByVal exc As Exception)
                Me.faultedExc = exc
                RaiseEvent Faulted(Me, exc)
            End Sub
        End Class

        ''' <summary>
        ''' Same flow as Queueable, but it also copies the task's value into Result when the task
        ''' succeeds.
        ''' </summary>
        Public Class Queueable(Of mType) : Implements IQueueable

            Public Event Started As QueueableHandler Implements IQueueable.Started
            Public Event Finished As QueueableHandler Implements IQueueable.Finished
            Public Event Faulted As QueueableFaultedHandler Implements IQueueable.Faulted

            Private queued As System.Threading.Tasks.Task(Of mType)
            Private faultedExc As Exception

            Public ReadOnly Property Exception As Exception Implements IQueueable.Exception
                Get
                    Return faultedExc
                End Get
            End Property

            Public Overloads Property Callback As TaskCallback Implements IQueueable.Callback
            Public Overloads Property Name As String Implements IQueueable.Name

            ''' <summary>
            ''' Left at the default value of mType unless the task ran to completion.
            ''' </summary>
            Public Property Result As mType

            Public Sub New(ByVal task As System.Threading.Tasks.Task(Of mType), ByVal taskname As String)
                Me.queued = task
                Me.Name = taskname
            End Sub
            Public Sub New(ByVal task As System.Threading.Tasks.Task(Of mType), ByVal cb As TaskCallback, ByVal taskname As String)
                Me.queued = task
                Me.Callback = cb
                Me.Name = taskname
            End Sub
            Public Overloads Sub Start(ByVal wh As ManualResetEvent) Implements IQueueable.Start
                queued.ContinueWith(Sub(ByVal tsk As Task)
                                        wh.Set()
                                        ' Result is read only on success, because reading
                                        ' queued.Result from a faulted or cancelled task would
                                        ' throw.
                                        If tsk.Status = TaskStatus.RanToCompletion Then Me.Result = queued.Result
                                        If tsk.Exception IsNot Nothing Then
                                            RaiseFaulted(tsk.Exception)
                                        Else
                                            RaiseFinished()
                                        End If
                                        If Me.Callback IsNot Nothing Then
                                            Me.Callback.Invoke(Me)
                                        End If
                                    End Sub)
                queued.Start()

            End Sub
            Private Sub RaiseStart()
                RaiseEvent Started(Me)
            End Sub
            Private Sub RaiseFinished()
                RaiseEvent Finished(Me)
            End Sub
            ''' <summary>
            ''' Stores the exception before raising, so handlers and the Callback can read it
            ''' through the Exception property.
            ''' </summary>
            Private Sub RaiseFaulted(ByVal exc As Exception)
                Me.faultedExc = exc
                RaiseEvent Faulted(Me, exc)
            End Sub
        End Class
    End Class

End Namespace
