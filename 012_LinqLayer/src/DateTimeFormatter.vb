' Turns typed date text into a Date, including compact digit-only entries such as "4410" or
' "04042010", and reads the field order from the current culture's short date pattern.
' ValidateDate and ParseDate are the entry points: each tries the framework parser on separated
' input first, then sends digit-only text to a TryParseDateLenN routine chosen by its length. Each
' of those routines asks GetDatePart where day, month and year sit in the culture pattern and cuts
' the digits into fixed-width fields in that order. Two-digit years become 1926–1999 or 2000–2025,
' and a length outside 4 to 8 ends in an exception.
Option Explicit On
Option Strict On

''' <summary>
''' Holds only Shared members, so callers use it without making an instance; the culture is read
''' again on every call rather than cached.
''' </summary>
Public Class DateTimeFormatter


    ''' <summary>
    ''' validDate is both input and output: on entry it holds the date the text was shown from, and
    ''' on a successful parse it holds the result. When parsing fails it throws a message listing
    ''' accepted forms, unless suppressMessage is True, in which case it returns False.
    ''' </summary>
    Public Shared Function ValidateDate(ByVal strDate As String, ByRef validDate As Date, _
                                        Optional ByVal suppressMessage As Boolean = False) As Boolean

        'Evaluates to true if the parameter passed has not been edited
        If strDate = validDate.ToShortDateString Then
            Return True
        End If

        'Stores var temporarily without \ or / characters for date validation
        Dim varAssign As String
        Dim success As Boolean = False

        'Replace \ or / values to remove them
        varAssign = strDate.Replace("\", "").Replace("/", "")

        'Parse the date
        If Date.TryParse(strDate, validDate) Then
            Return True
        End If

        'If the string holds a single separator then it may depict a month and day without year
        If strDate.Count(Function(x) (x = "\"c) Or (x = "/"c) Or (x = "-"c)) = 1 Then
            Try
                varAssign = strDate.Replace("\", "/").Replace("-", "/")

                ' Hyphen and backslash are first turned into slashes because TryParseDayMonth
                ' splits on "/" only.
                validDate = TryParseDayMonth(varAssign)
            Catch ex As Exception
                GoTo suppress
            End Try
        Else

            'Parse the date based on the length of the string
            Select Case varAssign.Length
                Case 4
                    Try
                        validDate = TryParseDateLen4(varAssign)
                        success = True
                    Catch ex As Exception
                        GoTo suppress
                    End Try
                Case 6
                    Try
                        validDate = TryParseDateLen6(varAssign)
                        success = True
                    Catch ex As Exception
                        GoTo suppress
                    End Try
                Case 7
                    Try
                        validDate = TryParseDateLen7(varAssign)
                        success = True
                    Catch ex As Exception
                        GoTo suppress
                    End Try
                Case 8
                    Try
                        validDate = TryParseDateLen8(varAssign)
                        success = True
                    Catch ex As Exception
                        GoTo suppress
                    End Try
                Case Else
                    ' Any length outside 4, 6, 7 and 8 (including empty text) reaches the error
                    ' path without trying a parser.
                    GoTo suppress
            End Select

        End If

        'Return success value
        Return success
    ' Reached only by GoTo; when suppressMessage is True the function ends here and returns False,
    ' the default Boolean.
    suppress:
        ' suppress the exception message if used in other applications (deaddate checker)
        If suppressMessage = False Then

            Dim year As String = CStr(Date.Now.Year)
            Throw New Exception("'" & strDate & "' - is not a valid date entry" & vbCrLf & vbCrLf & _
                                    "Examples (all values = 4/4/2010): " & vbCrLf & _
                                    "    4410" & vbCrLf & _
                                    "    442010" & vbCrLf & _
                                    "    040410" & vbCrLf & _
                                    "    04042010" & vbCrLf & _
                                    "    4/4/10" & vbCrLf & _
                                    "    4/4/2010" & vbCrLf & _
                                    "    04/04/10" & vbCrLf & _
                                    "    04/04/2010")
        End If

    End Function
    ''' <summary>
    ''' Returns True only when ThrewException reports that ParseDate ran without raising, so any
    ''' failure ParseDate reports is turned into False.
    ''' </summary>
    Public Shared Function IsValidDate(ByVal strDate As String) As Boolean

        Return Not ThrewException(Sub() DateTimeFormatter.ParseDate(strDate))

    End Function
    ''' <summary>
    ''' Reports bad compact input with FormatException. An entry containing \, / or - goes straight
    ''' to TryParse, and when that fails it throws FormatException as well.
    ''' </summary>
    Public Shared Function ParseDate(ByVal strDate As String) As Date

        ' Backslash and hyphen become slashes so "4-4-2010" and "4\4\2010" both reach TryParse as
        ' "4/4/2010".
        Dim varAssign As String = strDate.Replace("\", "/").Replace("-", "/")
        Dim parsedDate As Date

        'Check to see if the original incoming parameter had a / to determine the format
        If varAssign.Contains("/") Then
            If Not Date.TryParse(varAssign, parsedDate) Then
                Throw New FormatException("Invalid Date Format : " & strDate)
            End If
            Return parsedDate
        Else
            'If there is no / in the string, remove the / and look at the length 
            varAssign = varAssign.Replace("/", "")

            'Parse the date based on the length of the string
            Select Case varAssign.Length
                Case 4
                    Try
                        parsedDate = TryParseDateLen4(strDate)
                    Catch ex As Exception
                        Throw New FormatException("Invalid Date Format : " & strDate)
                    End Try
                Case 6
                    Try
                        parsedDate = TryParseDateLen6(strDate)
                    Catch ex As Exception
                        Throw New FormatException("Invalid Date Format : " & strDate)
                    End Try
                Case 7
                    Try
                        parsedDate = TryParseDateLen7(strDate)
                    Catch ex As Exception
                        Throw New FormatException("Invalid Date Format : " & strDate)
                    End Try
                Case 8
                    Try
                        parsedDate = TryParseDateLen8(strDate)
                    Catch ex As Exception
                        Throw New FormatException("Invalid Date Format : " & strDate)
                    End Try
                Case Else
                    Throw New FormatException("Invalid Date Format : " & strDate)
            End Select
        End If

        Return parsedDate

    End Function
    ''' <summary>
    ''' Returns where the requested part first appears in the current culture's short date pattern
    ''' by comparing the first index of "d", "M" and "y". For "M/d/yyyy" the indices are 0, 2 and 4,
    ''' giving Month Beginning, Day Middle and Year End; for "dd.MM.yyyy" Day is Beginning and Month
    ''' Middle.
    ''' </summary>
    Public Shared Function GetDatePart(ByVal dp As enDatePart) As enDatePartLocation

        Dim datePartLocation As enDatePartLocation

        Dim ci As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture

        'get the current date time format string for the short date pattern
        Dim datePattern = ci.DateTimeFormat.ShortDatePattern

        'find the index of the various parts of the short date pattern time string
        Dim dayPartIndex = datePattern.IndexOf("d")
        Dim monthPartIndex = datePattern.IndexOf("M")
        Dim yearPartIndex = datePattern.IndexOf("y")

        ' A part that is neither first nor last falls into Else and is reported as Middle, which
        ' is also the result when two indices tie.
        Select Case dp
            Case enDatePart.Month

                If (monthPartIndex < dayPartIndex) And (monthPartIndex < yearPartIndex) Then
                    datePartLocation = enDatePartLocation.Beginning
                ElseIf (monthPartIndex > dayPartIndex) And (monthPartIndex > yearPartIndex) Then
                    datePartLocation = enDatePartLocation.End
                Else
                    datePartLocation = enDatePartLocation.Middle
                End If

            Case enDatePart.Day

                If (dayPartIndex < monthPartIndex) And (dayPartIndex < yearPartIndex) Then
                    datePartLocation = enDatePartLocation.Beginning
                ElseIf (dayPartIndex > monthPartIndex) And (dayPartIndex > yearPartIndex) Then
                    datePartLocation = enDatePartLocation.End
                Else
                    datePartLocation = enDatePartLocation.Middle
                End If

            Case Else

                If (yearPartIndex < dayPartIndex) And (yearPartIndex < monthPartIndex) Then
                    datePartLocation = enDatePartLocation.Beginning
                ElseIf (yearPartIndex > dayPartIndex) And (yearPartIndex > monthPartIndex) Then
                    datePartLocation = enDatePartLocation.End
                Else
                    datePartLocation = enDatePartLocation.Middle
                End If

        End Select

        Return datePartLocation

    End Function
    ''' <summary>
    ''' Reads "month/day" or "day/month" text split on "/" and always builds a date in year 2001.
    ''' Under "M/d/yyyy", "4/15" gives month 4 and day 15, so 15 April 2001; "15/4" gives month 15
    ''' and New DateTime throws.
    ''' </summary>
    Private Shared Function TryParseDayMonth(ByVal strInput As String) As Date

        Dim dayLoc As enDatePartLocation = GetDatePart(enDatePart.Day)
        Dim monthLoc As enDatePartLocation = GetDatePart(enDatePart.Month)

        Dim month As Integer
        Dim day As Integer

        ' Compares enum values, so the order Beginning < Middle < End decides which side of the
        ' slash is the month.
        If dayLoc > monthLoc Then
            month = Integer.Parse(strInput.Split("/"c).First())
            day = Integer.Parse(strInput.Split("/"c).Last())
        Else
            month = Integer.Parse(strInput.Split("/"c).Last())
            day = Integer.Parse(strInput.Split("/"c).First())
        End If

        Return New DateTime(2001, month, day)

    End Function
    ''' <summary>
    ''' Each TryParseDateLenN first checks the actual length and hands the string to the routine for
    ''' that length, so a caller may pass any length from 4 to 8; anything else throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Private Shared Function TryParseDateLen4(ByVal strInput As String) As Date

        Select Case strInput.Length

            Case Is > 8, Is < 4
                Throw New IndexOutOfRangeException("Invalid string length. Only valid lengths are 4, 5, 6, 7, 8")
            Case 8
                Return TryParseDateLen8(strInput)
            Case 7
                Return TryParseDateLen7(strInput)
            Case 6
                Return TryParseDateLen6(strInput)
            Case 5
                Return TryParseDateLen5(strInput)

            Case 4

                Dim dayLoc As enDatePartLocation = GetDatePart(enDatePart.Day)
                Dim monthLoc As enDatePartLocation = GetDatePart(enDatePart.Month)
                Dim yearLoc As enDatePartLocation = GetDatePart(enDatePart.Year)

                ' These defaults assume month, day, two-digit year and are overwritten by every
                ' branch below, but Integer.Parse still throws FormatException here when the first
                ' four characters are not digits.
                Dim month As Integer = Integer.Parse(strInput.Substring(0, 1))
                Dim day As Integer = Integer.Parse(strInput.Substring(1, 1))
                Dim year As Integer = Integer.Parse(strInput.Substring(2, 2))

                ' Four digits are read as one-digit day, one-digit month and two-digit year in
                ' culture order. Under "M/d/yyyy", "4410" gives month 4, day 4, year 10.
                If dayLoc = enDatePartLocation.Beginning Then
                    day = CInt(strInput.Substring(0, 1))
                    If monthLoc = enDatePartLocation.Middle Then
                        month = CInt(strInput.Substring(1, 1))
                        year = CInt(strInput.Substring(2, 2))
                    Else
                        year = CInt(strInput.Substring(1, 2))
                        month = CInt(strInput.Substring(3, 1))
                    End If
                ElseIf monthLoc = enDatePartLocation.Beginning Then
                    month = CInt(strInput.Substring(0, 1))
                    If dayLoc = enDatePartLocation.Middle Then
                        day = CInt(strInput.Substring(1, 1))
                        year = CInt(strInput.Substring(2, 2))
                    Else
                        year = CInt(strInput.Substring(1, 2))
                        day = CInt(strInput.Substring(3, 1))
                    End If
                Else
                    year = CInt(strInput.Substring(0, 2))
                    If dayLoc = enDatePartLocation.Middle Then
                        day = CInt(strInput.Substring(2, 1))
                        month = CInt(strInput.Substring(3, 1))
                    Else
                        month = CInt(strInput.Substring(2, 1))
                        day = CInt(strInput.Substring(3, 1))
                    End If
                End If

                ' Two-digit years use a fixed window: 26–99 become 1926–1999 and 00–25 become
                ' 2000–2025, so "4410" is 4 April 2010 and "4499" is 4 April 1999.
                If year > 25 Then
                    year = year + 1900
                Else
                    year = year + 2000
                End If

                Return New Date(year, month, day)

        End Select

    End Function
    ''' <summary>
    ''' Five digits are ambiguous, so two layouts are tried: first a two-digit leading field with a
    ''' one-digit next field, then a one-digit leading field with a two-digit next field. Both use a
    ''' two-digit year.
    ''' </summary>
    Private Shared Function TryParseDateLen5(ByVal strInput As String) As Date

        Select Case strInput.Length
            Case Is > 8, Is < 4
                Throw New IndexOutOfRangeException("Invalid string length. Only valid lengths are 4, 5, 6, 7, 8")
            Case 8
                Return TryParseDateLen8(strInput)
            Case 7
                Return TryParseDateLen7(strInput)
            Case 6
                Return TryParseDateLen6(strInput)
            Case 4
                Return TryParseDateLen4(strInput)
            Case 5

                Dim day As Integer = 0
                Dim month As Integer = 0
                Dim year As Integer = 0

                Dim dayLoc As enDatePartLocation = GetDatePart(enDatePart.Day)
                Dim monthLoc As enDatePartLocation = GetDatePart(enDatePart.Month)
                Dim yearLoc As enDatePartLocation = GetDatePart(enDatePart.Year)

                Dim invData As Boolean = False

                ' First attempt: under "M/d/yyyy", "12510" gives month 12, day 5, year 10, so 5
                ' December 2010.
                Try

                    If dayLoc = enDatePartLocation.Beginning Then
                        day = CInt(strInput.Substring(0, 2))
                        If monthLoc = enDatePartLocation.Middle Then
                            month = CInt(strInput.Substring(2, 1))
                            year = CInt(strInput.Substring(3, 2))
                        Else
                            year = CInt(strInput.Substring(2, 2))
                            month = CInt(strInput.Substring(4, 1))
                        End If
                    ElseIf monthLoc = enDatePartLocation.Beginning Then
                        month = CInt(strInput.Substring(0, 2))
                        If dayLoc = enDatePartLocation.Middle Then
                            day = CInt(strInput.Substring(2, 1))
                            year = CInt(strInput.Substring(3, 2))
                        Else
                            year = CInt(strInput.Substring(2, 2))
                            day = CInt(strInput.Substring(4, 1))
                        End If
                    Else
                        year = CInt(strInput.Substring(0, 2))
                        If dayLoc = enDatePartLocation.Middle Then
                            day = CInt(strInput.Substring(2, 2))
                            month = CInt(strInput.Substring(4, 1))
                        Else
                            month = CInt(strInput.Substring(2, 2))
                            day = CInt(strInput.Substring(4, 1))
                        End If
                    End If

                    ' Month over 12 or day over 31 means the leading field was too wide; the range
                    ' check on the new Date itself is left to the constructor.
                    If month > 12 Or day > 31 Then
                        invData = True
                    Else
                        If year > 25 Then
                            year = year + 1900
                        Else
                            year = year + 2000
                        End If

                        Return New Date(year, month, day)
                    End If

                Catch ex As Exception
                    invData = True
                End Try

                ' Second attempt: under "M/d/yyyy", "41510" first gives month 41, which is
                ' rejected, then month 4, day 15, year 10, so 15 April 2010. A failure here is not
                ' caught and leaves the function.
                If invData Then

                    If dayLoc = enDatePartLocation.Beginning Then
                        day = CInt(strInput.Substring(0, 1))
                        If monthLoc = enDatePartLocation.Middle Then
                            month = CInt(strInput.Substring(1, 2))
                            year = CInt(strInput.Substring(3, 2))
                        Else
                            year = CInt(strInput.Substring(1, 2))
                            month = CInt(strInput.Substring(3, 2))
                        End If
                    ElseIf monthLoc = enDatePartLocation.Beginning Then
                        month = CInt(strInput.Substring(0, 1))
                        If dayLoc = enDatePartLocation.Middle Then
                            day = CInt(strInput.Substring(1, 2))
                            year = CInt(strInput.Substring(3, 2))
                        Else
                            year = CInt(strInput.Substring(1, 2))
                            day = CInt(strInput.Substring(3, 2))
                        End If
                    Else
                        year = CInt(strInput.Substring(0, 2))
                        If dayLoc = enDatePartLocation.Middle Then
                            day = CInt(strInput.Substring(2, 1))
                            month = CInt(strInput.Substring(3, 2))
                        Else
                            month = CInt(strInput.Substring(2, 1))
                            day = CInt(strInput.Substring(3, 2))
                        End If
                    End If

                    ' The same 1926–2025 window as the four-digit case applies to the fallback
                    ' layout.
                    If year > 25 Then
                        year = year + 1900
                    Else
                        year = year + 2000
                    End If

                    Return New Date(year, month, day)
                End If

        End Select

    End Function
    ''' <summary>
    ''' Six digits are read first as three two-digit fields with a two-digit year, then, if that is
    ''' rejected, as one-digit day and month with a four-digit year.
    ''' </summary>
    Private Shared Function TryParseDateLen6(ByVal strInput As String) As Date

        Select Case strInput.Length
            Case Is > 8, Is < 4
                Throw New IndexOutOfRangeException("Invalid string length. Only valid lengths are 4, 5, 6, 7, 8")
            Case 8
                Return TryParseDateLen8(strInput)
            Case 7
                Return TryParseDateLen7(strInput)
            Case 5
                Return TryParseDateLen5(strInput)
            Case 4
                Return TryParseDateLen4(strInput)
            Case 6

                Dim day As Integer = 0
                Dim month As Integer = 0
                Dim year As Integer = 0

                Dim dayLoc As enDatePartLocation = GetDatePart(enDatePart.Day)
                Dim monthLoc As enDatePartLocation = GetDatePart(enDatePart.Month)
                Dim yearLoc As enDatePartLocation = GetDatePart(enDatePart.Year)

                Dim invData As Boolean = False

                ' Under "M/d/yyyy", "040410" gives month 4, day 4, year 10, so 4 April 2010.
                Try

                    If dayLoc = enDatePartLocation.Beginning Then
                        day = CInt(strInput.Substring(0, 2))
                        If monthLoc = enDatePartLocation.Middle Then
                            month = CInt(strInput.Substring(2, 2))
                            year = CInt(strInput.Substring(4, 2))
                        Else
                            year = CInt(strInput.Substring(2, 2))
                            month = CInt(strInput.Substring(4, 2))
                        End If
                    ElseIf monthLoc = enDatePartLocation.Beginning Then
                        month = CInt(strInput.Substring(0, 2))
                        If dayLoc = enDatePartLocation.Middle Then
                            day = CInt(strInput.Substring(2, 2))
                            year = CInt(strInput.Substring(4, 2))
                        Else
                            year = CInt(strInput.Substring(2, 2))
                            day = CInt(strInput.Substring(4, 2))
                        End If
                    Else
                        year = CInt(strInput.Substring(0, 2))
                        If dayLoc = enDatePartLocation.Middle Then
                            day = CInt(strInput.Substring(2, 2))
                            month = CInt(strInput.Substring(4, 2))
                        Else
                            month = CInt(strInput.Substring(2, 2))
                            day = CInt(strInput.Substring(4, 2))
                        End If
                    End If

                    ' Under "M/d/yyyy", "442010" gives month 44 here, so the four-digit-year
                    ' layout below is tried instead.
                    If month > 12 Or day > 31 Then
                        invData = True
                    Else
                        If year > 25 Then
                            year = year + 1900
                        Else
                            year = year + 2000
                        End If

                        Return New Date(year, month, day)
                    End If

                Catch ex As Exception When Not TypeOf ex Is ArgumentOutOfRangeException
                    invData = True
                End Try

                ' The fallback takes the year as four digits with no century window. "442010"
                ' becomes month 4, day 4, year 2010.
                If invData Then

                    If dayLoc = enDatePartLocation.Beginning Then
                        day = CInt(strInput.Substring(0, 1))
                        If monthLoc = enDatePartLocation.Middle Then
                            month = CInt(strInput.Substring(1, 1))
                            year = CInt(strInput.Substring(2, 4))
                        Else
                            year = CInt(strInput.Substring(1, 4))
                            month = CInt(strInput.Substring(5, 1))
                        End If
                    ElseIf monthLoc = enDatePartLocation.Beginning Then
                        month = CInt(strInput.Substring(0, 1))
                        If dayLoc = enDatePartLocation.Middle Then
                            day = CInt(strInput.Substring(1, 1))
                            year = CInt(strInput.Substring(2, 4))
                        Else
                            year = CInt(strInput.Substring(1, 4))
                            day = CInt(strInput.Substring(5, 1))
                        End If
                    Else
                        year = CInt(strInput.Substring(0, 4))
                        If dayLoc = enDatePartLocation.Middle Then
                            day = CInt(strInput.Substring(4, 1))
                            month = CInt(strInput.Substring(5, 1))
                        Else
                            month = CInt(strInput.Substring(4, 1))
                            day = CInt(strInput.Substring(5, 1))
                        End If
                    End If

                    ' Any bad field in the fallback, non-digit or out of range, throws out of the
                    ' function.
                    Return New Date(year, month, day)
                End If

        End Select

    End Function
    ''' <summary>
    ''' Seven digits always carry a four-digit year, so no century window applies. The leading field
    ''' is tried as two digits first, then as one digit.
    ''' </summary>
    Private Shared Function TryParseDateLen7(ByVal strInput As String) As Date

        Select Case strInput.Length
            Case Is > 8, Is < 4
                Throw New IndexOutOfRangeException("Invalid string length. Only valid lengths are 4, 5, 6, 7, 8")
            Case 8
                Return TryParseDateLen8(strInput)
            Case 6
                Return TryParseDateLen6(strInput)
            Case 5
                Return TryParseDateLen5(strInput)
            Case 4
                Return TryParseDateLen4(strInput)
            Case 7

                Dim day As Integer = 0
                Dim month As Integer = 0
                Dim year As Integer = 0

                Dim dayLoc As enDatePartLocation = GetDatePart(enDatePart.Day)
                Dim monthLoc As enDatePartLocation = GetDatePart(enDatePart.Month)
                Dim yearLoc As enDatePartLocation = GetDatePart(enDatePart.Year)

                Dim invData As Boolean = False

                ' Under "M/d/yyyy", "1242010" gives month 12, day 4, year 2010. When the year
                ' comes first, the two-digit field follows it, so a year-first culture reads
                ' "2010124" as month 12, day 4.
                Try

                    If dayLoc = enDatePartLocation.Beginning Then

                        day = CInt(strInput.Substring(0, 2))
                        If monthLoc = enDatePartLocation.Middle Then
                            month = CInt(strInput.Substring(2, 1))
                            year = CInt(strInput.Substring(3, 4))
                        Else
                            year = CInt(strInput.Substring(2, 4))
                            month = CInt(strInput.Substring(6, 1))
                        End If

                    ElseIf monthLoc = enDatePartLocation.Beginning Then
                        month = CInt(strInput.Substring(0, 2))

                        If dayLoc = enDatePartLocation.Middle Then
                            day = CInt(strInput.Substring(2, 1))
                            year = CInt(strInput.Substring(3, 4))
                        Else
                            year = CInt(strInput.Substring(2, 4))
                            day = CInt(strInput.Substring(6, 1))
                        End If

                    Else
                        year = CInt(strInput.Substring(0, 4))

                        If dayLoc = enDatePartLocation.Middle Then
                            day = CInt(strInput.Substring(4, 2))
                            month = CInt(strInput.Substring(6, 1))
                        Else
                            month = CInt(strInput.Substring(4, 2))
                            day = CInt(strInput.Substring(6, 1))
                        End If

                    End If

                    ' This catches every exception, including from New Date, so a date like 30
                    ' February in the first layout also moves on to the second layout.
                    If month > 12 Or day > 31 Then
                        invData = True
                    Else
                        Return New Date(year, month, day)
                    End If

                Catch ex As Exception
                    invData = True
                End Try

                ' Under "M/d/yyyy", "4152010" is rejected first as month 41 and read here as month
                ' 4, day 15, year 2010; "2302010" gives month 2, day 30 here, and New Date throws
                ' out of the function.
                If invData Then

                    If dayLoc = enDatePartLocation.Beginning Then
                        day = CInt(strInput.Substring(0, 1))
                        If monthLoc = enDatePartLocation.Middle Then
                            month = CInt(strInput.Substring(1, 2))
                            year = CInt(strInput.Substring(3, 4))
                        Else
                            year = CInt(strInput.Substring(1, 4))
                            month = CInt(strInput.Substring(5, 2))
                        End If
                    ElseIf monthLoc = enDatePartLocation.Beginning Then
                        month = CInt(strInput.Substring(0, 1))
                        If dayLoc = enDatePartLocation.Middle Then
                            day = CInt(strInput.Substring(1, 2))
                            year = CInt(strInput.Substring(3, 4))
                        Else
                            year = CInt(strInput.Substring(1, 4))
                            day = CInt(strInput.Substring(5, 2))
                        End If
                    Else
                        year = CInt(strInput.Substring(0, 4))
                        If dayLoc = enDatePartLocation.Middle Then
                            day = CInt(strInput.Substring(4, 1))
                            month = CInt(strInput.Substring(5, 2))
                        Else
                            month = CInt(strInput.Substring(4, 1))
                            day = CInt(strInput.Substring(5, 2))
                        End If
                    End If

                    ' No further fallback exists; an invalid combination leaves as
                    ' ArgumentOutOfRangeException from the Date constructor.
                    Return New Date(year, month, day)
                End If

        End Select
    End Function
    ''' <summary>
    ''' Eight digits are read at fixed widths only: two-digit day and month plus a four-digit year,
    ''' in culture order, with no second attempt.
    ''' </summary>
    Private Shared Function TryParseDateLen8(ByVal strInput As String) As Date

        Select Case strInput.Length
            Case Is > 8, Is < 4
                Throw New IndexOutOfRangeException("Invalid string length. Only valid lengths are 4, 5, 6, 7, 8")
            Case 7
                Return TryParseDateLen7(strInput)
            Case 6
                Return TryParseDateLen6(strInput)
            Case 5
                Return TryParseDateLen5(strInput)
            Case 4
                Return TryParseDateLen4(strInput)
            Case 8

                Dim dayLoc As enDatePartLocation = GetDatePart(enDatePart.Day)
                Dim monthLoc As enDatePartLocation = GetDatePart(enDatePart.Month)
                Dim yearLoc As enDatePartLocation = GetDatePart(enDatePart.Year)

                ' These defaults are overwritten in every branch, but Integer.Parse here still
                ' throws FormatException when any of the first four characters is not a digit.
                Dim month As Integer = Integer.Parse(strInput.Substring(0, 1))
                Dim day As Integer = Integer.Parse(strInput.Substring(1, 1))
                Dim year As Integer = Integer.Parse(strInput.Substring(2, 2))

                ' Under "M/d/yyyy", "04042010" gives month 04, day 04, year 2010; a day-first
                ' culture reads the same digits as day 04, month 04.
                If dayLoc = enDatePartLocation.Beginning Then
                    day = CInt(strInput.Substring(0, 2))
                    If monthLoc = enDatePartLocation.Middle Then
                        month = CInt(strInput.Substring(2, 2))
                        year = CInt(strInput.Substring(4, 4))
                    Else
                        year = CInt(strInput.Substring(2, 4))
                        month = CInt(strInput.Substring(6, 2))
                    End If

                ElseIf monthLoc = enDatePartLocation.Beginning Then
                    month = CInt(strInput.Substring(0, 2))
                    If dayLoc = enDatePartLocation.Middle Then
                        day = CInt(strInput.Substring(2, 2))
                        year = CInt(strInput.Substring(4, 4))
                    Else
                        year = CInt(strInput.Substring(2, 4))
                        day = CInt(strInput.Substring(6, 2))
                    End If
                Else
                    year = CInt(strInput.Substring(0, 4))
                    If dayLoc = enDatePartLocation.Middle Then
                        day = CInt(strInput.Substring(4, 2))
                        month = CInt(strInput.Substring(6, 2))
                    Else
                        month = CInt(strInput.Substring(4, 2))
                        day = CInt(strInput.Substring(6, 2))
                    End If
                End If

                ' An impossible date, such as month 13 or 31 April, throws
                ' ArgumentOutOfRangeException from here.
                Return New Date(year, month, day)

        End Select

    End Function

#Region " Enumerations "

    ''' <summary>
    ''' Selects which part GetDatePart locates; any value other than Month or Day is handled as
    ''' Year.
    ''' </summary>
    Public Enum enDatePart
        Month
        Day
        Year
    End Enum
    ''' <summary>
    ''' The declared order matters: TryParseDayMonth compares these values with "&gt;", so Beginning
    ''' must stay before Middle and Middle before End.
    ''' </summary>
    Public Enum enDatePartLocation
        Beginning
        Middle
        [End]
    End Enum

#End Region

End Class
