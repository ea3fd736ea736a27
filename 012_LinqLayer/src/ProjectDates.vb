Imports System.Runtime.CompilerServices

Public Class ProjectDates
    Public Enum enumSkipDaysOff
        DoNotSkip
        SkipFoward
        SkipBackward
    End Enum
    Private _ContactID As Integer
    Public ReadOnly Property ContactID As Integer
        Get
            Return _ContactID
        End Get
    End Property

    Private _DescriptionID As Integer
    Public ReadOnly Property DescriptionID As Integer
        Get
            Return _DescriptionID
        End Get
    End Property

    Private _FYE As Date
    Public ReadOnly Property FYE As Date
        Get
            ' Each read rebuilds and stores FYE as the last day of the stored month in Year, so
            ' the stored day and year are ignored. For example, a stored 6/15/2023 with Year 2024
            ' reads as 6/30/2024.
            _FYE = New Date(Year, _FYE.Month, Date.DaysInMonth(Year, _FYE.Month))
            Return _FYE
        End Get
    End Property

    Private _Year As Integer
    Public ReadOnly Property Year As Integer
        Get
            Return _Year
        End Get
    End Property

    Private _DueDate As Date?
    Public ReadOnly Property DueDate As Date
        Get
            Return _DueDate
        End Get
    End Property

    Private _Extension1 As Date?
    Public ReadOnly Property Extension1 As Date?
        Get
            Return _Extension1
        End Get
    End Property

    Private _Extension2 As Date?
    Public ReadOnly Property Extension2 As Date?
        Get
            Return _Extension2
        End Get
    End Property

    ''' <summary>
    ''' Used by Recur, which fills the fields directly.
    ''' </summary>
    Private Sub New()
    End Sub

    Public Sub New(p As Project)
        _ContactID = p.ContactID
        _DescriptionID = p.DescriptionID
        _Year = p.Year

        Dim Manager As New ProjectDescriptionManager(DescriptionID)
        ' Only the month of this value is kept, because FYE rebuilds it on each read.
        If Manager(0).UseFYE Then
            _FYE = Nz(DLookup("fldFYEnding", "tblContacts", "fldContactID = " & ContactID), New Date(Date.Now.Year, 12, 31))
        Else
            _FYE = New Date(Date.Now.Year, 12, 31)
        End If
        Manager.Dispose()
        _DueDate = p.DueDate
        _Extension1 = p.FirstExtentionDueDate
        _Extension2 = p.SecondExtentionDueDate
    End Sub
    Public Sub New(DescriptionID As Integer, Year As Integer, ContactID As Integer, Optional FYEnding As Date? = Nothing, Optional ByVal Recur As Boolean = False)
        Dim Manager As New ProjectDescriptionManager(DescriptionID)
        Dim pd = Manager(0)

        _ContactID = ContactID
        _DescriptionID = DescriptionID
        _Year = Year

        Dim basisDate As Date
        If pd.UseFYE Then
            ' The DOI date is used as the basis date with no day added, unlike
            ' GetProjectBasisDate. _Year follows that date.
            If pd.Description.Contains("706") Then
                _FYE = Nz(DLookup("fldDOI", "tblContacts", "fldContactID= " & ContactID), New Date(Date.Now.Year, 12, 31))
                basisDate = _FYE
                _Year = basisDate.Year
            Else
                If FYEnding.HasValue Then
                    _FYE = FYEnding
                Else
                    _FYE = Nz(DLookup("fldFYEnding", "tblContacts", "fldContactID = " & ContactID), New Date(Date.Now.Year, 12, 31))
                End If
                ' The basis date uses the Year passed in, before the TaxYearFlag rule below may
                ' replace _Year.
                basisDate = GetProjectBasisDate(pd)
                ' Recur=True keeps the Year passed in. Otherwise tax-year projects use the
                ' previous calendar year.
                If pd.TaxYearFlag And Not Recur Then
                    _Year = Date.Now.Year - 1
                End If

            End If

        Else
            _FYE = New Date(Date.Now.Year, 12, 31)
            basisDate = GetProjectBasisDate(pd)
            If pd.TaxYearFlag And Not Recur Then
                _Year = Date.Now.Year - 1
            End If
        End If
        'I want to add this month to some date to get due date
        If pd.FirstDueDateMonths + pd.FirstDueDateDays > 0 Then

            'there can be 1, 2 or 3 due dates with associating due date offsets.
            If pd.DueDateCount = 0 Then '0 = not set, lets set it
                ' The later checks override the earlier ones, so the highest slot with a nonzero
                ' offset sets the count. The count is written onto pd.
                If Nz(pd.FirstDueDateMonths, 0) + Nz(pd.FirstDueDateDays, 0) > 0 Then pd.DueDateCount = 1
                If Nz(pd.SecondDueDateMonths, 0) + Nz(pd.SecondDueDateDays, 0) > 0 Then pd.DueDateCount = 2
                If Nz(pd.ThirdDueDateMonths, 0) + Nz(pd.ThirdDueDateDays, 0) > 0 Then pd.DueDateCount = 3
            End If

            'I also want to assume that this DueDateCount value is always > 0
            If pd.UseOffsets Then
                If pd.DueDateCount >= 1 Then
                    ' The basis date is already the day after the fiscal year end, so the day
                    ' offset is reduced by one. For example, basis 1/1/2024 with 3 months and 15
                    ' days gives 4/1/2024 plus 14 days, which is 4/15/2024.
                    _DueDate = basisDate.AddMonths(pd.FirstDueDateMonths).AddDays(pd.FirstDueDateDays - 1)
                End If
                If pd.SecondDueDateMonths + pd.SecondDueDateDays > 0 AndAlso pd.DueDateCount >= 2 Then
                    _Extension1 = basisDate.AddMonths(pd.SecondDueDateMonths).AddDays(pd.SecondDueDateDays - 1)
                End If
                If pd.ThirdDueDateMonths + pd.ThirdDueDateDays > 0 AndAlso pd.DueDateCount >= 3 Then
                    _Extension2 = basisDate.AddMonths(pd.ThirdDueDateMonths).AddDays(pd.ThirdDueDateDays - 1)
                End If
            Else
                ' Fixed-date mode uses Months as the month number and Days as the day of the
                ' month. New Date throws when the day does not exist in that month.
                If pd.FirstDueDateMonths > 0 AndAlso pd.DueDateCount >= 1 AndAlso pd.FirstDueDateDays > 0 Then
                    _DueDate = New Date(basisDate.Year, pd.FirstDueDateMonths, pd.FirstDueDateDays.Value)
                End If
                If pd.SecondDueDateMonths > 0 AndAlso pd.DueDateCount >= 2 AndAlso pd.SecondDueDateDays > 0 Then
                    _Extension1 = New Date(basisDate.Year, pd.SecondDueDateMonths, pd.SecondDueDateDays.Value)
                End If
                If pd.ThirdDueDateMonths > 0 AndAlso pd.DueDateCount >= 3 AndAlso pd.ThirdDueDateDays > 0 Then
                    _Extension2 = New Date(basisDate.Year, pd.ThirdDueDateMonths, pd.ThirdDueDateDays.Value)
                End If

                ' Moves every date a year ahead when the period ending on the due date began in
                ' the prior year.
                If pd.ReoccurValue <> 1 AndAlso _DueDate.HasValue AndAlso pd.TaxYearFlag AndAlso ProjectStartsYearBefore(DueDate, pd) Then
                    'If this is an annual project and the project has a Due date for the first year
                    'Change All the date to the year after the current date. No Day Back.
                    _DueDate = DueDate.AddYears(1)
                    If Extension1.HasValue Then _Extension1 = Extension1.Value.AddYears(1)
                    If Extension2.HasValue Then _Extension2 = Extension2.Value.AddYears(1)
                End If
            End If
        Else
            ' With no first offset, the due date is today.
            _DueDate = Date.Now.Date
        End If
        '----------------------------------------------------------------
        'If the dates are weekend or holiday adjusted due date.
        _DueDate = DueDate.SkipDaysOff(pd.SkipDaysOff, True)
        If Extension1.HasValue Then _Extension1 = Extension1.SkipDaysOff(pd.SkipDaysOff, True)
        If Extension2.HasValue Then _Extension2 = Extension2.SkipDaysOff(pd.SkipDaysOff, True)

        Manager.Dispose()
    End Sub
    ''' <summary>
    ''' Finds the start of the period that ends on the due date, which is the day after the previous
    ''' occurrence. Returns True when that start falls in the prior year. For example, monthly
    ''' 1/15/2024 starts 12/16/2023. Codes 1 and unknown codes return False.
    ''' </summary>
    Public Function ProjectStartsYearBefore(DueDate As Date, pd As ProjectDescription) As Boolean
        Dim compareYear = DueDate.Year
        Select Case pd.ReoccurValue
            Case 1 'Never
                Return False
            Case 2 'Daily
                compareYear = DueDate.AddDays(-1).Year
            Case 3 'Weekly
                compareYear = DueDate.AddDays(-7).AddDays(+1).Year
            Case 4 'Semi-Annually
                compareYear = DueDate.AddMonths(-6).AddDays(+1).Year
            Case 5 'Monthly
                compareYear = DueDate.AddMonths(-1).AddDays(+1).Year
            Case 6 'Annually
                ' Annual periods start the day after the same weekday slot one year earlier.
                compareYear = GetSameDayOfWeekSameWeekSameMonthOfYear(DueDate.Year - 1, DueDate).AddDays(1).Year
            Case 7 'Quarterly
                compareYear = DueDate.AddMonths(-3).AddDays(+1).Year
            Case 8 'Biweekly
                compareYear = DueDate.AddDays(-14).AddDays(+1).Year
        End Select
        Return compareYear <> DueDate.Year
    End Function

    Function Recur() As ProjectDates
        'I want to aadd this data to some past date to get a recurring date!!!!Maybe
        Dim ret As ProjectDates
        Dim Manager As New ProjectDescriptionManager(DescriptionID)
        Dim pd = Manager(0)
        ret = New ProjectDates
        With ret
            ._ContactID = ContactID
            ._DescriptionID = DescriptionID
            ' The FYE getter first rebuilds the value as the month end in Year.
            ._FYE = FYE
            ._Year = Year

            Select Case pd.ReoccurValue
                Case 2 'Daily
                    ._DueDate = DueDate.AddDays(1)
                    If Extension1.HasValue Then ._Extension1 = Extension1.Value.AddDays(1)
                    If Extension2.HasValue Then ._Extension2 = Extension2.Value.AddDays(1)
                Case 3 'Weekly
                    ._DueDate = DueDate.AddDays(7)
                    If Extension1.HasValue Then ._Extension1 = Extension1.Value.AddDays(7)
                    If Extension2.HasValue Then ._Extension2 = Extension2.Value.AddDays(7)
                Case 4 'Semi-Annually
                    ret = CalculateDates(ret, 6, pd)
                Case 5 'Monthly
                    ret = CalculateDates(ret, 1, pd)
                Case 6 'Annually
                    ._DueDate = GetSameDayOfWeekSameWeekSameMonthOfYear(DueDate.Year + 1, DueDate)
                    If Extension1.HasValue Then ._Extension1 = GetSameDayOfWeekSameWeekSameMonthOfYear(Extension1.Value.Year + 1, Extension1.Value)
                    If Extension2.HasValue Then ._Extension2 = GetSameDayOfWeekSameWeekSameMonthOfYear(Extension2.Value.Year + 1, Extension2.Value)
                Case 7 'Quarterly
                    ret = CalculateDates(ret, 3, pd)
                Case 8 'Biweekly
                    ._DueDate = DueDate.AddDays(14)
                    If Extension1.HasValue Then ._Extension1 = Extension1.Value.AddDays(14)
                    If Extension2.HasValue Then ._Extension2 = Extension2.Value.AddDays(14)
                ' This covers code 1 and any code not listed above.
                Case Else
                    'This is the recuring years.
                    If pd.FirstDueDateDays + pd.FirstDueDateMonths > 0 AndAlso pd.AlwaysUseThisDate Then
                        'If this due date is always this date, subsequent dates should recalc from the original date
                        Return New ProjectDates(DescriptionID, Year + 1, ContactID, , True)
                    Else
                        ret = CalculateDates(ret, 12, pd)
                        ._Year = Me.Year + 1
                    End If
            End Select

            'When the next due date would be in this year
            If pd.ReoccurValue <> 1 AndAlso ProjectStartsYearBefore(.DueDate, pd) Then
                ._Year = .DueDate.Year - 1
            ElseIf pd.ReoccurValue <> 1 Then
                ._Year = .DueDate.Year
            End If

            ._DueDate = .DueDate.SkipDaysOff(pd.SkipDaysOff, True)
            If .Extension1.HasValue Then ._Extension1 = .Extension1.SkipDaysOff(pd.SkipDaysOff, True)
            If .Extension2.HasValue Then ._Extension2 = .Extension2.SkipDaysOff(pd.SkipDaysOff, True)
        End With
        Manager.Dispose()
        Return ret
    End Function

    ''' <summary>
    ''' Month-end dates stay at month end, so 4/30 plus 1 month gives 5/31, not the 5/30 that
    ''' AddMonths gives. This reads Me's dates and writes them into ret.
    ''' </summary>
    Private Function CalculateDates(ret As ProjectDates, months As Integer, pd As ProjectDescription) As ProjectDates
        If IsLastDayOfMonth(DueDate) Then
            ret._DueDate = GetLastDayOfNextPeriod(DueDate, months)
        ElseIf DateSkippedWeekendOrHoliday(DueDate, pd) Then
            ret._DueDate = GetDueDateFromSkippedDate(DueDate, months, pd)
        Else
            ret._DueDate = DueDate.AddMonths(months)
        End If
        If Extension1.HasValue Then
            If IsLastDayOfMonth(Extension1) Then
                ret._Extension1 = GetLastDayOfNextPeriod(Extension1, months)
            ElseIf DateSkippedWeekendOrHoliday(Extension1, pd) Then
                ret._Extension1 = GetDueDateFromSkippedDate(Extension1, months, pd)
            Else
                ret._Extension1 = Extension1.Value.AddMonths(months)
            End If
        End If
        If Extension2.HasValue Then
            If IsLastDayOfMonth(Extension2) Then
                ret._Extension2 = GetLastDayOfNextPeriod(Extension2, months)
            ElseIf DateSkippedWeekendOrHoliday(Extension2, pd) Then
                ret._Extension2 = GetDueDateFromSkippedDate(Extension2, months, pd)
            Else
                ret._Extension2 = Extension2.Value.AddMonths(months)
            End If
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Returns the date in year y that falls on the same day of the week, in the same week of the same month, as the given date.
    ''' </summary>
    ''' <param name="y"></param>
    ''' <param name="d"></param>
    ''' <returns></returns>
    ''' <remarks>While this code can calculate leap year dates correctly, other portions of this class are not prepared for leap years.
    ''' Their is a possibility that a leap year could result in an incorrect fiscal year due date.</remarks>
    Private Shared Function GetSameDayOfWeekSameWeekSameMonthOfYear(y As Integer, d As Date) As Date
        'Same day of week and same week in month
        Dim ret As New Date(y, d.Month, If(Date.DaysInMonth(d.Year + 1, d.Month) < d.Day, Date.DaysInMonth(d.Year + 1, d.Month), d.Day))
        ' Moves to the same weekday, which may cross into a neighbouring month. For example, d =
        ' Mon 1/15/2024 with y 2025 gives Wed 1/15/2025 minus 2, which is Mon 1/13/2025.
        ret = ret.AddDays(d.DayOfWeek - ret.DayOfWeek)
        If ret.Month > d.Month Then ret = ret.AddDays(-7) 'Example when it happens twice in Feb, but was not the same week in Jan
        If ret.Month < d.Month Then ret = ret.AddDays(7) 'Example when it happens twice in Feb, but was not the same week in Jan
        Return ret
    End Function

    Private Function GetProjectBasisDate(pd As ProjectDescription) As Date
        Dim basis_date As New Date(Year, FYE.Month, FYE.Day)

        Dim format As String = String.Format("{0}/{1}", FYE.Month, FYE.Day)

        ' String.Format gives no leading zeros, so "12/31" matches only December 31.
        If pd.TaxYearFlag And format <> "12/31" Then
            basis_date = basis_date.AddYears(+1) '6/30
        ElseIf Not pd.TaxYearFlag And Not pd.UseOffsets And format = "12/31" Then
            basis_date = basis_date.AddYears(-1) '12/31
        End If

        ' In a leap year a February 28 basis gets an extra day, so the result below lands on 3/1
        ' and not on 2/29.
        If Date.IsLeapYear(basis_date.Year) AndAlso basis_date.Month = 2 AndAlso basis_date.Day = 28 Then
            basis_date = basis_date.AddDays(1)
        End If

        basis_date = basis_date.AddDays(1)
        Return basis_date
    End Function

    Private Function IsLastDayOfMonth(dt As Date) As Boolean
        Return dt.Day = Date.DaysInMonth(dt.Year, dt.Month)
    End Function

    ''' <summary>
    ''' Tells whether dt is the result of moving a month-end date off weekends and holidays.
    ''' Forward: every day from the 1st up to dt-1 is a day off, for example Mon 6/2/2025 after Sat
    ''' 5/31 and Sun 6/1. Backward: every day after dt before month end is a day off, for example
    ''' Fri 8/29/2025.
    ''' </summary>
    Private Function DateSkippedWeekendOrHoliday(dt As Date, pd As ProjectDescription) As Boolean
        If pd.SkipDaysOff = enumSkipDaysOff.DoNotSkip Then
            Return False
        ElseIf pd.SkipDaysOff = enumSkipDaysOff.SkipFoward Then 'Skipping +
            Dim dtLastDayOfLastMonth = GetLastDayOfNextPeriod(dt, -1)
            dt = dt.AddDays(-1)
            While dt > dtLastDayOfLastMonth
                If Not dt.IsWeekend AndAlso Not dt.IsHoliday(True) Then
                    Exit While
                End If
                dt = dt.AddDays(-1)
            End While
            Return dt = dtLastDayOfLastMonth
        Else
            Dim dtLastDayOfThisMonth = GetLastDayOfNextPeriod(dt, 0)
            dt = dt.AddDays(+1)
            While dt < dtLastDayOfThisMonth
                If Not dt.IsWeekend AndAlso Not dt.IsHoliday(True) Then
                    Exit While
                End If
                dt = dt.AddDays(+1)
            End While
            Return dt = dtLastDayOfThisMonth
        End If
    End Function

    ''' <summary>
    ''' months=0 gives this month's last day and months=-1 gives the previous month's last day.
    ''' </summary>
    Private Function GetLastDayOfNextPeriod(dt As Date, months As Integer) As Date
        Return New Date(dt.AddMonths(months).Year, dt.AddMonths(months).Month, Date.DaysInMonth(dt.AddMonths(months).Year, dt.AddMonths(months).Month))
    End Function

    Private Function GetLastDayOfThisMonth(dt As Date) As Object
        Return New Date(dt.Year, dt.Month, Date.DaysInMonth(dt.Year, dt.Month))
    End Function

    ''' <summary>
    ''' Forward: dt sits in the month after the real month end, so this returns the last day of
    ''' month dt+months-1. For example, 6/2/2025 plus 1 month gives 6/30/2025. Backward: dt is still
    ''' in its own month, so this returns the last day of month dt+months.
    ''' </summary>
    Private Function GetDueDateFromSkippedDate(dt As Date, months As Integer, pd As ProjectDescription) As Object
        If pd.SkipDaysOff = enumSkipDaysOff.SkipFoward Then 'Skipping +
            Dim LastDayInPeriod = New Date(GetLastDayOfNextPeriod(dt, months).Year, GetLastDayOfNextPeriod(dt, months).Month, Date.DaysInMonth(GetLastDayOfNextPeriod(dt, months).Year, GetLastDayOfNextPeriod(dt, months).Month))
            Return GetLastDayOfThisMonth(LastDayInPeriod.AddMonths(-1))
        Else
            Return GetLastDayOfNextPeriod(dt, months)
        End If
    End Function
End Class
