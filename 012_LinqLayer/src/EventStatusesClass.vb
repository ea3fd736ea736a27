''' <summary>
''' EventStatus wraps one valtblEventStatuse row and exposes its columns as typed properties. Each
''' getter reads its column through nz with a fallback value, and each setter writes straight into
''' the row object. EventStatusManager opens a data context, loads every valtblEventStatuses row and
''' wraps each one in an EventStatus, keeping the rows in the order the query returns them. The
''' wrappers keep references to entities from that context, and disposing the manager disposes the
''' context.
''' </summary>
Public Class EventStatus
    Private _HasChanged = False
    ''' <summary>
    ''' This is the backing row. Every property getter and setter reads or writes this object, so
    ''' the wrapper keeps no column values of its own.
    ''' </summary>
    Private Property valtblEventStatusesTable As valtblEventStatuse
    Sub New()
        ' A parameterless instance gets a fresh, unattached row rather than Nothing, so the
        ' property getters never dereference a null row.
        valtblEventStatusesTable = New valtblEventStatuse()
    End Sub
    Sub New(tbl As valtblEventStatuse)
        valtblEventStatusesTable = tbl
    End Sub
    Public Property HasChanged As Boolean
        Get
            Return _HasChanged
        End Get
        Set(value As Boolean)
            _HasChanged = value
        End Set
    End Property
    Public Property EventStatusID() As Integer
        Get
            Return nz(valtblEventStatusesTable.fldEventStatusID, 0)
        End Get
        Set(ByVal value As Integer)
            valtblEventStatusesTable.fldEventStatusID = value
        End Set
    End Property
    Public Property Description() As String
        Get
            Return nz(valtblEventStatusesTable.fldDescription, "")
        End Get
        Set(ByVal value As String)
            valtblEventStatusesTable.fldDescription = value
        End Set
    End Property
    Public Property StatusCode() As String
        Get
            Return nz(valtblEventStatusesTable.fldStatusCode, "")
        End Get
        Set(ByVal value As String)
            valtblEventStatusesTable.fldStatusCode = value
        End Set
    End Property
    Public Property Current() As Boolean
        Get
            Return nz(valtblEventStatusesTable.fldCurrent, False)
        End Get
        Set(ByVal value As Boolean)
            valtblEventStatusesTable.fldCurrent = value
        End Set
    End Property
    Public Property ChargeClient() As Boolean
        Get
            Return nz(valtblEventStatusesTable.fldChargeClient, 0)
        End Get
        Set(ByVal value As Boolean)
            valtblEventStatusesTable.fldChargeClient = value
        End Set
    End Property
    Public Property PayStaff() As Boolean
        Get
            Return nz(valtblEventStatusesTable.fldPayStaff, 0)
        End Get
        Set(ByVal value As Boolean)
            valtblEventStatusesTable.fldPayStaff = value
        End Set
    End Property
    Public Property CancelEvent() As Boolean
        Get
            Return nz(valtblEventStatusesTable.fldCancelEvent, 0)
        End Get
        Set(ByVal value As Boolean)
            valtblEventStatusesTable.fldCancelEvent = value
        End Set
    End Property
End Class

Public Class EventStatusManager
    Inherits List(Of EventStatus)
    Implements IDisposable
    ''' <summary>
    ''' The context is created as a field initializer, which runs before the constructor body, so
    ''' the query in New already has a context to run against.
    ''' </summary>
    Dim db As New PelriNorDataContext(GetSQLConnectionString)
    Sub New()
        Dim qry = From x In db.valtblEventStatuses Select x
        For Each itm In qry
            Me.Add(New EventStatus(itm))
        Next
    End Sub
#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' disposedValue stops the context from being disposed again when Dispose is called more
        ' than once.
        If Not disposedValue Then
            If disposing Then
                db.Dispose()
            End If
        End If
        disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
