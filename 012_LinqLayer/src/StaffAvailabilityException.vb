''' <summary>
''' Wraps one StaffAvailabilityExceptionsTable row with the same compare-then-write change tracking
''' as StaffAvailability, but HasChanged here is a plain auto property. Both constructors leave
''' HasChanged False, so a new exception is only flagged once a setter actually changes a value.
''' OccurrenceDate, StartTime and Duration expose null as it is, while the other columns read their
''' defaults when null. AvailabilityID ties the exception to its parent availability row.
''' </summary>
Public Class StaffAvailabilityException
    Private source As StaffAvailabilityExceptionsTable

    Public Sub New()
        source = New StaffAvailabilityExceptionsTable
    End Sub
    Public Sub New(ByVal source As StaffAvailabilityExceptionsTable)
        Me.source = source
    End Sub

    ''' <summary>
    ''' Starts False and is only ever set to True by the setters; nothing in this class clears it.
    ''' </summary>
    Public Property HasChanged() As Boolean

    Public ReadOnly Property TableSource() As StaffAvailabilityExceptionsTable
        Get
            Return source
        End Get
    End Property

    Public Property ExceptionID() As Integer
        Get
            Return source.ExceptionID
        End Get
        Set(ByVal value As Integer)
            ' The key can only be read; assigning it always throws.
            Throw New NotSupportedException("StaffAvailabilityException.ExceptionID is read-only.")
        End Set
    End Property

    Public Property OriginalDate() As Date
        Get
            Return source.OriginalDate.GetValueOrDefault
        End Get
        Set(ByVal value As Date)
            ' A null column reads as Date.MinValue, so assigning Nothing or Date.MinValue to it
            ' writes nothing and leaves the column null.
            If value <> Me.OriginalDate Then
                source.OriginalDate = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property OccurrenceDate() As Date?
        Get
            Return source.OccurrenceDate
        End Get
        Set(ByVal value As Date?)
            ' Null and a value are treated as different. For example, null to Nothing is no
            ' change, while null to any date is one, even a date equal to the default.
            If value.HasValue <> Me.OccurrenceDate.HasValue OrElse _
                value.GetValueOrDefault <> Me.OccurrenceDate.GetValueOrDefault Then
                source.OccurrenceDate = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property StartTime() As Date?
        Get
            Return source.StartTime
        End Get
        Set(ByVal value As Date?)
            If value.HasValue <> Me.StartTime.HasValue OrElse _
                value.GetValueOrDefault <> Me.StartTime.GetValueOrDefault Then
                source.StartTime = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property Duration() As Integer?
        Get
            Return source.Duration
        End Get
        Set(ByVal value As Integer?)
            ' Duration null to 0 counts as a change because HasValue differs, though both sides
            ' read 0 through GetValueOrDefault.
            If value.HasValue <> Me.Duration.HasValue OrElse _
                value.GetValueOrDefault <> Me.Duration.GetValueOrDefault Then
                source.Duration = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property IsDeleted() As Boolean
        Get
            ' A null column reads as False, so setting False leaves it null and unflagged.
            Return source.IsDeleted.GetValueOrDefault
        End Get
        Set(ByVal value As Boolean)
            If value <> Me.IsDeleted Then
                source.IsDeleted = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property AvailabilityID() As Integer
        Get
            ' A null link reads as 0, the same value that setting 0 compares against.
            Return source.AvailabilityID.GetValueOrDefault
        End Get
        Set(ByVal value As Integer)
            If value <> Me.AvailabilityID Then
                source.AvailabilityID = value
                HasChanged = True
            End If
        End Set
    End Property
End Class
