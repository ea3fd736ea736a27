' Fills merge-field placeholders in a form-letter text with values read from the schedule,
' contact, alternate-contact, family and employee tables. ReplaceMergeField walks FieldList; for
' each entry whose FieldID it handles, it reads a value through Utility.DLookup and puts it in
' place of every occurrence of that entry's Key. The text builds up its replacements in FieldList
' order. Person-specific fields pick their source by a fixed priority: an alternate contact when
' altID is positive, else a family record when depID is positive, else the main contact. The
' address field builds an RTF block with \par line breaks and fills gaps from the main contact.
Partial Public Class FormLetterTemplate

    ''' <summary>
    ''' Returns a new string and leaves the input as it is. altID and depID count as absent at zero
    ''' or below, and altID wins when both are positive. Entries whose FieldID matches no Case leave
    ''' their key in the text.
    ''' </summary>
    Public Function ReplaceMergeField(text As String, contactID As Integer, scheduleID As Integer, Optional altID As Integer = 0, Optional depID As Integer = 0) As String
        Dim newText As String = text
        ' Replacements build up in newText, so later entries also scan values inserted by earlier
        ' ones. A value that contains a later entry's Key would itself be replaced.
        For Each lst In FieldList
            Select Case lst.FieldID

                Case 1
                    ' The Contains check, used by most cases, skips the database lookup when the
                    ' key is absent. CONVERT style 101 gives mm/dd/yyyy, which fits VARCHAR(10)
                    ' exactly.
                    If newText.Contains(lst.Key) Then
                        newText = newText.Replace(lst.Key, Utility.nz(Utility.DLookup("CONVERT(VARCHAR(10), fldScheduleDate, 101)", "tblSchedule", "fldScheduleID = " & scheduleID), ""))
                    End If
                Case 2
                    If newText.Contains(lst.Key) Then
                        ' Style 9 puts the 12-hour time "hh:mi" at characters 13-17 and "AM" or
                        ' "PM" at characters 25-26, so the result reads like "10:05 AM".
                        ' VARCHAR(20) is wide enough for the first slice, since it reads only up
                        ' to character 17.
                        newText = newText.Replace(lst.Key, Utility.nz(Utility.DLookup("SUBSTRING(CONVERT(varchar(20), fldScheduleBegin, 9), 13, 5) + ' ' + SUBSTRING(CONVERT(varchar(30), fldScheduleBegin, 9), 25, 2)", "tblSchedule", "fldScheduleID = " & scheduleID), ""))
                    End If
                Case 3
                    If newText.Contains(lst.Key) Then
                        ' Subtracting two datetimes in the query gives a datetime counted from the
                        ' base date, and its Hour and Minute give the span. Only those two parts
                        ' are read, so a span of a day or more shows only what is left past whole
                        ' days. Example: begin 09:00, end 11:30 gives "2 Hours, 30 Minutes".
                        Dim length As Date = Utility.nz(Utility.DLookup("fldScheduleEnd - fldScheduleBegin", "tblSchedule", "fldScheduleID = " & scheduleID), Utility.NullDate)
                        newText = newText.Replace(lst.Key, String.Format("{0} Hours, {1} Minutes", length.Hour, length.Minute))
                    End If
                Case 4
                    If newText.Contains(lst.Key) Then
                        newText = newText.Replace(lst.Key, Utility.nz(Utility.DLookup("fldScheduleNotes", "tblSchedule", "fldScheduleID = " & scheduleID), ""))
                    End If
                Case 5
                    If newText.Contains(lst.Key) Then
                        ' The first source follows the alternate, family, contact priority. The
                        ' fallbacks on the following lines always read the main contact, whichever
                        ' source was chosen here.
                        Dim salutation As String = ""
                        If altID > 0 Then
                            salutation = Utility.nz(Utility.DLookup("fldAltSalutation", "tblAltContacts", "fldAltContactID = " & altID), "")
                        ElseIf depID > 0 Then
                            salutation = Utility.nz(Utility.DLookup("fldFamilySalutation", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "")
                        Else
                            salutation = Utility.nz(Utility.DLookup("fldSalutation", "tblContacts", "fldContactID = " & contactID), "")
                        End If
                        ' Each fallback runs only while the value so far trims to empty, in the
                        ' order print-as name, first name, last name, company name, so a value of
                        ' only spaces counts as missing.
                        If Trim(salutation) = "" Then salutation = Utility.nz(Utility.DLookup("fldPrintAs", "tblContacts", "fldContactID = " & contactID), "")
                        If Trim(salutation) = "" Then salutation = Utility.nz(Utility.DLookup("fldFirstName", "tblContacts", "fldContactID = " & contactID), "")
                        If Trim(salutation) = "" Then salutation = Utility.nz(Utility.DLookup("fldLastName", "tblContacts", "fldContactID = " & contactID), "")
                        If Trim(salutation) = "" Then salutation = Utility.nz(Utility.DLookup("fldCompanyName", "tblContacts", "fldContactID = " & contactID), "")
                        newText = newText.Replace(lst.Key, salutation)
                    End If
                Case 6
                    If newText.Contains(lst.Key) Then
                        Dim dt As Date = Utility.nz(Utility.DLookup("fldScheduleBegin", "tblSchedule", "fldScheduleID = " & scheduleID), Utility.NullDate)
                        ' Only the date part is compared, so a begin value on the Utility.NullDate
                        ' day counts as missing and the key is removed.
                        If dt.Date = Utility.NullDate Then
                            newText = newText.Replace(lst.Key, "")
                        Else
                            Dim yr As Integer = dt.Year
                            ' The Integer year is turned into text implicitly when passed to
                            ' Replace.
                            newText = newText.Replace(lst.Key, yr)
                        End If
                    End If
                Case 7
                    ' This key is always stripped, with no lookup and no Contains test.
                    newText = newText.Replace(lst.Key, "")
                Case 8
                    If newText.Contains(lst.Key) Then
                        ' Two-step lookup: the schedule row gives the employee ID, which then
                        ' selects FullName. When the first lookup has nothing, the second runs
                        ' with the default 0 passed here.
                        Dim id As Integer = Utility.nz(Utility.DLookup("fldScheduleEmployeeID", "tblSchedule", "fldScheduleID = " & scheduleID), 0)
                        newText = newText.Replace(lst.Key, Utility.nz(Utility.DLookup("FullName", "tblEmployees", "fldEmployeeID = " & id), ""))
                    End If
                Case 9
                    If newText.Contains(lst.Key) Then
                        ' The DATENAME parts are joined as "weekday, month day, year", with
                        ' weekday and month spelled out in the server's language setting.
                        newText = newText.Replace(lst.Key, Utility.nz(Utility.DLookup("DATENAME(DW, fldScheduleBegin) + ', ' + DATENAME(M, fldScheduleBegin) + ' ' +	DATENAME(D, fldScheduleBegin) + ', ' + DATENAME(YEAR, fldScheduleBegin)", "tblSchedule", "fldScheduleID = " & scheduleID), ""))
                    End If
                Case 89
                    If newText.Contains(lst.Key) Then
                        ' The schedule's type ID is used as the key into the schedule color table,
                        ' so the text shown is the color entry with the same number.
                        Dim st As Integer = Utility.nz(Utility.DLookup("fldScheduleTypeID", "tblSchedule", "fldScheduleID = " & scheduleID), 0)
                        newText = newText.Replace(lst.Key, Utility.nz(Utility.DLookup("fldScheduleColorDescription", "valTblScheduleColor", "fldScheduleColorID = " & st), ""))
                    End If
                Case 90
                    If newText.Contains(lst.Key) Then
                        ' Cases 90 to 94 copy the main contact's five custom fields, and case 95
                        ' its print-as name; none of them look at altID or depID.
                        newText = newText.Replace(lst.Key, Utility.nz(Utility.DLookup("fldCustom1", "tblContacts", "fldContactID = " & contactID), ""))
                    End If
                Case 91
                    If newText.Contains(lst.Key) Then
                        newText = newText.Replace(lst.Key, Utility.nz(Utility.DLookup("fldCustom2", "tblContacts", "fldContactID = " & contactID), ""))
                    End If
                Case 92
                    If newText.Contains(lst.Key) Then
                        newText = newText.Replace(lst.Key, Utility.nz(Utility.DLookup("fldCustom3", "tblContacts", "fldContactID = " & contactID), ""))
                    End If
                Case 93
                    If newText.Contains(lst.Key) Then
                        newText = newText.Replace(lst.Key, Utility.nz(Utility.DLookup("fldCustom4", "tblContacts", "fldContactID = " & contactID), ""))
                    End If
                Case 94
                    If newText.Contains(lst.Key) Then
                        newText = newText.Replace(lst.Key, Utility.nz(Utility.DLookup("fldCustom5", "tblContacts", "fldContactID = " & contactID), ""))
                    End If
                Case 95
                    If newText.Contains(lst.Key) Then
                        newText = newText.Replace(lst.Key, Utility.nz(Utility.DLookup("fldPrintAs", "tblContacts", "fldContactID = " & contactID), ""))
                    End If
                Case 110
                    If newText.Contains(lst.Key) Then
                        ' Adr collects the finished block. The six parts are read from the chosen
                        ' source, gaps are patched from the contact, and then the same joining
                        ' rules run in each branch.
                        Dim Adr As String = ""
                        Dim ln1 As String = ""
                        Dim ln2 As String = ""
                        Dim ln3 As String = ""
                        Dim cty As String = ""
                        Dim st As String = ""
                        Dim zp As String = ""
                        If altID > 0 Then
                            ln1 = Utility.nz(Utility.DLookup("fldAddressLine1", "tblAltContacts", "fldAltContactID = " & altID), "")
                            ln2 = Utility.nz(Utility.DLookup("fldAddressLine2", "tblAltContacts", "fldAltContactID = " & altID), "")
                            ln3 = Utility.nz(Utility.DLookup("fldAddressLine3", "tblAltContacts", "fldAltContactID = " & altID), "")
                            cty = Utility.nz(Utility.DLookup("fldCity", "tblAltContacts", "fldAltContactID = " & altID), "")
                            ' The state text comes from valTblStates through a LEFT JOIN on the
                            ' alternate contact's fldStateID, so a state ID that matches nothing
                            ' still returns the row with a null name.
                            st = Utility.nz(Utility.DLookup("[State/Province]", "tblAltContacts C LEFT JOIN valTblStates S ON S.StateID = C.fldStateID", "fldAltContactID = " & altID), "")
                            zp = Utility.nz(Utility.DLookup("fldZip", "tblAltContacts", "fldAltContactID = " & altID), "")
                            ' isCTY records whether the alternate contact had no city before the
                            ' city fallback below overwrites cty; it later decides whether the
                            ' contact's ZIP may be borrowed.
                            Dim isCTY As Boolean = (cty = "")
                            If ln2 = "" AndAlso ln1 = "" Then ln2 = Utility.nz(Utility.DLookup("fldAddressLine2", "tblContacts", "fldContactID = " & contactID), "")
                            If ln3 = "" AndAlso ln1 = "" Then ln3 = Utility.nz(Utility.DLookup("fldAddressLine3", "tblContacts", "fldContactID = " & contactID), "")
                            If ln1 = "" Then ln1 = Utility.nz(Utility.DLookup("fldAddressLine1", "tblContacts", "fldContactID = " & contactID), "")
                            If cty = "" Then cty = Utility.nz(Utility.DLookup("fldCity", "tblContacts", "fldContactID = " & contactID), "")
                            If st = "" Then st = Utility.nz(Utility.DLookup("[State/Province]", "tblContacts C LEFT JOIN valTblStates S ON S.StateID = C.fldState", "fldContactID = " & contactID), "")
                            ' The contact's ZIP (fldZipCode, unlike the alternate's fldZip) is
                            ' borrowed only when the city also came from the contact, so a city
                            ' and a ZIP from different records are never paired.
                            If zp = "" Then
                                If isCTY = True Then
                                    zp = Utility.nz(Utility.DLookup("fldZipCode", "tblContacts", "fldContactID = " & contactID), "")
                                Else
                                    zp = ""
                                End If
                            End If
                            ' Each part gets the RTF paragraph mark \par in front only when an
                            ' earlier line part was written. Example: ln1 "A", ln2 and ln3 empty,
                            ' city "B", state "C", zip "D" gives "A\par B, C D".
                            If ln1 <> "" Then Adr = Adr & ln1
                            If ln2 <> "" Then
                                If ln1 <> "" Then
                                    Adr = Adr & "\par " & ln2
                                Else
                                    Adr = Adr & ln2
                                End If
                            End If
                            If ln3 <> "" Then
                                If ln1 <> "" Or ln2 <> "" Then
                                    Adr = Adr & "\par " & ln3
                                Else
                                    Adr = Adr & ln3
                                End If
                            End If
                            If cty <> "" Then
                                If ln1 <> "" Or ln2 <> "" Or ln3 <> "" Then
                                    Adr = Adr & "\par " & cty
                                Else
                                    Adr = Adr & cty
                                End If
                                ' State and ZIP share the city's line. A ZIP is written only after
                                ' a state, so a ZIP with a city but no state is dropped.
                                If st <> "" Then
                                    Adr = Adr & ", " & st
                                    If zp <> "" Then Adr = Adr & " " & zp
                                End If
                            Else
                                ' With no city, state and ZIP start their own line after \par.
                                If st <> "" Then
                                    Adr = Adr & "\par " & st
                                    If zp <> "" Then Adr = Adr & " " & zp
                                Else
                                    If zp <> "" Then Adr = Adr & "\par " & zp
                                End If
                            End If
                        ElseIf depID > 0 Then
                            ' Same steps as the alternate branch, but from tblFamilyInfo. Its
                            ' columns carry the Family prefix except the third address line, and
                            ' its state joins on fldFamilyState.
                            ln1 = Utility.nz(Utility.DLookup("fldFamilyAddressLine1", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "")
                            ln2 = Utility.nz(Utility.DLookup("fldFamilyAddressLine2", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "")
                            ln3 = Utility.nz(Utility.DLookup("fldAddressLine3", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "")
                            cty = Utility.nz(Utility.DLookup("fldFamilyCity", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "")
                            st = Utility.nz(Utility.DLookup("[State/Province]", "tblFamilyInfo F LEFT JOIN valTblStates S ON S.StateID = F.fldFamilyState", "fldFamilyInfoID = " & depID), "")
                            zp = Utility.nz(Utility.DLookup("fldFamilyZipCode", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "")
                            ' As in the alternate branch, isCTY keeps whether the family record
                            ' lacked a city before the fallback fills it.
                            Dim isCTY As Boolean = (cty = "")
                            If ln2 = "" AndAlso ln1 = "" Then ln2 = Utility.nz(Utility.DLookup("fldAddressLine2", "tblContacts", "fldContactID = " & contactID), "")
                            If ln3 = "" AndAlso ln1 = "" Then ln3 = Utility.nz(Utility.DLookup("fldAddressLine3", "tblContacts", "fldContactID = " & contactID), "")
                            If ln1 = "" Then ln1 = Utility.nz(Utility.DLookup("fldAddressLine1", "tblContacts", "fldContactID = " & contactID), "")
                            If cty = "" Then cty = Utility.nz(Utility.DLookup("fldCity", "tblContacts", "fldContactID = " & contactID), "")
                            If st = "" Then st = Utility.nz(Utility.DLookup("[State/Province]", "tblContacts C LEFT JOIN valTblStates S ON S.StateID = C.fldState", "fldContactID = " & contactID), "")
                            If zp = "" Then
                                If isCTY = True Then
                                    zp = Utility.nz(Utility.DLookup("fldZipCode", "tblContacts", "fldContactID = " & contactID), "")
                                Else
                                    zp = ""
                                End If
                            End If
                            If ln1 <> "" Then Adr = Adr & ln1
                            If ln2 <> "" Then
                                If ln1 <> "" Then
                                    Adr = Adr & "\par " & ln2
                                Else
                                    Adr = Adr & ln2
                                End If
                            End If
                            If ln3 <> "" Then
                                If ln1 <> "" Or ln2 <> "" Then
                                    Adr = Adr & "\par " & ln3
                                Else
                                    Adr = Adr & ln3
                                End If
                            End If
                            If cty <> "" Then
                                If ln1 <> "" Or ln2 <> "" Or ln3 <> "" Then
                                    Adr = Adr & "\par " & cty
                                Else
                                    Adr = Adr & cty
                                End If
                                If st <> "" Then
                                    Adr = Adr & ", " & st
                                    If zp <> "" Then Adr = Adr & " " & zp
                                End If
                            Else
                                If st <> "" Then
                                    Adr = Adr & "\par " & st
                                    If zp <> "" Then Adr = Adr & " " & zp
                                Else
                                    If zp <> "" Then Adr = Adr & "\par " & zp
                                End If
                            End If
                        Else
                            ' The main-contact branch reads every part from tblContacts with no
                            ' fallback, then joins them by the same rules.
                            ln1 = Utility.nz(Utility.DLookup("fldAddressLine1", "tblContacts", "fldContactID = " & contactID), "")
                            ln2 = Utility.nz(Utility.DLookup("fldAddressLine2", "tblContacts", "fldContactID = " & contactID), "")
                            ln3 = Utility.nz(Utility.DLookup("fldAddressLine3", "tblContacts", "fldContactID = " & contactID), "")
                            cty = Utility.nz(Utility.DLookup("fldCity", "tblContacts", "fldContactID = " & contactID), "")
                            st = Utility.nz(Utility.DLookup("[State/Province]", "tblContacts C LEFT JOIN valTblStates S ON S.StateID = C.fldState", "fldContactID = " & contactID), "")
                            zp = Utility.nz(Utility.DLookup("fldZipCode", "tblContacts", "fldContactID = " & contactID), "")
                            If ln1 <> "" Then Adr = Adr & ln1
                            If ln2 <> "" Then
                                If ln1 <> "" Then
                                    Adr = Adr & "\par " & ln2
                                Else
                                    Adr = Adr & ln2
                                End If
                            End If
                            If ln3 <> "" Then
                                If ln1 <> "" Or ln2 <> "" Then
                                    Adr = Adr & "\par " & ln3
                                Else
                                    Adr = Adr & ln3
                                End If
                            End If
                            If cty <> "" Then
                                If ln1 <> "" Or ln2 <> "" Or ln3 <> "" Then
                                    Adr = Adr & "\par " & cty
                                Else
                                    Adr = Adr & cty
                                End If
                                If st <> "" Then
                                    Adr = Adr & ", " & st
                                    If zp <> "" Then Adr = Adr & " " & zp
                                End If
                            Else
                                If st <> "" Then
                                    Adr = Adr & "\par " & st
                                    If zp <> "" Then Adr = Adr & " " & zp
                                Else
                                    If zp <> "" Then Adr = Adr & "\par " & zp
                                End If
                            End If
                        End If
                        ' When every part is empty, Adr stays empty and the key is simply removed.
                        newText = newText.Replace(lst.Key, Adr)
                    End If
                Case 113
                    If newText.Contains(lst.Key) Then
                        ' First and last names follow the alternate, family, contact priority.
                        ' There is no fallback to the main contact when the chosen record's name
                        ' is empty.
                        If altID > 0 Then
                            newText = newText.Replace(lst.Key, Utility.nz(Utility.DLookup("fldFirstName", "tblAltContacts", "fldAltContactID = " & altID), ""))
                        ElseIf depID > 0 Then
                            newText = newText.Replace(lst.Key, Utility.nz(Utility.DLookup("fldFirstName", "tblFamilyInfo", "fldFamilyInfoID = " & depID), ""))
                        Else
                            newText = newText.Replace(lst.Key, Utility.nz(Utility.DLookup("fldFirstName", "tblContacts", "fldContactID = " & contactID), ""))
                        End If
                    End If
                Case 114
                    If newText.Contains(lst.Key) Then
                        If altID > 0 Then
                            newText = newText.Replace(lst.Key, Utility.nz(Utility.DLookup("fldLastName", "tblAltContacts", "fldAltContactID = " & altID), ""))
                        ElseIf depID > 0 Then
                            newText = newText.Replace(lst.Key, Utility.nz(Utility.DLookup("fldLastName", "tblFamilyInfo", "fldFamilyInfoID = " & depID), ""))
                        Else
                            newText = newText.Replace(lst.Key, Utility.nz(Utility.DLookup("fldLastName", "tblContacts", "fldContactID = " & contactID), ""))
                        End If
                    End If
                Case 117
                    If newText.Contains(lst.Key) Then
                        ' Company name always comes from the main contact, whatever altID or depID
                        ' say.
                        newText = newText.Replace(lst.Key, Utility.nz(Utility.DLookup("fldCompanyName", "tblContacts", "fldContactID = " & contactID), ""))
                    End If
            End Select
        Next
        Return newText
    End Function

End Class
