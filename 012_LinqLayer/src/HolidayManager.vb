''' <summary>
''' The holidays shown on the calendar (valTblHolidays with fldHolidayShow set); with a category
''' only that category's holidays (category 1 is the federal list).
''' </summary>
Public Class HolidayManager
    Inherits List(Of Holidays)

    Public Sub New()
        Load(Nothing)
    End Sub

    Public Sub New(ByVal category As Integer)
        Load(category)
    End Sub

    Private Sub Load(ByVal category As Integer?)
        Using db As New PelriNorDataContext(Utility.GetSQLConnectionString(120))
            For Each row In From x In db.valTblHolidays Where x.fldHolidayShow = True
                Dim h As New Holidays(row)
                If category Is Nothing OrElse h.HolidayCategory = category Then Add(h)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' A holiday falls on dt when its fixed date is dt, or, for a yearly holiday in dt's month, when
    ''' it has no week and its day is dt's day (April 16), or when it has a week (1-4, 5 = the last)
    ''' and its day is dt's weekday (1 = Sunday), e.g. week 4, day 5 in November is Thanksgiving.
    ''' federalOnly keeps category 1 only.
    ''' </summary>
    Public Function IsHoliday(ByVal dt As Date, Optional ByVal federalOnly As Boolean = False) As Boolean
        For Each h In Me
            If federalOnly AndAlso h.HolidayCategory <> 1 Then Continue For
            If h.HolidayTable.fldHolidayDate.HasValue Then
                If h.HolidayDate.Date = dt.Date Then Return True
                Continue For
            End If
            If h.HolidayMonth <> dt.Month Then Continue For
            If h.HolidayWeek = 0 Then
                If h.HolidayDay = dt.Day Then Return True
            ElseIf h.HolidayDay = dt.DayOfWeek + 1 Then
                Dim week As Integer = (dt.Day - 1) \ 7 + 1
                Dim isLast As Boolean = dt.AddDays(7).Month <> dt.Month
                If h.HolidayWeek = week OrElse (h.HolidayWeek = 5 AndAlso isLast) Then Return True
            End If
        Next
        Return False
    End Function
End Class
