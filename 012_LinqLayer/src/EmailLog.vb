' Holds email log rows for the rest of the program through ManagedDTO. EmailLog exposes each
' tblEmailLog column through a property that reads the row directly. The constructors, DataSource
' and _EmailLog all set the same row reference. Identity comes from ObjectID, which caches
' fldEmailLogID once it is nonzero and ignores assignment.
Imports System.ServiceModel

#Region "Emails"
''' <summary>
''' Wraps one tblEmailLog row. Each setter keeps a copy of the last value it wrote, and flags
''' HasChanged only when the new value differs from the row's current value.
''' </summary>
Public Class EmailLog
    Inherits ManagedDTO

    Private _identity As Integer = 0

    Public Sub New()
        Dim itm As New tblEmailLog
        ' A new row starts with this fixed date instead of Date's default value.
        itm.fldDateSent = New Date(1970, 1, 1, 1, 1, 1)
        DataSource = itm
    End Sub
    Public Sub New(itm As tblEmailLog)
        DataSource = itm
    End Sub

    Dim __EmailLog As tblEmailLog
    Public Property _EmailLog As tblEmailLog
        Get
            Return __EmailLog
        End Get
        Set(value As tblEmailLog)
            __EmailLog = value
        End Set
    End Property

    Dim _id As Integer
    Public ReadOnly Property ID As Integer
        Get
            ' When the row is gone, for example after Dispose, the last ID read is returned.
            _id = If(_EmailLog IsNot Nothing, _EmailLog.fldEmailLogID, _id)
            Return _id
        End Get
    End Property

    Dim _fldDateSent As Date
    Public Property fldDateSent As Date
        Get
            ' The column getters read the row with no check, so they need _EmailLog to be set.
            Return _EmailLog.fldDateSent
        End Get
        Set(value As Date)
            ' Date.Compare returns -1, 0 or 1, and a nonzero result converts to True. Example: an
            ' equal date gives 0, which is False, so nothing is written and HasChanged is
            ' untouched.
            If Date.Compare(value, _EmailLog.fldDateSent) Then
                HasChanged = True
                _EmailLog.fldDateSent = value
                _fldDateSent = _EmailLog.fldDateSent
            End If
        End Set
    End Property

    Dim _fldAutoReminderNum As Integer
    Public Property fldAutoReminderNum As Integer
        Get
            Return _EmailLog.fldAutoReminderNum
        End Get
        Set(value As Integer)
            If value <> _EmailLog.fldAutoReminderNum Then
                HasChanged = True
                _EmailLog.fldAutoReminderNum = value
                _fldAutoReminderNum = _EmailLog.fldAutoReminderNum
            End If
        End Set
    End Property

    Dim _fldScheduleID As Integer
    Public Property fldScheduleID As Integer
        Get
            Return _EmailLog.fldScheduleID
        End Get
        Set(value As Integer)
            If value <> _EmailLog.fldScheduleID Then
                HasChanged = True
                _EmailLog.fldScheduleID = value
                _fldScheduleID = _EmailLog.fldScheduleID
            End If
        End Set
    End Property

    Dim _fldSentByEmployeeID As Integer
    Public Property fldSentByEmployeeID As Integer
        Get
            Return _EmailLog.fldSentByEmployeeID
        End Get
        Set(value As Integer)
            If value <> _EmailLog.fldSentByEmployeeID Then
                HasChanged = True
                _EmailLog.fldSentByEmployeeID = value
                _fldSentByEmployeeID = _EmailLog.fldSentByEmployeeID
            End If
        End Set
    End Property

    Dim _fldEmailData As String
    Public Property fldEmailData As String
        Get
            Return _EmailLog.fldEmailData
        End Get
        Set(value As String)
            ' String <> treats Nothing as empty, so assigning "" to a field holding Nothing
            ' neither writes nor sets HasChanged.
            If value <> _EmailLog.fldEmailData Then
                HasChanged = True
                _EmailLog.fldEmailData = value
                _fldEmailData = _EmailLog.fldEmailData
            End If
        End Set
    End Property

    Dim _fldEmailTo As String
    Property fldEmailTo As String
        Get
            Return _EmailLog.fldEmailTo
        End Get
        Set(value As String)
            ' This compares through the getter, which reads the same field, so it behaves like the
            ' other setters.
            If value <> fldEmailTo Then
                HasChanged = True
                _EmailLog.fldEmailTo = value
                _fldEmailTo = _EmailLog.fldEmailTo
            End If
        End Set
    End Property

    Dim _fldEmailFrom As String
    Public Property fldEmailFrom As String
        Get
            Return _EmailLog.fldEmailFrom
        End Get
        Set(value As String)
            If value <> _EmailLog.fldEmailFrom Then
                HasChanged = True
                _EmailLog.fldEmailFrom = value
                _fldEmailFrom = _EmailLog.fldEmailFrom
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property Identity As Integer
        Get
            Return ObjectID
        End Get
    End Property

    ''' <summary>
    ''' The setter discards the value; Identity always comes from the row.
    ''' </summary>
    Public Property ObjectID As Integer
        Get
            ' The ID is cached once it is nonzero; while the row has no ID yet, every read tries
            ' again.
            If _identity = 0 AndAlso _EmailLog IsNot Nothing Then
                _identity = _EmailLog.fldEmailLogID
            End If
            Return _identity
        End Get
        Set(value As Integer)
        End Set
    End Property

    Public Overrides Property DataSource As Object
        Get
            Return _EmailLog
        End Get
        Set(value As Object)
            ' A value that is not a tblEmailLog fails at the conversion to tblEmailLog.
            _EmailLog = value
        End Set
    End Property

#Region "IDisposable Support"
    ''' <summary>
    ''' The row is dropped here; afterwards ID and ObjectID return their cached values, while the
    ''' column getters have no row to read.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            ' set large fields to null.
            Me._EmailLog = Nothing
        End If
        Me.disposedValue = True
    End Sub


#End Region
End Class

#End Region
