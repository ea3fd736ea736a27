' Runs a caller-supplied action once for each work item on a background thread, and also writes
' audit trails for deleted schedule and contact rows. The caller sets WorkItems and
' WorkerFunction, then calls BeginWork, which checks both and hands them to DoWork on a new
' thread. DoWork raises started, then a progress event after each item and an error event for each
' failing item, then completed. All of these events are raised on the worker thread, not the
' caller's.
Imports OTAudit
Public Class GenericThreadedWorkerExample
    Implements IThreadedWorker(Of GenericThreadedWorkerExample.GenericData)
#Region "Events"
    Public Event WorkerCompleted As IThreadedWorker(Of GenericData).WorkerCompletedCallback
    Public Event WorkerReportProgress As IThreadedWorker(Of GenericData).WorkerReportProgressCallback
    Public Event WorkerStarted As IThreadedWorker(Of GenericData).WorkerStartedCallback
    Public Event WorkerErrorEncountered As IThreadedWorker(Of GenericData).WorkerEncounteredErrorCallback
#End Region

#Region "Private Class Declarations for Internal Use"
    Private _workitems As IEnumerable(Of GenericData)
    Private _workerFunction As Action(Of GenericData)
    Private workerThread As Threading.Thread
#End Region

#Region "ThreadedWorker Interface Properties"
    Property WorkItems As IEnumerable(Of GenericData)
        Get
            Return _workitems
        End Get
        Set(value As IEnumerable(Of GenericData))
            _workitems = value
        End Set
    End Property
    Property WorkerFunction As Action(Of GenericData)
        Get
            Return _workerFunction
        End Get
        Set(value As Action(Of GenericData))
            _workerFunction = value
        End Set
    End Property
#End Region

#Region "Private Class Methods"
    Private Class ThreadStartParams
        Sub New(items As IEnumerable(Of GenericData), funct As Action(Of GenericData))
            Me.WorkItems = items
            Me.WorkerFunction = funct
        End Sub
        Property WorkItems As IEnumerable(Of GenericData)
        Property WorkerFunction As Action(Of GenericData)
    End Class
    ''' <summary>
    ''' An exception from one item is caught and reported, so the loop moves on to the next item,
    ''' and progress is still reported for the failed item.
    ''' </summary>
    Private Sub DoWork(prm As ThreadStartParams)
        InvokeWorkerStarted()
        Dim cntr As Integer = 0
        For Each itm In prm.WorkItems
            cntr += 1
            Try
                prm.WorkerFunction.Invoke(itm)
            Catch ex As Exception
                InvokeWorkerError(New KeyValuePair(Of GenericData, Exception)(itm, ex))
            End Try
            ' Progress is the fraction of items handled so far. For example, with 4 items, the
            ' second pass gives 2 / 4 = 0.5. VB's "/" gives a Double even with integer operands.
            ' Count is read again on every pass.
            Dim args As New ThreadedWorkerEventArgs(Of GenericData)(cntr / prm.WorkItems.Count, itm, False)
            InvokeReportProgress(args)
            ' A progress handler can set Cancel to True to skip the remaining items.
            ' WorkerCompleted is still raised afterward. An empty sequence raises only started and
            ' completed.
            If args.Cancel Then
                Exit For
            End If
        Next
        InvokeWorkerCompleted()
    End Sub

    Private Sub InvokeReportProgress(e As ThreadedWorkerEventArgs(Of GenericData))
        RaiseEvent WorkerReportProgress(Me, e)
    End Sub
    Private Sub InvokeWorkerStarted()
        RaiseEvent WorkerStarted(Me, EventArgs.Empty)
    End Sub
    Private Sub InvokeWorkerCompleted()
        RaiseEvent WorkerCompleted(Me, EventArgs.Empty)
    End Sub
    Private Sub InvokeWorkerError(data As KeyValuePair(Of GenericData, Exception))
        RaiseEvent WorkerErrorEncountered(Me, data)
    End Sub
#End Region

#Region "Custom Exceptions"
    Public Class WorkItemsNotSpecifiedException
        Inherits Exception
        Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class
    Public Class WorkerFunctionNotSpecifiedException
        Inherits Exception
        Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class
#End Region

#Region "This part is solely for decoration purposes"

    Private Delegate Sub NoParameterDelegate()
    Private Delegate Sub ParameterizedDelegate(arg As ThreadedWorkerEventArgs(Of GenericData))
    Sub New()

    End Sub
#End Region

#Region "Groundwork"
    Public Class GenericData
        Property Thing As Object
    End Class
#End Region
    ''' <summary>
    ''' It allows for simple code to be passed into a thread to be executed one time for each item passed in.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub BeginWork() Implements IThreadedWorker(Of GenericData).BeginWork
        ' Both checks run on the calling thread, so a missing setting throws to the caller before
        ' any thread or event starts.
        If _workitems Is Nothing Then
            Throw New WorkItemsNotSpecifiedException("WorkItems must be specified before a call to BeginWork() can be completed.")
        End If
        If _workerFunction Is Nothing Then
            Throw New WorkerFunctionNotSpecifiedException("WorkerFunction must be specified before a call to BeginWork() can be completed.")
        End If
        ' Every call starts a new thread, and the field keeps only the latest one.
        workerThread = New Threading.Thread(AddressOf DoWork)
        ' The references held at this moment are passed in, so setting the properties again later
        ' doesn't change what the running DoWork uses.
        workerThread.Start(New ThreadStartParams(_workitems, _workerFunction))
    End Sub

    Property GCCount As Integer = 0
End Class
Public Class QuickAudit
    Shared Sub CreateScheduleDeleteRecords(deletes As IEnumerable(Of tblSchedule))
        ' The Auditor sends its SQL through the given lambda. The Using block disposes it once the
        ' trail has been saved.
        Using adt As New Auditor("WorkSpace", Nothing, OTMy.MyNamespace.EmployeeID, Utility.ComputerNameID, Utility.ComputerLoginNameID, Sub(msg) ScalarConnection.RunSql(msg))
            ' The selector gives the key recorded for each deleted row.
            adt.CreateDeletedTrail(deletes, GetType(tblSchedule), Function(x As tblSchedule) x.fldScheduleID)
            adt.SaveAuditItems()
        End Using
    End Sub
    Shared Sub CreateContactDeleteRecords(deletes As IEnumerable(Of tblContact))
        Using adt As New Auditor("WorkSpace", Nothing, OTMy.MyNamespace.EmployeeID, Utility.ComputerNameID, Utility.ComputerLoginNameID, Sub(msg) ScalarConnection.RunSql(msg))
            ' This is the same pattern as the schedule version, keyed on the contact ID.
            adt.CreateDeletedTrail(deletes, GetType(tblContact), Function(x As tblContact) x.fldContactID)
            adt.SaveAuditItems()
        End Using
    End Sub
End Class
