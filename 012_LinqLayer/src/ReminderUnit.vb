''' <summary>
''' Wraps one reminder-unit row and exposes its ID and description read-only, reading them straight
''' from the row each time. The row can be swapped through ReminderTable. Dispose only clears the
''' reference, after which ID and Desc throw on Nothing.
''' </summary>
Public Class ReminderUnit : Implements IDisposable
    Private _remindertable As valTblReminderUnit
    Public Sub New(ByVal tbl As valTblReminderUnit)
        _remindertable = tbl
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _remindertable = Nothing
    End Sub

#Region "Properties"

    Public Property ReminderTable() As valTblReminderUnit
        Get
            Return _remindertable
        End Get
        Set(ByVal value As valTblReminderUnit)
            _remindertable = value
        End Set
    End Property

    Public ReadOnly Property ID() As Integer
        Get
            Return ReminderTable.fldReminderUnitID
        End Get
    End Property

    Public ReadOnly Property Desc() As String
        Get
            Return ReminderTable.fldReminderUnitDesc
        End Get
    End Property
#End Region

End Class
