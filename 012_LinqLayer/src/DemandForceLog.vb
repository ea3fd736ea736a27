''' <summary>
''' Represents the log entry from each Demand Force sync
''' </summary>
''' <remarks></remarks>
Public Class DemandForceLogEntry
    Implements IDisposable

    ''' <summary>
    ''' Backing row. Every property reads and writes through it, so it must not be Nothing while the
    ''' entry is in use.
    ''' </summary>
    Public Property DemandForceTable As DemandForceLog

#Region "Properties"
    ''' <summary>
    ''' Gets the LogID
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property LogID As Integer
        Get
            ' Save treats a LogID of 0 as a row that has not been inserted yet. -1 appears only
            ' when the column reads as null.
            Return nz(DemandForceTable.LogID, -1)
        End Get
    End Property

    ''' <summary>
    ''' Log: Action Date
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ActionDate As Date
        Get
            Return nz(DemandForceTable.ActionDate, NullDate)
        End Get
        Set(value As Date)
            DemandForceTable.ActionDate = value
        End Set
    End Property

    ''' <summary>
    ''' Flag determines whether Sync was successful
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Successful As Boolean
        Get
            Return nz(DemandForceTable.Successful, False)
        End Get
        Set(value As Boolean)
            DemandForceTable.Successful = value
        End Set
    End Property

    ''' <summary>
    ''' Log: Number of Contacts Synced
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ContactsSynced As Integer
        Get
            Return CInt(nz(DemandForceTable.ContactsSynced, 0))
        End Get
        Set(value As Integer)
            DemandForceTable.ContactsSynced = value
        End Set
    End Property

    ''' <summary>
    ''' Log: Number of Appointments Synced
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AppointmentsSynced As Integer
        Get
            Return CInt(nz(DemandForceTable.AppointmentsSynced, 0))
        End Get
        Set(value As Integer)
            DemandForceTable.AppointmentsSynced = value
        End Set
    End Property

    ''' <summary>
    ''' Log: Number of Transactions Synced
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TransactionsSynced As Integer
        Get
            Return CInt(nz(DemandForceTable.TransactionsSynced, 0))
        End Get
        Set(value As Integer)
            DemandForceTable.TransactionsSynced = value
        End Set
    End Property

    ''' <summary>
    ''' Log: Number of Taxes Synced
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TaxesSynced As Integer
        Get
            Return CInt(nz(DemandForceTable.TaxesSynced, 0))
        End Get
        Set(value As Integer)
            DemandForceTable.TaxesSynced = value
        End Set
    End Property

    ''' <summary>
    ''' Log: Error Message (if any)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ErrorMessage As String
        Get
            Return nz(DemandForceTable.ErrorMessage, "")
        End Get
        Set(value As String)
            DemandForceTable.ErrorMessage = value
        End Set
    End Property

    ''' <summary>
    ''' Log: Raw Data (if any)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RawData As String
        Get
            Return nz(DemandForceTable.RawData, "")
        End Get
        Set(value As String)
            DemandForceTable.RawData = value
        End Set
    End Property

    ''' <summary>
    '''  Log: Issue Addressed
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IssueAddressed As Boolean
        Get
            Return nz(DemandForceTable.IssueAddressed, False)
        End Get
        Set(value As Boolean)
            ' Writes when the value changes or when the column is still null, so setting False on
            ' a null column stores an explicit False.
            If value <> Me.IssueAddressed OrElse Not DemandForceTable.IssueAddressed.HasValue Then
                DemandForceTable.IssueAddressed = value
            End If
        End Set
    End Property

#End Region


    ''' <summary>
    ''' Class to hold the log entry from each sync
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        DemandForceTable = New DemandForceLog
    End Sub

    ''' <summary>
    ''' Class to hold the log entry from each sync
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(df As DemandForceLog)
        DemandForceTable = df
    End Sub

    ''' <summary>
    ''' Format The Log Entry
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        Dim ret As String = ""
        ' The success text reports only contacts and appointments. Transaction and tax counts are
        ' not shown.
        If Successful Then
            'entry is a successful sync entry
            ret = String.Format("{0}" & vbNewLine & "Syncronized: {1} Contacts and {2} Appointments.",
                                ActionDate.ToString, ContactsSynced, AppointmentsSynced)
        Else
            'entry is a failed sync
            ret = String.Format("Error during Sync : {0} - {1}",
                                ActionDate.ToString, ErrorMessage)
            ret = ret & vbNewLine & "Raw Data:"
            ret = ret & vbTab & RawData
        End If
        Return ret
    End Function


#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' This only drops the reference. Any property read after Dispose throws
                ' NullReferenceException.
                DemandForceTable = Nothing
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

Public Class DemandForceLogManager
    Inherits List(Of DemandForceLogEntry)
    Implements IManagerObject(Of DemandForceLogEntry)
    Implements IDisposable

#Region "Properties"
    ''' <summary>
    ''' One data context lives as long as the manager. Rows loaded through it stay tracked by it
    ''' until Dispose.
    ''' </summary>
    Private db As New PelriNorDataContext(Utility.GetSQLConnectionString(120))

#End Region

#Region "Constructors"
    ''' <summary>
    ''' Class to manage working with the Demand Force Log files
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Loads every log row at construction, with no filter.
        For Each log As DemandForceLog In From x In db.DemandForceLogs
            Me.Add(New DemandForceLogEntry(log))
        Next
    End Sub
#End Region

#Region "Functions"
    Public Function AddNew() As DemandForceLogEntry Implements IManagerObject(Of DemandForceLogEntry).AddNew
        ' The new entry is not attached to db until Save inserts it.
        Dim ent As New DemandForceLogEntry()
        Me.Add(ent)
        Return ent
    End Function

    ''' <summary>
    ''' Deletes the log entries older than three months
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CleanUpLogs()
        ' ToList takes a snapshot first, because Delete removes items from this list and removing
        ' during enumeration would throw. Only calendar days are compared: an entry dated exactly
        ' three months before today is kept, and one a day older is deleted. Each Delete submits
        ' on its own.
        For Each entry As DemandForceLogEntry In (From Log In Me Where (Log.ActionDate.Date < DateTime.Now.AddMonths(-3).Date)).ToList
            Delete(entry)
        Next
    End Sub


    ''' <summary>
    ''' Deletes a single DemandForce Log Entry
    ''' </summary>
    ''' <param name="df"></param>
    ''' <remarks></remarks>
    Public Sub Delete(df As DemandForceLogEntry) Implements IManagerObject(Of DemandForceLogEntry).Delete
        'ignore IList Interface Properties
        If df.LogID > 0 Then
            ' Unlike Save, this removes the entry from the list and submits at once.
            db.DemandForceLogs.DeleteOnSubmit(df.DemandForceTable)
        End If
        Me.Remove(df)
        SubmitChanges(db)
    End Sub

    ''' <summary>
    ''' Saves New log entries
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Save() Implements IManagerObject(Of DemandForceLogEntry).Save
        ' Rows loaded in the constructor are already tracked by db, so only new entries need
        ' InsertOnSubmit. Edits to loaded entries go out with the same submit.
        For Each df In Me
            'we only save NEW log entries
            If df.LogID = 0 Then
                db.DemandForceLogs.InsertOnSubmit(df.DemandForceTable)
            End If
        Next
        SubmitChanges(db)
    End Sub

    ''' <summary>
    ''' Save a specfic log entry
    ''' </summary>
    ''' <param name="df"></param>
    ''' <remarks></remarks>
    Public Sub Save(ByVal df As DemandForceLogEntry) Implements IManagerObject(Of DemandForceLogEntry).Save
        ' The submit also sends any other changes pending in db, not just this entry.
        If df.LogID = 0 Then
            db.DemandForceLogs.InsertOnSubmit(df.DemandForceTable)
        End If
        SubmitChanges(db)
    End Sub

    Public Shared Function GetCountForDate(ByVal dt As Date) As Integer
        Dim ret As Integer = 0
        Using db As New PelriNorDataContext(Utility.GetSQLConnectionString(120))
            ' A null ActionDate becomes the minimum Date here, so it matches only when dt is that
            ' value. The time part of dt is ignored.
            ret = (From x In db.DemandForceLogs
                   Where x.ActionDate.GetValueOrDefault.Date = dt.Date).Count()
        End Using
        Return ret
    End Function

    ''' <summary>
    ''' Gets a list of all of the Log entries with unaddressed issues
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetUnaddressedIssues() As DemandForceLogManager
        ' Loads every row and filters in memory. The caller owns the returned manager and its data
        ' context and should dispose it. Successful is not checked here, unlike the SQL filter in
        ' HasUnaddressedIssues.
        Dim ret As New DemandForceLogManager
        'remove all entries w/o error messages
        ret.RemoveAll(Function(x) x.ErrorMessage.IsNullOrEmpty)
        'remove all entries that are addressed
        ret.RemoveAll(Function(x) x.IssueAddressed)
        Return ret
    End Function

    ''' <summary>
    ''' Determine if there are Unaddressed Issues (without loading all of the Log Details)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function HasUnaddressedIssues() As Boolean
        ' Nulls are treated as Successful 0, ErrorMessage empty and IssueAddressed 0, matching the
        ' defaults the entry properties return. Keep this filter identical to the one in
        ' UnaddressedIssueCount.
        Dim ret As Object = DLookup("TOP 1 LogID", "DemandForceLog", "IsNull(Successful,0) = 0 AND IsNull(ErrorMessage,'') <> '' AND IsNull(IssueAddressed,0) = 0")
        Return ret IsNot Nothing
    End Function

    ''' <summary>
    ''' Determine if there are Unaddressed Issues (without loading all of the Log Details)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function UnaddressedIssueCount() As Integer
        ' Same condition as HasUnaddressedIssues, counted instead of looked up.
        Return DCount("LogID", "DemandForceLog", "IsNull(Successful,0) = 0 AND IsNull(ErrorMessage,'') <> '' AND IsNull(IssueAddressed,0) = 0")
    End Function

#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' After this the manager holds no entries and db is Nothing, so it cannot load or
                ' save again.
                For Each dl As DemandForceLogEntry In Me
                    dl.Dispose()
                Next
                Me.Clear()
                db.Dispose()
                db = Nothing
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
