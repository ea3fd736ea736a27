' Utility routines for the data layer: cleanup of number and file-name text, parsing of loosely
' typed dates and times, rounding, a check that blocks deleting a work code still in use, and
' builders of "{Kind:ID Label:text}" strings that identify single records. The identifier builders
' and WorkCodeCanBeDeleted read the database through DLookup with SqlClient parameters. Several of
' them label a record by its contact's name from GetCompanyName. ConvertStringToDate calls
' StripNumber before splitting digits. ConvertStringToDate and ValidateTime both use LLC as the
' cutoff for deciding how to read the leading two digits.
Imports LinqLayer.Objects

Partial Public Module Utility

    ''' <summary>
    ''' Used as the largest month or hour: a leading two-digit value above 12 tells
    ''' ConvertStringToDate that the month is one digit, and tells ValidateTime that a
    ''' four-character entry is a 24-hour time.
    ''' </summary>
    Public Const LLC As Integer = 12
    Public Const CASE_EVENT As Long = 11
    Public Const CASE_STAT_EVENT As Long = 12

    ''' <summary>
    ''' With stripDecimal False it keeps only the digits 0 to 9 and the period, in order, so
    ''' "$1,234.50" becomes "1234.50"; with True it defers to the one-argument overload.
    ''' </summary>
    Public Function StripNumber(ByVal value As String,
                  ByVal stripDecimal As Boolean) As String
        If stripDecimal Then
            Return StripNumber(value)
        Else

            Dim ret As String = String.Empty

            For Each c As Char In value
                Select Case c
                    Case "0"c To "9"c, "."c
                        ret = ret & c
                End Select
            Next
            Return ret

        End If

    End Function

    ''' <summary>
    ''' Each listed character is dropped, then periods are peeled off both ends one at a time, then
    ''' spaces trimmed; for example "..Report: Q1?.." becomes "..Report Q1..", then "Report Q1". The
    ''' ByRef argument itself is never changed.
    ''' </summary>
    Public Function MakeStringPathFriendly(ByRef strString As String) As String
        ' Purpose : Removes invalid characters and replaces them with nothing.


        Dim strChar As String      ' Character to test.
        Dim lngLen As Integer      ' Length of string.
        Dim lngCtr As Integer      ' Loop counter.

        ' Initialize variables.
        MakeStringPathFriendly = ""
        lngLen = Len(strString)

        ' Loop through string and build new string.
        For lngCtr = 1 To lngLen
            ' Mid is 1-based, which is why the counter runs from 1 to the length.
            strChar = Mid(strString, lngCtr, 1)
            Select Case strChar
                Case "\", "/", ":", "*", "?", """", "<", ">", "|", "'", vbCrLf, vbCr, vbLf, "{", "}",
                    "+", "=", "`", "!", "@", "#", "$", "%", "^"
                    ' Do not include an illegal character in new string.
                Case Else
                    ' Character is not an illegal character, include it in the 
                    ' string that will be returned.
                    MakeStringPathFriendly = MakeStringPathFriendly & strChar
            End Select
        Next lngCtr

        ' Each pass removes one character, and the loop stops on an empty string because Right of
        ' "" is "".
        Do While Right(MakeStringPathFriendly, 1) = "."
            MakeStringPathFriendly = Left(MakeStringPathFriendly, Len(MakeStringPathFriendly) - 1)
        Loop

        Do While Left(MakeStringPathFriendly, 1) = "."
            MakeStringPathFriendly = Right(MakeStringPathFriendly, Len(MakeStringPathFriendly) - 1)
        Loop

        MakeStringPathFriendly = Trim(MakeStringPathFriendly)
    End Function
    ''' <summary>
    ''' Nothing and "" both return Nothing, because Visual Basic string comparison treats Nothing as
    ''' empty. Text containing a slash goes straight to Convert.ToDateTime under the current
    ''' culture. Other text is reduced with StripNumber and rebuilt as month/day/year by length. A
    ''' date that cannot exist makes Convert.ToDateTime throw rather than return Nothing.
    ''' </summary>
    Public Function ConvertStringToDate(ByVal value As String) As Nullable(Of Date)
        If value > "" Then
            If InStr(value, "/", CompareMethod.Text) Then
                Return Convert.ToDateTime(value)
            Else
                value = StripNumber(value)
                ' Fewer than 4 or more than 8 characters cannot be split unambiguously, so they
                ' yield Nothing.
                If value.Length >= 4 Then
                    Select Case value.Length
                        ' For example "3525" is read as "3/5/25".
                        Case Is = 4
                            'm/d/yy
                            Return Convert.ToDateTime(
                              String.Format("{0}/{1}/{2}", value.Substring(0, 1),
                                            value.Substring(1, 1), value.Substring(2)))
                        Case Is = 5
                            ' "31525" has leading "31", above 12, so the month is "3" and the date
                            ' is "3/15/25"; "12525" becomes "12/5/25".
                            If CInt(value.Substring(0, 2)) > LLC Then
                                'm/dd/yy
                                Return Convert.ToDateTime(
                                 String.Format("{0}/{1}/{2}", value.Substring(0, 1),
                                               value.Substring(1, 2), value.Substring(3)))
                            Else
                                'mm/d/yy
                                Return Convert.ToDateTime(
                                 String.Format("{0}/{1}/{2}", value.Substring(0, 2),
                                               value.Substring(2, 1), value.Substring(3)))
                            End If
                        ' "031525" becomes "03/15/25".
                        Case Is = 6
                            'mm/dd/yy
                            Return Convert.ToDateTime(
                                String.Format("{0}/{1}/{2}", value.Substring(0, 2),
                                              value.Substring(2, 2), value.Substring(4)))
                        Case Is = 7
                            ' Same split as the five-digit case but with a four-digit year:
                            ' "3152025" becomes "3/15/2025", and "1252025" becomes "12/5/2025".
                            If CInt(value.Substring(0, 2)) > LLC Then
                                'm/dd/yyyy
                                Return Convert.ToDateTime(
                                   String.Format("{0}/{1}/{2}", value.Substring(0, 1),
                                                 value.Substring(1, 2), value.Substring(3)))
                            Else
                                'mm/d/yyyy
                                Return Convert.ToDateTime(
                                 String.Format("{0}/{1}/{2}", value.Substring(0, 2),
                                               value.Substring(2, 1), value.Substring(3)))
                            End If
                        Case Is = 8
                            'mm/dd/yyyy
                            Return Convert.ToDateTime(
                            String.Format("{0}/{1}/{2}", value.Substring(0, 2),
                                          value.Substring(2, 2), value.Substring(4)))
                        Case Else
                            Return Nothing
                    End Select
                Else
                    Return Nothing
                End If
            End If
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Counts tblTimeCard rows that reference the work code, with nz falling back to 0. Any
    ''' reference at all returns False, so a code is deletable only when no time card uses it.
    ''' </summary>
    Public Function WorkCodeCanBeDeleted(ByVal wcID As Integer) As Boolean
        Dim retVal As Boolean = False
        If CInt(nz(DLookup("COUNT(fldTimeCardID)", "tblTimeCard", "fldTimeCardWorkCodeID = @p0", New SqlClient.SqlParameter("@p0", wcID)), 0)) > 0 Then
            retVal = False
        Else
            retVal = True
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' Every identifier builder wraps "Kind:ID Label:text" in braces, e.g. contact 5 gives
    ''' "{ContactID:5 Label:" followed by the company name and "}".
    ''' </summary>
    Public Function GetContactIdentifier(ByVal cID As Integer) As String
        Dim retVal As String = "ContactID:{0} Label:{1}"

        Dim strLabel As String = GetCompanyName(cID)
        Return "{" & String.Format(retVal, cID, strLabel) & "}"
    End Function

    Public Function GetCallIdentifier(ByVal cID As Integer) As String
        Dim retVal As String = "CallID:{0} Label:{1}"

        ' The SQL isnull puts "(No Subject)" in the label when the subject column is null.
        Dim lbl As Object = DLookup("isnull(fldSubject, '(No Subject)')", "tblCalls", "fldCallID = @p0", New SqlClient.SqlParameter("@p0", cID))
        Return "{" & String.Format(retVal, cID, lbl) & "}"
    End Function

    Public Function GetNoteIdentifier(ByVal noteID As Integer) As String
        Dim retVal As String = "NoteID:{0} Label:{1}"

        Dim lbl As Object = DLookup("isnull(fldNoteSubject, '(No Subject)')", "tblNotes", "fldNoteID = @p0", New SqlClient.SqlParameter("@p0", noteID))
        Return "{" & String.Format(retVal, noteID, lbl) & "}"
    End Function

    Public Function GetTodoIdentifier(ByVal TodoID As Integer) As String
        Dim retVal As String = "TodoID:{0} Label:{1}"

        Dim lbl As Object = DLookup("isnull(fldToDoSubject, '(No Subject)')", "tblToDos", "fldToDoID = @p0", New SqlClient.SqlParameter("@p0", TodoID))
        Return "{" & String.Format(retVal, TodoID, lbl) & "}"
    End Function

    Public Function GetAppointmentIdentifier(ByVal scheduleID As Integer) As String
        Dim retVal As String = "AppointmentID:{0} Label:{1}"

        Dim lbl As Object = DLookup("isnull(fldDisplayAs, '(No Subject)')", "tblSchedule", "fldScheduleID = @p0", New SqlClient.SqlParameter("@p0", scheduleID))
        Return "{" & String.Format(retVal, scheduleID, lbl) & "}"
    End Function

    Public Function GetProjectIdentifier(ByVal ProjectID As Integer) As String
        Dim retVal As String = "ProjectID:{0} Label:{1}"

        Dim strLabel As String = GetProjectDescription(ProjectID)
        Return "{" & String.Format(retVal, ProjectID, strLabel) & "}"
    End Function

    Public Function GetInvoiceIdentifier(ByVal invoiceID As Integer) As String
        Dim retVal As String = "InvoiceID:{0} Label:{1}"

        Dim contactID As Integer = LinqLayer.GetInvoiceContactID(invoiceID)
        ' isnull falls back to the invoice ID when there is no invoice number, so the label reads,
        ' for example, "<company> Invoice: 1001" or, lacking a number, "<company> Invoice: 40".
        Dim lbl As Object = DLookup("isnull(fldInvoiceNumber, fldInvoiceID)", "tblInvoice", "fldInvoiceID = @p0", New SqlClient.SqlParameter("@p0", invoiceID))
        Return "{" & String.Format(retVal, invoiceID, LinqLayer.GetCompanyName(contactID) & " Invoice: " & lbl) & "}"
    End Function

    ''' <summary>
    ''' The argument is an invoice number, not an ID. The matching fldInvoiceID is looked up first,
    ''' because it fills the ID slot and the label and is also needed to find the contact.
    ''' </summary>
    Public Function GetCreditMemoIdentifier(ByVal invoiceNumber As Integer) As String
        Dim retVal As String = "CreditMemoID:{0} Label:{1}"

        Dim lbl As Object = DLookup("fldInvoiceID", "tblInvoice", "fldInvoiceNumber = @p0", New SqlClient.SqlParameter("@p0", invoiceNumber))
        Dim contactID As Integer = LinqLayer.GetInvoiceContactID(lbl)
        Return "{" & String.Format(retVal, lbl, LinqLayer.GetCompanyName(contactID) & " CreditMemo: " & lbl) & "}"
    End Function

    Public Function GetPaymentIdentifier(ByVal paymentID As Integer) As String
        Dim retVal As String = "PaymentID:{0} Label:{1}"

        ' The label ends with the payment ID itself, since no descriptive column is read.
        Dim contactID As Object = DLookup("fldPaymentContactID", "tblPayment", "fldPaymentID = @p0", New SqlClient.SqlParameter("@p0", paymentID))
        Return "{" & String.Format(retVal, paymentID, LinqLayer.GetCompanyName(contactID) & " Payment: " & paymentID) & "}"
    End Function

    Public Function GetDebitMemoIdentifier(ByVal paymentID As Integer) As String
        Dim retVal As String = "DebitMemoID:{0} Label:{1}"

        ' Same lookup as GetPaymentIdentifier; only the tag and the label word differ.
        Dim contactID As Object = DLookup("fldPaymentContactID", "tblPayment", "fldPaymentID = @p0", New SqlClient.SqlParameter("@p0", paymentID))
        Return "{" & String.Format(retVal, paymentID, LinqLayer.GetCompanyName(contactID) & " DebitMemo: " & paymentID) & "}"
    End Function

    Public Function GetDocumentIdentifier(ByVal documentID As Integer) As String
        Dim retVal As String = "DocumentID:{0} Label:{1}"

        ' Both lookups read the same tblDocuments row: first the company that names the label,
        ' then the file name with fallback text when it is null.
        Dim contactID As Object = DLookup("fldDocumentCompanyID", "tblDocuments", "fldDocumentID = @p0", New SqlClient.SqlParameter("@p0", documentID))
        Dim fileName As Object = DLookup("isnull(fldDocumentFileName, 'Could Not Find Filename')", "tblDocuments", "fldDocumentID = " & documentID)

        Return "{" & String.Format(retVal, documentID, LinqLayer.GetCompanyName(contactID) & " Document: " & fileName) & "}"
    End Function

    ''' <summary>
    ''' With RoundUp False this is Math.Round with its default to-even midpoints, so 2.5 at 0 places
    ''' gives 2. Otherwise the value is scaled, rounded to 8 places, raised with Ceiling and scaled
    ''' back.
    ''' </summary>
    Public Function Round_Up(ByVal nValue As Double, ByVal nDecimalPlaces As Integer, Optional RoundUp As Boolean = True) As Double

        If Not RoundUp Then
            Round_Up = Math.Round(nValue, nDecimalPlaces)
        Else
            If nDecimalPlaces = 0 Then
                ' Rounding to 8 places first removes binary noise, so a value a hair above a whole
                ' number is not pushed up a full unit.
                Round_Up = Math.Ceiling(Math.Round(nValue, 8))
            Else
                ' 2.121 at 2 places gives 212.1, ceiling 213, result 2.13. For 1.1, 1.1 * 100 is
                ' 110.00000000000001, which rounds to 110 and stays 1.1 instead of becoming 1.11.
                ' Negative values move toward zero: -2.121 gives -2.12.
                Round_Up = Math.Ceiling(Math.Round(nValue * (10 ^ nDecimalPlaces), 8)) / (10 ^ nDecimalPlaces)
            End If
        End If

    End Function

    ''' <summary>
    ''' Parses a typed time entry into a time on the base date 12/30/1899.
    ''' Entries without AM or PM are taken as AM for the hours 7 to 11 and as PM otherwise.
    ''' </summary>
    ''' <param name="strOriginalTime">The time as entered.</param>
    ''' <param name="dtValidTime">Receives the parsed time.</param>
    ''' <param name="varBeginningTime">Optional beginning time of the range.</param>
    ''' <returns>True when the entry is a valid time; otherwise an exception is thrown.</returns>
    Public Function ValidateTime(ByVal strOriginalTime As Object, ByRef dtValidTime As DateTime, Optional ByVal varBeginningTime As Object = Nothing) As Boolean
        ' Any runtime error, such as a failed string-to-number conversion, also jumps to
        ' ValidateTime_Err, which throws, so callers get an exception instead of False.
        On Error GoTo ValidateTime_Err

        Dim strAMPM As String
        Dim lngHours As Long
        Dim lngMinutes As Long
        Dim strTime As String
        Dim lngColonPos As Long
        Dim lngSpacePos As Long
        Dim blnIs24Hour As Boolean = False
        Dim dtBeginningTime As DateTime

        strTime = nz(strOriginalTime, "")

        ' A bare hour such as "8" or "12" is padded to "800" or "1200" so it reaches the
        ' digits-only path with zero minutes.
        If (Len(strTime) = 1 Or Len(strTime) = 2) And Right(strTime, 1).IsNumeric Then strTime = strTime & "00"
        ' Only the first colon and then the first space are removed, so "12:00 pm" becomes
        ' "1200pm".
        If InStr(1&, strTime, ":") Then
            lngColonPos = InStr(1&, strTime, ":")
            strTime = Left(strTime, lngColonPos - 1&) &
                      Right(strTime, Len(strTime) - lngColonPos)
        End If
        If InStr(1&, strTime, " ") Then
            lngSpacePos = InStr(1&, strTime, " ")
            strTime = Left(strTime, lngSpacePos - 1&) &
                      Right(strTime, Len(strTime) - lngSpacePos)
        End If

        ' "1500" sets the 24-hour flag because 15 exceeds LLC; "1200" and three-digit entries do
        ' not.
        If strTime.Length = 4 Then
            If Left(strTime, 2).IsNumeric AndAlso Integer.Parse(Left(strTime, 2)) > LLC Then blnIs24Hour = True
        End If

        If UCase(Right(strTime, 2)) = "AM" Or UCase(Right(strTime, 2)) = "PM" Then 'with either lowercase and AM or PM at the end
            strAMPM = UCase(Right(strTime, 2))
            ' Only the M is dropped, leaving A or P last so the later parsing treats both suffix
            ' forms the same: "1200pm" becomes "1200p", and "8pm" becomes "8p", then "800p".
            strTime = Left(strTime, Len(strTime) - 1)
            If Len(strTime) = 3 Then
                strTime = Left(strTime, 2) & "00" & Right(strTime, 1)
            ElseIf Len(strTime) = 2 Then
                strTime = Left(strTime, 1) & "00" & Right(strTime, 1)
            End If
        ElseIf UCase(Right(strTime, 1)) = "A" Or UCase(Right(strTime, 1)) = "P" Then 'just times with an A or a P at the end
            strAMPM = UCase(Right(strTime, 1)) & "M"
            If Len(strTime) = 3 Then
                strTime = Left(strTime, 2) & "00" & Right(strTime, 1)
            ElseIf Len(strTime) = 2 Then
                strTime = Left(strTime, 1) & "00" & Right(strTime, 1)
            End If
        End If

        ' "800" gives hour 8 and minutes 0, hence AM; "100" gives hour 1, hence PM.
        If Right(strTime, 1).IsNumeric Then 'digits only, should have 3 or 4 digits
            If Len(strTime) < 3 Or Len(strTime) > 4 Then
                GoTo ValidateTime_Err
            End If
            lngMinutes = Right(strTime, 2) 'get the last two digits as minutes
            lngHours = Left(strTime, Len(strTime) - 2) 'everyting else as the hour
            If strAMPM.IsNullOrEmpty Then 'determine if it should be a PM or an AM
                If lngHours >= 7& And lngHours <= 11& Then
                    strAMPM = "AM"
                Else
                    strAMPM = "PM"
                End If
            End If
        ElseIf strAMPM.IsNullOrEmpty() Then
            GoTo ValidateTime_Err
        Else
            If Len(strTime) < 4 Or Len(strTime) > 5 Then 'digits followed by A or P, should have 4 or 5 characters
                GoTo ValidateTime_Err
            End If
            ' For "1230p" the last three characters are "30p", so minutes are 30 and hours 12.
            lngMinutes = Left(Right(strTime, 3), 2)  'get middle 2 digits for minutes 
            lngHours = Left(strTime, Len(strTime) - 3) 'everything left is hours
        End If

        dtValidTime = #12/30/1899#
        ' 12 AM maps to midnight by adding only the minutes.
        If lngHours = 12 AndAlso UCase(strAMPM) = "AM" Then
            dtValidTime = dtValidTime.AddMinutes(lngMinutes)
        Else
            dtValidTime = dtValidTime.AddHours(lngHours).AddMinutes(lngMinutes)
            ' And binds tighter than Or, so this reads as (PM, hour not 12, not 24-hour) or (hour
            ' below 12 and 24-hour). "100" as PM becomes 13:00; "1500" is 24-hour and not below
            ' 12, so it stays 15:00; "1200" as PM is already noon.
            If UCase(strAMPM) = "PM" AndAlso (Not lngHours = 12) And (Not blnIs24Hour) Or (lngHours < 12 And blnIs24Hour) Then
                dtValidTime = dtValidTime.AddHours(12)
            End If
        End If

        If Not varBeginningTime Is Nothing Then dtBeginningTime = CDate(varBeginningTime)

        'If the time is earlier than the beginning time and before noon, move it to the afternoon.
        If dtBeginningTime <> #12:00:00 AM# Then
            If dtBeginningTime > dtValidTime And dtValidTime < #12/30/1899 12:00:00 PM# Then
                dtValidTime = DateAdd("h", 12, dtValidTime)
            End If
        End If

        Return True

' Reached by an explicit GoTo from the format checks or by any runtime error; the message echoes
' the original entry along with accepted formats.
ValidateTime_Err:
        ValidateTime = False
        Throw New Exception("'" & strOriginalTime & "' - is not a valid time entry" & vbCrLf & vbCrLf &
                            "Examples: " & vbCrLf & "    1200pm" & vbCrLf &
                                                               "    1200PM" & vbCrLf &
                                                               "    1200p" & vbCrLf &
                                                               "    1200pm" & vbCrLf &
                                                               "    12:00p" & vbCrLf &
                                                               "    12:00pm" & vbCrLf &
                                                               "    12:00 p" & vbCrLf &
                                                               "    12:00 pm" & vbCrLf &
                                                               "    8p" & vbCrLf &
                                                               "    12p" & vbCrLf &
                                                               "    800" & vbCrLf &
                                                               "    1200" & vbCrLf &
                                                               "    1500")
    End Function 'ValidateTime


End Module
