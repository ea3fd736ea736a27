' Represents a time span as a start DateTime plus a TimeSpan length, with the end derived rather
' than stored, and tests two spans for overlap or containment. Most read-only members forward to
' the start value. The shared Now, Today and UtcNow ignore any instance and read the system clock.
' Setting the end recomputes the duration, so the start has to be set first.
Option Strict On
Imports Microsoft.VisualBasic
Imports System.Runtime.CompilerServices

Public Class DateTimeDuration
    Private _Duration As TimeSpan
    Public Property Duration() As TimeSpan
        Get
            Return _Duration
        End Get
        Set(ByVal value As TimeSpan)
            _Duration = value
        End Set
    End Property
    Private _DateTime As DateTime
    Public Property DateTime() As DateTime
        Get
            Return _DateTime
        End Get
        Set(ByVal value As DateTime)
            _DateTime = value
        End Set
    End Property
    ''' <summary>
    ''' Computed on every read as start plus duration, so moving DateTime moves the end with it.
    ''' </summary>
    Public Property EndDateTime() As DateTime
        Get
            Return DateTime.Add(Duration)
        End Get
        Set(value As DateTime)
            ' Stores the difference; an end earlier than the start yields a negative duration.
            Duration = value.Subtract(DateTime)
        End Set
    End Property
    Public ReadOnly Property [Date]() As Date
        Get
            Return DateTime.Date
        End Get
    End Property
    Public ReadOnly Property Day() As Integer
        Get
            Return DateTime.Day
        End Get
    End Property
    Public ReadOnly Property DayOfWeek() As DayOfWeek
        Get
            Return DateTime.DayOfWeek
        End Get
    End Property
    Public ReadOnly Property Hour() As Integer
        Get
            Return DateTime.Hour
        End Get
    End Property
    Public ReadOnly Property Minute() As Integer
        Get
            Return DateTime.Minute
        End Get
    End Property
    Public ReadOnly Property Second() As Integer
        Get
            Return DateTime.Second
        End Get
    End Property
    Public ReadOnly Property Millisecond() As Integer
        Get
            Return DateTime.Millisecond
        End Get
    End Property
    Public ReadOnly Property Ticks() As Long
        Get
            Return DateTime.Ticks
        End Get
    End Property
    Public Shared ReadOnly Property Now() As DateTime
        Get

            Return System.DateTime.Now
        End Get
    End Property
    Public ReadOnly Property TimeOfDay() As TimeSpan
        Get
            Return DateTime.TimeOfDay
        End Get
    End Property
    Public Shared ReadOnly Property Today() As DateTime
        Get
            Return System.DateTime.Today
        End Get
    End Property
    Public Shared ReadOnly Property UtcNow() As DateTime
        Get
            Return System.DateTime.UtcNow
        End Get
    End Property
    Public ReadOnly Property Year() As Integer
        Get
            Return DateTime.Year
        End Get
    End Property
    Public Sub New(ByVal dt As DateTime, ByVal dur As TimeSpan)
        DateTime = dt
        Duration = dur
    End Sub
    Public Sub New(ByVal dt As DateTime, ByVal dt2 As DateTime)
        DateTime = dt
        ' Has to follow the start assignment because the EndDateTime setter subtracts the current
        ' start.
        EndDateTime = dt2
    End Sub
    ''' <summary>
    ''' Spans are treated as half-open, so touching ends do not intersect: 9:00–10:00 against
    ''' 10:00–11:00 reaches the first branch, 10:00 is not after 10:00, and it returns False, while
    ''' against 9:30–10:30 it returns True.
    ''' </summary>
    Public Function IntersectsWith(ByVal dt As DateTimeDuration) As Boolean
        If DateTime < dt.DateTime Then
            If EndDateTime > dt.DateTime Then
                Return True
            Else
                Return False
            End If

        ElseIf DateTime = dt.DateTime Then
            Return True
        Else
            ' This span starts later here, so it overlaps only if it begins before the other one
            ' ends.
            If DateTime < dt.EndDateTime Then
                Return True
            Else
                Return False
            End If

        End If

    End Function
    Function Contains(ByVal child As DateTimeDuration) As Boolean
        ' Both bounds are inclusive, so two identical spans contain each other.
        Return DateTime <= child.DateTime AndAlso EndDateTime >= child.EndDateTime
    End Function

    Public Overrides Function ToString() As String
        ' The end shows only its short time, so a span that crosses midnight does not show its end
        ' date.
        Return String.Format("{0} - {1} : {2}", DateTime.ToString, EndDateTime.ToShortTimeString, Duration.ToString)
    End Function
End Class
